/*
 * Holds the settable state of one parameter being configured: its tag and name, flags, an optional
 * Revit datatype and categories text, a Material Design icon kind for status, and the names
 * offered in a dropdown.
 */
using Autodesk.Revit.DB;
using Fi2NG.Model.Classes;
using Fi2NG.Model.Interface;
using MaterialDesignThemes.Wpf;
using System.Collections.Generic;

namespace Fi2NG.Model.Parameters
{
    /// <summary>
    /// A parameter to be configured.
    /// </summary>
    public class ConfigurationParameter : IParameter
    {
        public bool Selected { get; set; } = false;
        public string Tag { get; set; }
        public string ParameterName { get; set; }
        public bool Active {  get; set; }
        public string? Purpose { get; set; }
        public string? ParameterType { get; set; }
        public bool Shared { get; set; }
        public bool Vary { get; set; }
        /// <summary>
        /// Stores an icon identifier rather than status text.
        /// </summary>
        public PackIconKind Status { get; set; }
        public bool Selectable { get; set; }
        public ForgeTypeId? datatype { get; set; }
        public string? categories { get; set; }

        /// <summary>
        /// names of parameters to be configured (to create a dropdown selection menu)
        /// </summary>
        public IList<ComboItem>? ParameterNames { get; set; }

        /// <summary>
        /// Displays the parameter by its name, which is null until ParameterName is assigned.
        /// </summary>
        public override string ToString()
        {
            return ParameterName;
        }
    }
}
