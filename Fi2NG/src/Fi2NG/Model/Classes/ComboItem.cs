/*
 * Holds one selectable list entry that ties a Revit ElementId to parameter details; ToString
 * returns Text, so list controls display that field.
 */
using Autodesk.Revit.DB;

namespace Fi2NG.Model.Classes
{
    public class ComboItem
    {
        public string Name { get;set;}
        public string Visibility{ get; set; }
        public bool Selected{ get; set; }
        public string GUID { get; set; }
        public string ParameterName { get; set; }
        public string Text;
        public ElementId Id;
        public override string ToString()
        {
            return Text;
        }
    }
}
