/*
 * Describes one parameter entry. When it is serialized with System.Text.Json, only ParameterName
 * and Tag are written. Every JsonIgnore-marked property holds in-memory state only: selection
 * flags, a status icon, the Revit data type, categories and a list of name choices.
 */
using System.Collections.Generic;

using MaterialDesignThemes.Wpf;

using Autodesk.Revit.DB;
using Fi2NG.Model.Interfaces;
using System.Text.Json.Serialization;

namespace Fi2NG.Model.Classes
{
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
        [JsonIgnore]
        public ForgeTypeId datatype { get; set; }
        [JsonIgnore]
        public string categories { get; set; }
        [JsonIgnore]
        public IList<ComboItem> ParameterNames { get; set; }
        /// <summary>
        /// Returns ParameterName, so anything that shows this object as text displays the name,
        /// which may be null.
        /// </summary>
        public override string ToString()
        {
            return ParameterName;
        }
    }
}
