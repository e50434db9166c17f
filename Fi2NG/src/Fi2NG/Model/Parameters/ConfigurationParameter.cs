/*
 * Describes one configurable Revit parameter as a plain set of settable properties implementing
 * IParameter, with no behaviour beyond returning ParameterName from ToString. It carries both
 * Revit data, such as a ForgeTypeId data type, and interface data: a Material Design status icon,
 * selection flags and a list of ComboItem choices.
 */
using System.Collections.Generic;
using Fi2NG.Model.Classes;
using Fi2NG.Model.Interface;

namespace Fi2NG.Model.Parameters
{
    public class ConfigurationParameter:IParameter
    {
        public bool Selected { get; set; }
        
        public string Tag
        {
            get ;
            set ;
        }
        
        public string ParameterName
        {
            get ;
            set ;
        }
        
        public bool Active
        {
            get ;
            set ;
        }
        
        public string Purpose
        {
            get ;
            set ;
        }
        public string ParameterType
        {
            get ;
            set ;
        }
        
        public bool Shared
        {
            get ;
            set ;
        }
        
        public bool Vary
        {
            get ;
            set ;
        }

        public MaterialDesignThemes.Wpf.PackIconKind Status{ get; set; }

        public bool Selectable{ get; set; }

        public Autodesk.Revit.DB.ForgeTypeId datatype { get; set; }

        public string categories { get; set; }
        /// <summary>
        /// No default list is assigned, so this stays null until set.
        /// </summary>
        public IList<ComboItem> ParameterNames { get; set; }
        public override string ToString()
        {
            return ParameterName;
        }
    }
}
