using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Fi2NG.Model.Parameters;

namespace Fi2NG.Model.Classes
{
    /// <summary>
    /// One room row of the Fi2NG list. The room's data is read once, when the row is made; the
    /// mapped parameters are copied in by the model, and the areas come from the room's preview
    /// regions (internal units, square feet).
    /// </summary>
    public class Fi2Room
    {
        public ElementId Id { get; set; }
        public string Name { get; set; }
        public string Number { get; set; }
        public string Comments { get; set; }
        public string Level { get; set; }
        public ElementId LevelId { get; set; }
        public string Phase { get; set; }
        public ElementId PhaseId { get; set; }
        public XYZ Location { get; set; }

        /// <summary>
        /// Read once: the boundary helpers match segments by reference across calls.
        /// </summary>
        public IList<IList<BoundarySegment>> BoundarySegments { get; set; }

        public string GUID { get; set; }
        public string Zone { get; set; }
        public string Property { get; set; }
        public string Building { get; set; }
        public string Plane { get; set; }
        public bool ATemp { get; set; }
        public XMLPlan XMLPlan { get; set; }

        public bool Selected { get; set; }
        public bool Selectable { get; set; } = true;

        public double BTA { get; set; }
        public double BRA { get; set; }
        public double NTA { get; set; }
        public double ZoneArea { get; set; }
        public double _ZoneArea { get; set; }

        public List<PreviewRegion> PreviewRegions { get; set; } = new List<PreviewRegion>();
        public PreviewRegion bta_region, bra_region, nta_region;
        public int Previews { get; set; }

        public IList<StandardParameter> CustomParameters { get; set; }

        // Held as object so that the class loads where WPF's types are missing.
        private object xlaPathGeometry;
        public System.Windows.Media.PathGeometry XLAPathGeometry
        {
            get { return (System.Windows.Media.PathGeometry)xlaPathGeometry; }
            set { xlaPathGeometry = value; }
        }

        public Fi2Room(Document doc, Element element)
        {
            var room = (Room)element;
            Id = room.Id;
            Name = room.Name;
            Number = room.Number;
            Comments = room.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS)?.AsString();
            LevelId = room.LevelId;
            Level = room.Level?.Name;
            PhaseId = room.get_Parameter(BuiltInParameter.ROOM_PHASE).AsElementId();
            Phase = doc.GetElement(PhaseId)?.Name;
            Location = (room.Location as LocationPoint)?.Point;
            BoundarySegments = room.GetBoundarySegments(new SpatialElementBoundaryOptions());
        }

        /// <summary>
        /// Takes the first preview of each area class as the room's area of that class; a class
        /// without a preview gives 0.
        /// </summary>
        public void UpdatePreviewRegions()
        {
            bta_region = PreviewRegions.FirstOrDefault(r => r.AreaClass == "BTA");
            bra_region = PreviewRegions.FirstOrDefault(r => r.AreaClass == "BRA");
            nta_region = PreviewRegions.FirstOrDefault(r => r.AreaClass == "NTA");
            BTA = bta_region?.Area ?? 0;
            BRA = bra_region?.Area ?? 0;
            NTA = nta_region?.Area ?? 0;
            Previews = PreviewRegions.Count;
        }
    }
}
