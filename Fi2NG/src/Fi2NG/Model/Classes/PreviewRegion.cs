/*
 * Pairs a Revit element and phase id with a GUID string, area class and numeric area. ToString
 * yields the GUID.
 */
using Autodesk.Revit.DB;

namespace Fi2NG.Model.Classes
{
    public class PreviewRegion
    {
        public string GUID { get; set; }
        public string AreaClass { get; set; }
        public ElementId PhaseId { get; set; }
        public ElementId Id { get; set; }
        public double Area { get; set; }

        public override string ToString() => GUID;
    }
}
