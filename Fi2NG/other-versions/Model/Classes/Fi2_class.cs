/*
 * Plain data holders for parameter settings. Fi2Parameter pairs a name and tag with display state
 * and Revit type details, and its JsonIgnore marks leave only ParameterName and Tag for
 * System.Text.Json to write or read, the same two values ParameterConfiguration holds.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Fi2NG.Configuration;
using Fi2NG.Model.Classes;
using MaterialDesignColors;
using MaterialDesignThemes;
using MaterialDesignThemes.Wpf;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Net.NetworkInformation;
using System.Text.Json.Serialization;
using TextBox = System.Windows.Controls.TextBox;
using Visibility = System.Windows.Visibility;

namespace Fi2NG.Model.Classes
{
    /// <summary>
    /// Pairs a parameter name with a value kept as a string; with no attributes, both properties
    /// are serialized.
    /// </summary>
    public class CustomParameter
    {
        public string ParameterName { get; set; }
        public string Value { get; set; }
    }
    public class Fi2Parameter
    {
        [JsonIgnore]
        public bool Active { get; set; }
        [JsonIgnore]
        public string Purpose { get; set; }
        public string ParameterName { get; set; }
        public string Tag { get; set; }
        [JsonIgnore]
        public string ParameterType { get; set; }
        [JsonIgnore]
        public bool Shared { get; set; }
        [JsonIgnore]
        public bool Vary { get; set; }
        [JsonIgnore]
        public PackIconKind Status { get; set; }
        [JsonIgnore]
        public bool Selectable { get; set; }
        [JsonIgnore]
        public bool Selected { get; set; }
        /// <summary>
        /// Revit identifier for the parameter's data type; JsonIgnore keeps it out of saved JSON.
        /// </summary>
        [JsonIgnore]
        public ForgeTypeId datatype { get; set; }
        [JsonIgnore]
        public string categories { get; set; }
        [JsonIgnore]
        public IList<ComboItem> ParameterNames { get; set; }
        /// <summary>
        /// List and combo controls that show the object without a template display this, which is
        /// null until ParameterName is set.
        /// </summary>
        public override string ToString()
        {
            return ParameterName;
        }
    }

    public class ParameterConfiguration
    {
        public string ParameterName { get; set; }
        public string Tag { get; set; }
    }
}
