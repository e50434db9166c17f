// Stand-in for Revit (RevitAPI.dll): the element kinds the add-ins read and create.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Architecture;

namespace Autodesk.Revit.DB
{
    public class Level : Element
    {
        internal Level(string name, double elevation) : base(BuiltInCategory.OST_Levels) { Name = name; Elevation = elevation; }

        /// <summary>
        /// Elevation is internal and read-only in this stub, while Revit's Level exposes a public
        /// Elevation with a setter.
        /// </summary>
        internal double Elevation { get; }
    }

    public class Phase : Element
    {
        internal Phase(string name) : base(BuiltInCategory.OST_Phases) { Name = name; }
    }

    public enum ElementOnPhaseStatus { New, Existing, Demolished, Temporary }

    public enum PhaseStatusPresentation { ShowByCategory, NotDisplayed }

    public class PhaseFilter : Element
    {
        readonly Dictionary<ElementOnPhaseStatus, PhaseStatusPresentation> presentation = new Dictionary<ElementOnPhaseStatus, PhaseStatusPresentation>();

        PhaseFilter(string name) : base(null) { Name = name; }

        public static PhaseFilter Create(Document document, string name) => document.Add(new PhaseFilter(name));

        public void SetPhaseStatusPresentation(ElementOnPhaseStatus status, PhaseStatusPresentation presentation) =>
            Document.Change(Document, this.presentation, status, presentation);
    }

    public class Wall : Element
    {
        internal Wall(Curve curve, double width) : base(BuiltInCategory.OST_Walls) { Location = new LocationCurve(curve); Width = width; }

        public double Width { get; }
    }

    /// <summary>
    /// FUNCTION_PARAM: 1 for an exterior wall type, 0 for an interior one.
    /// </summary>
    public class WallType : ElementType
    {
        internal WallType(string name, int function) : base(null)
        {
            Name = name;
            AddBuiltIn(BuiltInParameter.FUNCTION_PARAM, StorageType.Integer, function);
        }
    }

    public class ModelLine : Element
    {
        ModelLine() : base(BuiltInCategory.OST_Lines) { }
    }

    public class DirectShape : Element
    {
        DirectShape() : base(null) { }
    }

    public class FamilyInstance : Element
    {
        FamilyInstance() : base(null) { }
    }

    public enum ViewType { FloorPlan }

    public enum ViewFamily { FloorPlan }

    public enum ViewDuplicateOption { Duplicate }

    public class ViewFamilyType : ElementType
    {
        internal ViewFamilyType(string name, ViewFamily family) : base(null)
        {
            Name = name;
            ViewFamily = family;
            AddBuiltIn(BuiltInParameter.DEFAULT_VIEW_TEMPLATE, StorageType.ElementId, ElementId.InvalidElementId);
        }

        public ViewFamily ViewFamily { get; }
    }

    /// <summary>
    /// A view keeps its own category overrides and hidden flags, and element overrides.
    /// </summary>
    public class View : Element
    {
        Dictionary<ElementId, OverrideGraphicSettings> categoryOverrides = new Dictionary<ElementId, OverrideGraphicSettings>();
        Dictionary<ElementId, OverrideGraphicSettings> elementOverrides = new Dictionary<ElementId, OverrideGraphicSettings>();
        Dictionary<ElementId, bool> hidden = new Dictionary<ElementId, bool>();
        bool cropBoxActive, cropBoxVisible;

        internal View(ViewType viewType, bool isTemplate) : base(BuiltInCategory.OST_Views)
        {
            ViewType = viewType;
            IsTemplate = isTemplate;
            AddBuiltIn(BuiltInParameter.VIEW_TEMPLATE, StorageType.ElementId, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.VIEW_PHASE, StorageType.ElementId, ElementId.InvalidElementId);
            AddBuiltIn(BuiltInParameter.VIEW_PHASE_FILTER, StorageType.ElementId, ElementId.InvalidElementId);
        }

        public ViewType ViewType { get; }
        public bool IsTemplate { get; }
        /// <summary>
        /// The setter is internal here, while Revit lets callers set View.Scale.
        /// </summary>
        public int Scale { get; internal set; } = 100;
        public BoundingBoxXYZ CropBox { get; internal set; } = new BoundingBoxXYZ();
        public ElementId ViewTemplateId => get_Parameter(BuiltInParameter.VIEW_TEMPLATE).AsElementId();
        public Level GenLevel => Document.GetElement(LevelId) as Level;
        public XYZ RightDirection => CropBox.Transform.BasisX;

        public bool CropBoxActive
        {
            get => cropBoxActive;
            set { bool old = cropBoxActive; Document?.Changing(() => cropBoxActive = old); cropBoxActive = value; }
        }

        public bool CropBoxVisible
        {
            get => cropBoxVisible;
            set { bool old = cropBoxVisible; Document?.Changing(() => cropBoxVisible = old); cropBoxVisible = value; }
        }

        public OverrideGraphicSettings GetCategoryOverrides(ElementId categoryId) =>
            categoryOverrides.TryGetValue(categoryId, out var o) ? o.Copy() : new OverrideGraphicSettings();

        public void SetCategoryOverrides(ElementId categoryId, OverrideGraphicSettings overrideGraphicSettings) =>
            Document.Change(Document, categoryOverrides, categoryId, overrideGraphicSettings.Copy());

        public void SetElementOverrides(ElementId elementId, OverrideGraphicSettings overrideGraphicSettings) =>
            Document.Change(Document, elementOverrides, elementId, overrideGraphicSettings.Copy());

        public bool GetCategoryHidden(ElementId categoryId) => hidden.TryGetValue(categoryId, out bool h) && h;

        /// <summary>
        /// The stub does not check whether the category can be hidden, while Revit throws an
        /// ArgumentException for a category that cannot be hidden in the view.
        /// </summary>
        public void SetCategoryHidden(ElementId categoryId, bool hide) => Document.Change(Document, hidden, categoryId, hide);

        /// <summary>
        /// Any category that the document's settings can find gives true here, while Revit also
        /// returns false for categories that cannot be hidden in this view.
        /// </summary>
        public bool CanCategoryBeHidden(ElementId categoryId) => Document.Settings.Categories.Find(categoryId) != null;

        /// <summary>
        /// The option is ignored, and every copy gets " Copy 1" appended to its name, so
        /// duplicating one view twice gives two views with the same name; Revit keeps view names
        /// unique.
        /// </summary>
        public ElementId Duplicate(ViewDuplicateOption duplicateOption)
        {
            var copy = (View)Copy();
            copy.Name = Name + " Copy 1";
            return Document.Add(copy).Id;
        }

        internal override Element Copy()
        {
            var copy = (View)base.Copy();
            copy.categoryOverrides = categoryOverrides.ToDictionary(kv => kv.Key, kv => kv.Value.Copy());
            copy.elementOverrides = elementOverrides.ToDictionary(kv => kv.Key, kv => kv.Value.Copy());
            copy.hidden = new Dictionary<ElementId, bool>(hidden);
            return copy;
        }

        /// <summary>
        /// What a view-specific collector finds: the view's own elements, and model elements on
        /// its level and rooms of its phase (an element or view without a level takes any), less
        /// the hidden categories.
        /// </summary>
        internal bool Shows(Element e)
        {
            bool Same(ElementId a, ElementId b) => a == ElementId.InvalidElementId || b == ElementId.InvalidElementId || a == b;
            return !(e is ElementType)
                && (e.OwnerViewId == Id || (e.OwnerViewId == ElementId.InvalidElementId && !(e is View)
                    && Same(e.LevelId, LevelId) && Same(e.get_Parameter(BuiltInParameter.ROOM_PHASE)?.AsElementId() ?? ElementId.InvalidElementId, get_Parameter(BuiltInParameter.VIEW_PHASE).AsElementId())))
                && !(e.Category != null && GetCategoryHidden(e.Category.Id));
        }
    }

    public class ViewPlan : View
    {
        internal ViewPlan() : base(ViewType.FloorPlan, false) { }

        /// <summary>
        /// A plan of the level named after it, in the last phase, cropped to the rooms and walls on
        /// the level, with the type's default template.
        /// </summary>
        public static ViewPlan Create(Document document, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var plan = new ViewPlan { Name = document.GetElement(levelId).Name, LevelId = levelId };
            plan.SetTypeId(viewFamilyTypeId);
            plan.get_Parameter(BuiltInParameter.VIEW_TEMPLATE).Set(document.GetElement(viewFamilyTypeId).get_Parameter(BuiltInParameter.DEFAULT_VIEW_TEMPLATE).AsElementId());
            plan.get_Parameter(BuiltInParameter.VIEW_PHASE).Set(document.Elements.OfType<Phase>().LastOrDefault()?.Id ?? ElementId.InvalidElementId);
            plan.CropBox = Extents(document, levelId);
            return document.Add(plan);
        }

        /// <summary>
        /// The box around the rooms and walls on the level.
        /// </summary>
        internal static BoundingBoxXYZ Extents(Document document, ElementId levelId)
        {
            var points = document.Elements.Where(e => e.LevelId == levelId).SelectMany(e => e is Room room
                ? room.Boundary.SelectMany(loop => loop.SelectMany(s => s.Curve.Tessellate()))
                : e.Location is LocationCurve c ? c.Curve.Tessellate() : Enumerable.Empty<XYZ>()).ToList();
            return points.Count == 0 ? new BoundingBoxXYZ() : new BoundingBoxXYZ
            {
                Min = new XYZ(points.Min(p => p.X), points.Min(p => p.Y), 0),
                Max = new XYZ(points.Max(p => p.X), points.Max(p => p.Y), 0)
            };
        }
    }

    public class ViewSection : View
    {
        ViewSection() : base(ViewType.FloorPlan, false) { }
    }

    public class Viewport : Element
    {
        // The stand-in places no views on sheets, so there are no viewports to read.
        Viewport() : base(BuiltInCategory.OST_Viewports) { }

        /// <summary>
        /// Each member throws NotSupportedException, while Revit returns the placed view's id, its
        /// box outline and its sheet transform.
        /// </summary>
        public ElementId ViewId => throw new NotSupportedException();
        public Outline GetBoxOutline() => throw new NotSupportedException();
        public Transform GetProjectionToSheetTransform() => throw new NotSupportedException();
    }

    /// <summary>
    /// Area (HOST_AREA_COMPUTED, square feet) is the largest loop less the others.
    /// </summary>
    public class FilledRegion : Element
    {
        readonly List<CurveLoop> loops;

        internal FilledRegion(IList<CurveLoop> loops) : base(BuiltInCategory.OST_DetailComponents)
        {
            this.loops = loops.ToList();
            AddBuiltIn(BuiltInParameter.HOST_AREA_COMPUTED, StorageType.Double, computed: () => CurveLoop.Area(this.loops));
            AddBuiltIn(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, StorageType.String);
        }

        public static FilledRegion Create(Document document, ElementId typeId, ElementId viewId, IList<CurveLoop> profileLoops)
        {
            // Only the loops are checked here, and typeId and viewId are taken as given, while
            // Revit throws for a type that is not a filled region type or for a view that cannot
            // hold a filled region.
            if (profileLoops.Count == 0 || profileLoops.Any(l => l.IsOpen()))
            {
                throw new Exceptions.ArgumentException("The loops must be closed.");
            }
            var region = new FilledRegion(profileLoops) { OwnerViewId = viewId };
            region.SetTypeId(typeId);
            return document.Add(region);
        }

        public IList<CurveLoop> GetBoundaries() => loops.Select(l => CurveLoop.Create(l.ToList())).ToList();
    }

    public class FilledRegionType : ElementType
    {
        Color foregroundPatternColor = new Color(0, 0, 0);
        bool isMasking;

        internal FilledRegionType(string name) : base(null) { Name = name; }

        public Color ForegroundPatternColor
        {
            get => foregroundPatternColor;
            set { Color old = foregroundPatternColor; Document?.Changing(() => foregroundPatternColor = old); foregroundPatternColor = value; }
        }

        public bool IsMasking
        {
            get => isMasking;
            set { bool old = isMasking; Document?.Changing(() => isMasking = old); isMasking = value; }
        }
    }

    public class TextNoteType : ElementType
    {
        TextNoteType() : base(null) { }
    }

    /// <summary>
    /// A CAD import's type; its category is the import's, with a subcategory per layer.
    /// </summary>
    public class CADLinkType : ElementType
    {
        internal CADLinkType(string name, Category category) : base(null) { Name = name; this.category = category; }
    }

    public class RevitLinkInstance : Element
    {
        readonly Document link;

        internal RevitLinkInstance(string name, Document link) : base(BuiltInCategory.OST_RvtLinks) { Name = name; this.link = link; }

        public Document GetLinkDocument() => link;
    }

    public class LinePatternElement : Element
    {
        internal LinePatternElement(string name) : base(null) { Name = name; }

        /// <summary>
        /// Solid has no element of its own, only this id.
        /// </summary>
        public static ElementId GetSolidPatternId() => new ElementId(-3);
    }

    public class Material : Element
    {
        internal Material(string name) : base(BuiltInCategory.OST_Materials) { Name = name; }
    }

    public class GraphicsStyle : Element
    {
        internal GraphicsStyle() : base(null) { }
    }

    public class ProjectLocation
    {
        readonly double angle;

        internal ProjectLocation(double angleToTrueNorth) { angle = angleToTrueNorth; }

        /// <summary>
        /// The point is ignored and only Angle is filled in, while Revit's ProjectPosition for a
        /// point also carries its east-west, north-south and elevation values.
        /// </summary>
        public ProjectPosition GetProjectPosition(XYZ point) => new ProjectPosition(angle);
    }

    public class ProjectPosition
    {
        internal ProjectPosition(double angle) { Angle = angle; }

        /// <summary>
        /// Radians from project north to true north.
        /// </summary>
        public double Angle { get; }
    }

    public enum ExportRange { SetOfViews }

    public enum ZoomFitType { Zoom }

    public enum ImageFileType { TIFF }

    public enum ImageResolution { DPI_72, DPI_150, DPI_300, DPI_600 }

    public class ImageExportOptions
    {
        internal IList<ElementId> ViewIds { get; private set; } = new List<ElementId>();

        public void SetViewsAndSheets(IList<ElementId> viewsAndSheets) => ViewIds = viewsAndSheets.ToList();

        public ExportRange ExportRange { get; set; }
        public string FilePath { get; set; }
        public ZoomFitType ZoomType { get; set; }
        public ImageFileType HLRandWFViewsFileType { get; set; }
        public ImageResolution ImageResolution { get; set; }
        public int Zoom { get; set; } = 100;
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    /// <summary>
    /// A room's boundary is loops of segments, each a curve with the element that bounds it (a
    /// wall of this document, or of a link: the link instance and the linked element).
    /// </summary>
    public class Room : Element
    {
        internal Room(string name, string number, ElementId phaseId, XYZ location, IList<IList<BoundarySegment>> boundary) : base(BuiltInCategory.OST_Rooms)
        {
            AddBuiltIn(BuiltInParameter.ROOM_PHASE, StorageType.ElementId, phaseId);
            Name = name;
            Number = number;
            Location = location == null ? null : new LocationPoint(location);
            Boundary = boundary;
            AddBuiltIn(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS, StorageType.String);
        }

        internal IList<IList<BoundarySegment>> Boundary { get; }

        public string Number { get; }
        public Level Level => Document.GetElement(LevelId) as Level;

        /// <summary>
        /// Square feet; 0 for a room without a boundary.
        /// </summary>
        public double Area => CurveLoop.Area(Boundary.Select(loop => CurveLoop.Create(loop.Select(s => s.Curve).ToList())));

        /// <summary>
        /// New segment objects on each call, as the loops are worked out again.
        /// </summary>
        public IList<IList<BoundarySegment>> GetBoundarySegments(SpatialElementBoundaryOptions options) =>
            Boundary.Select(loop => (IList<BoundarySegment>)loop.Select(s => new BoundarySegment(s.Curve, s.ElementId, s.LinkElementId)).ToList()).ToList();
    }
}

namespace Autodesk.Revit.DB
{
    public class BoundarySegment
    {
        internal BoundarySegment(Curve curve, ElementId elementId, ElementId linkElementId)
        {
            Curve = curve;
            ElementId = elementId;
            LinkElementId = linkElementId;
        }

        internal Curve Curve { get; }
        public ElementId ElementId { get; }
        public ElementId LinkElementId { get; }

        public Curve GetCurve() => Curve;
    }

    public enum SpatialElementBoundaryLocation { Finish }

    public class SpatialElementBoundaryOptions
    {
        public SpatialElementBoundaryLocation SpatialElementBoundaryLocation { get; set; }
    }
}
