// Builds the stand-in's Document from a JSON model file (the README describes the form):
// lengths in feet, angles in degrees, elements referred to by name, walls by "id".
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.Json;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace RevitHost
{
    /// <summary>
    /// Turns a parsed JSON model into a Document, adding parts in an order where each can find by
    /// name what it needs: bindings, phases, materials, line patterns and types, then levels, CAD
    /// import categories, walls, rooms, view templates, views, filled regions and linked models,
    /// each link loaded through a nested ModelFile. New ids are numbered from one above the largest
    /// "id" number anywhere in the JSON, and the document is marked as loading until the end. A
    /// room with no location sits at the middle of its first loop's bounding box, and rooms and
    /// views with no phase take the last phase. Lookups through Named throw FormatException when
    /// nothing matches.
    /// </summary>
    sealed class ModelFile
    {
        readonly Document doc;

        internal ModelFile(string file) : this(JsonDocument.Parse(File.ReadAllText(file)).RootElement, Path.ChangeExtension(Path.GetFullPath(file), ".rvt")) { }

        ModelFile(JsonElement m, string defaultPath)
        {
            string path = Str(m, "path") ?? defaultPath;
            doc = new Document(Str(m, "title") ?? Path.GetFileNameWithoutExtension(path), path) { loading = true, nextId = MaxId(m) + 1 };
            doc.Units = new Units(new Dictionary<ForgeTypeId, ForgeTypeId> { [SpecTypeId.Area] = Str(m, "areaUnit") == "SquareFeet" ? UnitTypeId.SquareFeet : UnitTypeId.SquareMeters });
            doc.AngleToTrueNorth = Num(m, "angleToTrueNorth") * Math.PI / 180;

            foreach (var p in Items(m, "parameters"))
            {
                Bind(Str(p, "name"), DataTypes[Str(p, "type")], Items(p, "categories").Select(c => Category(c.GetString())));
            }
            foreach (string name in Names(m, "phases")) doc.Add(new Phase(name));
            foreach (string name in Names(m, "materials")) doc.Add(new Material(name));
            foreach (string name in Names(m, "linePatterns")) doc.Add(new LinePatternElement(name));
            foreach (string name in Names(m, "viewFamilyTypes")) doc.Add(new ViewFamilyType(name, ViewFamily.FloorPlan));
            foreach (string name in Names(m, "filledRegionTypes")) doc.Add(new FilledRegionType(name));
            foreach (var e in Items(m, "levels")) Values(Add(e, new Level(Str(e, "name"), Num(e, "elevation"))), e);

            foreach (var e in Items(m, "cadImports"))
            {
                var import = NewCategory(Str(e, "name"), null);
                foreach (var l in Items(e, "layers"))
                {
                    var layer = NewCategory(Str(l, "name"), import);
                    if (l.TryGetProperty("color", out var color)) layer.LineColor = Rgb(color);
                    if (l.TryGetProperty("weight", out var weight)) layer.SetLineWeight(weight.GetInt32(), GraphicsStyleType.Projection);
                    if (Str(l, "pattern") is string pattern) layer.SetLinePatternId(Pattern(pattern), GraphicsStyleType.Projection);
                    if (Str(l, "material") is string material) layer.Material = Named<Material>(material);
                }
                Add(e, new CADLinkType(Str(e, "name"), import));
            }

            foreach (var e in Items(m, "walls"))
            {
                bool exterior = e.TryGetProperty("exterior", out var x) && x.GetBoolean();
                string typeName = exterior ? "Exterior" : "Interior";
                var type = doc.Elements.OfType<WallType>().FirstOrDefault(t => t.Name == typeName) ?? doc.Add(new WallType(typeName, exterior ? 1 : 0));
                var level = Named<Level>(Str(e, "level"));
                XYZ start = Point(e.GetProperty("start"), level.Elevation), end = Point(e.GetProperty("end"), level.Elevation);
                Curve curve = e.TryGetProperty("mid", out var mid) ? Arc.Create(start, end, Point(mid, level.Elevation)) : (Curve)Line.CreateBound(start, end);
                Add(e, new Wall(curve, Num(e, "width")) { LevelId = level.Id }).SetTypeId(type.Id);
            }

            ElementId lastPhase = doc.Elements.OfType<Phase>().LastOrDefault()?.Id ?? ElementId.InvalidElementId;
            foreach (var e in Items(m, "rooms"))
            {
                var level = Named<Level>(Str(e, "level"));
                var boundary = Items(e, "boundary").Select(loop => Segments(loop, level.Elevation)).ToList();
                var outer = boundary.FirstOrDefault()?.Select(s => s.GetCurve().GetEndPoint(0)).ToList();
                XYZ location = e.TryGetProperty("location", out var at) ? Point(at, level.Elevation)
                    : outer == null ? null : new XYZ((outer.Min(p => p.X) + outer.Max(p => p.X)) / 2, (outer.Min(p => p.Y) + outer.Max(p => p.Y)) / 2, level.Elevation);
                ElementId phase = Str(e, "phase") is string name ? Named<Phase>(name).Id : lastPhase;
                Values(Add(e, new Room(Str(e, "name"), Str(e, "number"), phase, location, boundary) { LevelId = level.Id }), e);
            }

            foreach (var e in Items(m, "viewTemplates")) AddView(e, new View(ViewType.FloorPlan, true), lastPhase);
            foreach (var e in Items(m, "views")) AddView(e, new ViewPlan(), lastPhase);
            ActiveView = doc.Elements.OfType<View>().FirstOrDefault(v => !v.IsTemplate && (Str(m, "activeView") ?? v.Name) == v.Name);

            foreach (var e in Items(m, "filledRegions"))
            {
                var view = doc.Elements.OfType<View>().First(v => v.Name == Str(e, "view"));
                var loops = Items(e, "loops").Select(l => CurveLoop.Create(Segments(l, view.GenLevel?.Elevation ?? 0).Select(s => s.GetCurve()).ToList())).ToList();
                var region = Add(e, new FilledRegion(loops) { OwnerViewId = view.Id });
                region.SetTypeId(Str(e, "type") is string type ? Named<FilledRegionType>(type).Id : doc.Elements.OfType<FilledRegionType>().First().Id);
                Values(region, e);
            }

            foreach (var e in Items(m, "links"))
            {
                string name = Str(e, "name");
                Add(e, new RevitLinkInstance(name, new ModelFile(e.GetProperty("model"), Path.Combine(Path.GetDirectoryName(path), name)).doc));
            }

            Selection = Items(m, "selection").Select(i => new ElementId(i.GetInt64())).ToList();
            doc.loading = false;
        }

        internal Document Document => doc;
        internal View ActiveView { get; }
        internal List<ElementId> Selection { get; }

        static readonly Dictionary<string, ForgeTypeId> DataTypes = new Dictionary<string, ForgeTypeId>
        {
            ["Text"] = SpecTypeId.String.Text, ["Area"] = SpecTypeId.Area, ["YesNo"] = SpecTypeId.Boolean.YesNo, ["Number"] = SpecTypeId.Number
        };

        T Add<T>(JsonElement e, T element) where T : Element => doc.Add(element, e.TryGetProperty("id", out var id) ? id.GetInt64() : 0);

        T Named<T>(string name) where T : Element =>
            doc.Elements.OfType<T>().FirstOrDefault(e => e.Name == name) ?? throw new FormatException("The model has no " + typeof(T).Name + " named \"" + name + "\".");

        /// <summary>
        /// "OST_..." names a built-in category, anything else a CAD import.
        /// </summary>
        Category Category(string name) => Enum.TryParse(name, out BuiltInCategory builtIn)
            ? doc.Settings.Categories.get_Item(builtIn) : doc.Settings.Categories.all.First(c => c.Parent == null && c.Name == name);

        Category NewCategory(string name, Category parent)
        {
            var category = new Category(doc, new ElementId(doc.NextId()), name, parent);
            doc.Settings.Categories.all.Add(category);
            parent?.SubCategories.list.Add(category);
            return category;
        }

        ElementId Pattern(string name) => name == "Solid" ? LinePatternElement.GetSolidPatternId() : Named<LinePatternElement>(name).Id;

        void Bind(string name, ForgeTypeId type, IEnumerable<Category> categories)
        {
            var set = new CategorySet();
            foreach (var category in categories) set.Insert(category);
            doc.ParameterBindings.Insert(new Definition(name, type), new InstanceBinding(set), GroupTypeId.Text);
        }

        /// <summary>
        /// "values": parameter name to value; a name not bound yet is bound to the element's
        /// category with the value's type (text, Yes/No or number).
        /// </summary>
        void Values(Element element, JsonElement e)
        {
            if (!e.TryGetProperty("values", out var values)) return;
            foreach (var v in values.EnumerateObject())
            {
                if (element.LookupParameter(v.Name) == null)
                {
                    var kind = v.Value.ValueKind;
                    Bind(v.Name, kind == JsonValueKind.String ? SpecTypeId.String.Text : kind == JsonValueKind.Number ? SpecTypeId.Number : SpecTypeId.Boolean.YesNo, new[] { element.Category });
                }
                Parameter p = element.LookupParameter(v.Name) ?? throw new FormatException("\"" + v.Name + "\" is bound to other categories: list it under \"parameters\".");
                if (p.StorageType == StorageType.String) p.Set(v.Value.GetString());
                else if (p.StorageType == StorageType.Double) p.Set(v.Value.GetDouble());
                else p.Set(v.Value.ValueKind == JsonValueKind.True ? 1 : v.Value.ValueKind == JsonValueKind.False ? 0 : v.Value.GetInt32());
            }
        }

        void AddView(JsonElement e, View view, ElementId lastPhase)
        {
            view.Name = Str(e, "name");
            if (Str(e, "level") is string level) view.LevelId = Named<Level>(level).Id;
            if (!view.IsTemplate) view.SetTypeId((Str(e, "type") is string type ? Named<ViewFamilyType>(type) : doc.Elements.OfType<ViewFamilyType>().First()).Id);
            if (e.TryGetProperty("scale", out var scale)) view.Scale = scale.GetInt32();
            view.CropBox = e.TryGetProperty("crop", out var c)
                ? new BoundingBoxXYZ { Min = new XYZ(c[0].GetDouble(), c[1].GetDouble(), 0), Max = new XYZ(c[2].GetDouble(), c[3].GetDouble(), 0) }
                : ViewPlan.Extents(doc, view.LevelId);
            view.CropBox.Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, Num(e, "rotation") * Math.PI / 180, XYZ.Zero);
            view.get_Parameter(BuiltInParameter.VIEW_PHASE).Set(Str(e, "phase") is string phase ? Named<Phase>(phase).Id : lastPhase);
            if (Str(e, "template") is string template)
            {
                view.get_Parameter(BuiltInParameter.VIEW_TEMPLATE).Set(doc.Elements.OfType<View>().First(v => v.IsTemplate && v.Name == template).Id);
            }
            Add(e, view);
            foreach (var o in Items(e, "overrides"))
            {
                var category = Category(Str(o, "category"));
                if (Str(o, "subcategory") is string sub) category = category.SubCategories[sub];
                var settings = view.GetCategoryOverrides(category.Id);
                if (o.TryGetProperty("projectionLineWeight", out var weight)) settings.SetProjectionLineWeight(weight.GetInt32());
                if (o.TryGetProperty("projectionLineColor", out var color)) settings.SetProjectionLineColor(Rgb(color));
                if (Str(o, "projectionLinePattern") is string pattern) settings.SetProjectionLinePatternId(Pattern(pattern));
                if (o.TryGetProperty("cutForegroundPatternColor", out var cut)) settings.SetCutForegroundPatternColor(Rgb(cut));
                view.SetCategoryOverrides(category.Id, settings);
                if (o.TryGetProperty("hidden", out var hidden)) view.SetCategoryHidden(category.Id, hidden.GetBoolean());
            }
        }

        /// <summary>
        /// A loop: "points" [x, y] in order, and optionally "walls", per segment (from a point to
        /// the next) the id of the wall bounding it, [link instance id, linked wall id] or null.
        /// </summary>
        static IList<BoundarySegment> Segments(JsonElement loop, double z)
        {
            var points = Items(loop, "points").Select(p => Point(p, z)).ToList();
            var walls = Items(loop, "walls").ToList();
            return points.Select((p, i) =>
            {
                JsonElement wall = i < walls.Count ? walls[i] : default;
                bool linked = wall.ValueKind == JsonValueKind.Array;
                return new BoundarySegment(Line.CreateBound(p, points[(i + 1) % points.Count]),
                    wall.ValueKind == JsonValueKind.Number ? new ElementId(wall.GetInt64()) : linked ? new ElementId(wall[0].GetInt64()) : ElementId.InvalidElementId,
                    linked ? new ElementId(wall[1].GetInt64()) : ElementId.InvalidElementId);
            }).ToList();
        }

        static long MaxId(JsonElement e) => e.ValueKind == JsonValueKind.Object
            ? e.EnumerateObject().Select(p => p.Name == "id" && p.Value.ValueKind == JsonValueKind.Number ? p.Value.GetInt64() : MaxId(p.Value)).DefaultIfEmpty(0).Max()
            : e.ValueKind == JsonValueKind.Array ? e.EnumerateArray().Select(MaxId).DefaultIfEmpty(0).Max() : 0;

        static IEnumerable<JsonElement> Items(JsonElement o, string name) => o.TryGetProperty(name, out var a) ? a.EnumerateArray() : Enumerable.Empty<JsonElement>();
        static IEnumerable<string> Names(JsonElement o, string name) => Items(o, name).Select(n => n.GetString());
        static string Str(JsonElement o, string name) => o.TryGetProperty(name, out var v) && v.ValueKind == JsonValueKind.String ? v.GetString() : null;
        static double Num(JsonElement o, string name) => o.TryGetProperty(name, out var v) ? v.GetDouble() : 0;
        static XYZ Point(JsonElement p, double z) => new XYZ(p[0].GetDouble(), p[1].GetDouble(), p.GetArrayLength() > 2 ? p[2].GetDouble() : z);
        static Color Rgb(JsonElement c) => new Color(c[0].GetByte(), c[1].GetByte(), c[2].GetByte());
    }
}
