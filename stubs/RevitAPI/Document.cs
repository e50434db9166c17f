// Stand-in for Revit (RevitAPI.dll): the document, its elements and categories, transactions
// that undo on roll-back, and the element collector.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;

[assembly: InternalsVisibleTo("RevitHost")]

namespace Autodesk.Revit.DB
{
    public class ElementId : IEquatable<ElementId>
    {
        public static ElementId InvalidElementId { get; } = new ElementId(-1);

        public ElementId(long value) { Value = value; }
        public ElementId(BuiltInCategory category) : this((long)category) { }

        public long Value { get; }

        public bool Equals(ElementId other) => other is object && other.Value == Value;
        public override bool Equals(object obj) => Equals(obj as ElementId);
        public override int GetHashCode() => Value.GetHashCode();
        public static bool operator ==(ElementId a, ElementId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ElementId a, ElementId b) => !(a == b);
        public override string ToString() => Value.ToString();
    }

    public class ElementSet { }

    public class Element
    {
        string name;
        ElementId typeId = ElementId.InvalidElementId;
        internal Dictionary<BuiltInParameter, Parameter> builtIn = new Dictionary<BuiltInParameter, Parameter>();
        internal Dictionary<Definition, Parameter> bound = new Dictionary<Definition, Parameter>();
        readonly BuiltInCategory? builtInCategory;
        internal Category category;

        internal Element(BuiltInCategory? category) { builtInCategory = category; }

        internal Document Document { get; set; }
        public ElementId Id { get; internal set; }
        public ElementId OwnerViewId { get; internal set; } = ElementId.InvalidElementId;
        public ElementId LevelId { get; internal set; } = ElementId.InvalidElementId;
        public Location Location { get; internal set; }

        public Category Category => category ?? (builtInCategory.HasValue ? Document?.Settings.Categories.get_Item(builtInCategory.Value) : null);

        public virtual string Name
        {
            get => name;
            set { string old = name; Document?.Changing(() => name = old); name = value; }
        }

        public ElementId GetTypeId() => typeId;

        public ElementId ChangeTypeId(ElementId typeId)
        {
            ElementId old = this.typeId;
            Document?.Changing(() => this.typeId = old);
            this.typeId = typeId;
            return Id;
        }

        internal void SetTypeId(ElementId id) => typeId = id;

        public Parameter get_Parameter(BuiltInParameter parameter) => builtIn.TryGetValue(parameter, out var p) ? p : null;

        /// <summary>
        /// A built-in parameter by its name, else a parameter bound to this element's category.
        /// </summary>
        public Parameter LookupParameter(string name)
        {
            Parameter own = builtIn.Values.FirstOrDefault(p => p.Definition.Name == name);
            if (own != null) return own;
            Definition definition = Document?.ParameterBindings.Find(name, this);
            if (definition == null) return null;
            if (!bound.TryGetValue(definition, out var parameter))
            {
                bound[definition] = parameter = new Parameter(this, definition);
            }
            return parameter;
        }

        /// <summary>
        /// Always null in this stub, whereas Revit returns the element's geometry for the given
        /// options.
        /// </summary>
        public GeometryElement get_Geometry(Options options) => null;

        internal void AddBuiltIn(BuiltInParameter parameter, StorageType storage, object value = null, Func<object> computed = null)
        {
            ForgeTypeId type = storage == StorageType.String ? SpecTypeId.String.Text : storage == StorageType.Double ? SpecTypeId.Area : new ForgeTypeId("");
            builtIn[parameter] = new Parameter(this, new Definition(Parameter.NameOf(parameter), type, storage), value, computed);
        }

        /// <summary>
        /// A copy with its own parameters, not yet in a document.
        /// </summary>
        internal virtual Element Copy()
        {
            var copy = (Element)MemberwiseClone();
            copy.Document = null;
            copy.builtIn = builtIn.ToDictionary(kv => kv.Key, kv => kv.Value.CopyFor(copy));
            copy.bound = bound.ToDictionary(kv => kv.Key, kv => kv.Value.CopyFor(copy));
            return copy;
        }
    }

    public class ElementType : Element
    {
        internal ElementType(BuiltInCategory? category) : base(category) { }

        public ElementType Duplicate(string name)
        {
            var copy = (ElementType)Copy();
            copy.Name = name;
            return Document.Add(copy);
        }
    }

    public class Document
    {
        readonly SortedDictionary<long, Element> elements = new SortedDictionary<long, Element>();
        internal long nextId = 1;
        internal Transaction open;
        internal bool loading;

        internal Document(string title, string pathName)
        {
            Title = title;
            PathName = pathName;
            Settings = new Settings(this);
            ParameterBindings = new BindingMap(this);
        }

        public string Title { get; }
        public string PathName { get; }
        public Settings Settings { get; }
        public BindingMap ParameterBindings { get; }
        internal Units Units { get; set; }
        internal double AngleToTrueNorth { get; set; }

        public Units GetUnits() => Units;

        public ProjectLocation ActiveProjectLocation => new ProjectLocation(AngleToTrueNorth);

        public Element GetElement(ElementId id) => id != null && elements.TryGetValue(id.Value, out var e) ? e : null;

        internal IList<Element> Elements => elements.Values.ToList();

        /// <summary>
        /// Values are worked out when read, so there is nothing to bring up to date.
        /// </summary>
        public void Regenerate() { }

        internal long NextId() => nextId++;

        internal T Add<T>(T element, long id = 0) where T : Element
        {
            element.Id = new ElementId(id > 0 ? id : NextId());
            nextId = Math.Max(nextId, element.Id.Value + 1);
            element.Document = this;
            Changing(() => elements.Remove(element.Id.Value));
            elements[element.Id.Value] = element;
            return element;
        }

        /// <summary>
        /// Deletes the elements and the elements owned by deleted views.
        /// </summary>
        public ICollection<ElementId> Delete(ICollection<ElementId> elementIds)
        {
            var gone = elements.Values.Where(e => elementIds.Contains(e.Id)).ToList();
            // Only elements owned by a deleted view go with it here; Revit also deletes other
            // dependents, such as doors hosted in a deleted wall.
            gone.AddRange(elements.Values.Where(e => gone.Any(v => v.Id == e.OwnerViewId)).Except(gone).ToList());
            Changing(() => gone.ForEach(e => elements[e.Id.Value] = e));
            gone.ForEach(e => elements.Remove(e.Id.Value));
            return gone.Select(e => e.Id).ToList();
        }

        /// <summary>
        /// Each change to the model goes through here with the step that undoes it.
        /// </summary>
        internal void Changing(Action undo)
        {
            if (loading) return;
            if (open == null) throw new Exceptions.InvalidOperationException("Attempt to modify the model outside of transaction.");
            open.undo.Add(undo);
        }

        internal static void Change<TKey, TValue>(Document document, IDictionary<TKey, TValue> map, TKey key, TValue value)
        {
            bool had = map.TryGetValue(key, out TValue old);
            document?.Changing(() => { if (had) map[key] = old; else map.Remove(key); });
            map[key] = value;
        }

        /// <summary>
        /// Renders each view as a blank TIFF of its crop size at the asked resolution, named
        /// "&lt;FilePath&gt; - &lt;view type&gt; - &lt;view name&gt;.tif".
        /// </summary>
        public void ExportImage(ImageExportOptions options)
        {
            foreach (View view in options.ViewIds.Select(GetElement).Cast<View>())
            {
                string type = Regex.Replace(view.ViewType.ToString(), "(?<=[a-z])(?=[A-Z])", " ");
                string name = Regex.Replace(view.Name, "[./*\"]", "-");
                int dpi = int.Parse(options.ImageResolution.ToString().Substring(4));
                XYZ size = view.CropBox.Max - view.CropBox.Min;
                // Feet to inches on paper at the view's scale, then to pixels.
                int Pixels(double feet) => Math.Max(1, (int)Math.Round(feet * 12 / view.Scale * options.Zoom / 100 * dpi));
                TiffImage.WriteBlank(options.FilePath + " - " + type + " - " + name + ".tif", Pixels(size.X), Pixels(size.Y), dpi);
            }
        }
    }

    public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed }

    public class Transaction : IDisposable
    {
        readonly Document document;
        internal readonly List<Action> undo = new List<Action>();
        TransactionStatus status = TransactionStatus.Uninitialized;

        public Transaction(Document document) { this.document = document; }
        /// <summary>
        /// The name is dropped here, as it is by Start(name); in Revit it labels the undo entry.
        /// </summary>
        public Transaction(Document document, string name) : this(document) { }

        public TransactionStatus Start(string name) => Start();

        public TransactionStatus Start()
        {
            if (document.open != null) throw new Exceptions.InvalidOperationException("Another transaction is open.");
            document.open = this;
            return status = TransactionStatus.Started;
        }

        public TransactionStatus Commit()
        {
            End();
            return status = TransactionStatus.Committed;
        }

        public TransactionStatus RollBack()
        {
            End();
            for (int i = undo.Count - 1; i >= 0; i--) undo[i]();
            return status = TransactionStatus.RolledBack;
        }

        public void Dispose()
        {
            if (status == TransactionStatus.Started) RollBack();
        }

        void End()
        {
            if (status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has not been started.");
            document.open = null;
        }
    }

    public class FilteredElementCollector : IEnumerable<Element>
    {
        IEnumerable<Element> elements;

        public FilteredElementCollector(Document document) { elements = document.Elements; }

        /// <summary>
        /// The elements shown in the view.
        /// </summary>
        public FilteredElementCollector(Document document, ElementId viewId)
        {
            var view = (View)document.GetElement(viewId);
            elements = document.Elements.Where(view.Shows).ToList();
        }

        FilteredElementCollector Where(Func<Element, bool> test)
        {
            elements = elements.Where(test);
            return this;
        }

        public FilteredElementCollector OfClass(Type type) => Where(type.IsInstanceOfType);
        public FilteredElementCollector WherePasses(ElementFilter filter) => Where(filter.Passes);
        public FilteredElementCollector WhereElementIsElementType() => Where(e => e is ElementType);
        public FilteredElementCollector WhereElementIsNotElementType() => Where(e => !(e is ElementType));
        /// <summary>
        /// With no filter applied this returns every element in the document, where Revit's
        /// collector throws.
        /// </summary>
        public IList<Element> ToElements() => elements.ToList();
        public IEnumerator<Element> GetEnumerator() => elements.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class ElementFilter
    {
        internal abstract bool Passes(Element element);
    }

    public class ElementCategoryFilter : ElementFilter
    {
        readonly ElementId categoryId;

        public ElementCategoryFilter(BuiltInCategory category) { categoryId = new ElementId(category); }

        internal override bool Passes(Element element) => element.Category?.Id == categoryId;
    }

    public class ElementClassFilter : ElementFilter
    {
        readonly Type type;

        public ElementClassFilter(Type type) { this.type = type; }

        internal override bool Passes(Element element) => type.IsInstanceOfType(element);
    }

    public enum BuiltInCategory
    {
        /// <summary>
        /// Values run up from -2000 one by one; Revit's members have other values (OST_Walls is
        /// -2000011), so numeric category ids saved from Revit don't match here.
        /// </summary>
        OST_CLines = -2000, OST_DetailComponents, OST_Doors, OST_Elev, OST_ElevationMarks, OST_Levels, OST_Lines, OST_Materials,
        OST_Phases, OST_Rooms, OST_RvtLinks, OST_Sections, OST_Viewports, OST_Views, OST_VolumeOfInterest, OST_Walls
    }

    public class Settings
    {
        internal Settings(Document document) { Categories = new Categories(document); }

        public Categories Categories { get; }
    }

    public class Categories
    {
        readonly Document document;
        internal readonly List<Category> all = new List<Category>();

        internal Categories(Document document)
        {
            this.document = document;
            foreach (BuiltInCategory c in Enum.GetValues(typeof(BuiltInCategory)))
            {
                // Names come from the enum name, so OST_DetailComponents gives "Detail Components"
                // and OST_CLines gives "CLines", which need not match Revit's names; no category
                // starts with subcategories, so Lines has none of Revit's built-in line styles.
                all.Add(new Category(document, new ElementId(c), Regex.Replace(c.ToString().Substring(4), "(?<=[a-z])(?=[A-Z])", " "), null));
            }
        }

        public Category get_Item(BuiltInCategory category) => Find(new ElementId(category));

        internal Category Find(ElementId id) => all.FirstOrDefault(c => c.Id == id);

        public Category NewSubcategory(Category parentCategory, string name)
        {
            // A duplicate name under the same parent is accepted here, where Revit throws an
            // ArgumentException.
            var sub = new Category(document, new ElementId(document.NextId()), name, parentCategory);
            document.Changing(() => { all.Remove(sub); parentCategory.SubCategories.list.Remove(sub); });
            all.Add(sub);
            parentCategory.SubCategories.list.Add(sub);
            return sub;
        }
    }

    public enum GraphicsStyleType { Projection }

    public class Category
    {
        readonly Document document;
        Color lineColor = new Color(0, 0, 0);
        ElementId materialId = ElementId.InvalidElementId;
        readonly Dictionary<GraphicsStyleType, int> weights = new Dictionary<GraphicsStyleType, int>();
        readonly Dictionary<GraphicsStyleType, ElementId> patterns = new Dictionary<GraphicsStyleType, ElementId>();

        internal Category(Document document, ElementId id, string name, Category parent)
        {
            this.document = document;
            Id = id;
            Name = name;
            Parent = parent;
        }

        public static Category GetCategory(Document document, BuiltInCategory categoryId) => document.Settings.Categories.get_Item(categoryId);

        public ElementId Id { get; }
        public string Name { get; }
        internal Category Parent { get; }
        public CategoryNameMap SubCategories { get; } = new CategoryNameMap();

        public Color LineColor
        {
            get => lineColor;
            set { Color old = lineColor; document.Changing(() => lineColor = old); lineColor = value; }
        }

        public Material Material
        {
            get => document.GetElement(materialId) as Material;
            set { ElementId old = materialId; document.Changing(() => materialId = old); materialId = value?.Id ?? ElementId.InvalidElementId; }
        }

        public int GetLineWeight(GraphicsStyleType graphicsStyleType) => weights.TryGetValue(graphicsStyleType, out int w) ? w : 1;
        public void SetLineWeight(int lineWeight, GraphicsStyleType graphicsStyleType) => Document.Change(document, weights, graphicsStyleType, lineWeight);

        public ElementId GetLinePatternId(GraphicsStyleType graphicsStyleType) =>
            patterns.TryGetValue(graphicsStyleType, out var p) ? p : LinePatternElement.GetSolidPatternId();

        public void SetLinePatternId(ElementId linePatternId, GraphicsStyleType graphicsStyleType) => Document.Change(document, patterns, graphicsStyleType, linePatternId);

        /// <summary>
        /// A new, unlinked GraphicsStyle on every call, whereas Revit returns the category's own
        /// graphics-style element.
        /// </summary>
        public GraphicsStyle GetGraphicsStyle(GraphicsStyleType graphicsStyleType) => new GraphicsStyle();
    }

    public class CategoryNameMap : IEnumerable<Category>
    {
        internal readonly List<Category> list = new List<Category>();

        public Category this[string name] => list.First(c => c.Name == name);
        public IEnumerator<Category> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class CategorySet
    {
        readonly List<Category> list = new List<Category>();

        public bool Insert(Category category)
        {
            if (Contains(category)) return false;
            list.Add(category);
            return true;
        }

        public bool Contains(Category category) => list.Any(c => c.Id == category.Id);
    }

    public class Color
    {
        readonly byte red, green, blue;

        Color() { }

        public Color(byte red, byte green, byte blue)
        {
            this.red = red; this.green = green; this.blue = blue;
            IsValid = true;
        }

        public static Color InvalidColorValue => new Color();

        public bool IsValid { get; }
        public byte Red => red;
        public byte Green => green;
        public byte Blue => blue;

        public override bool Equals(object obj) =>
            obj is Color c && c.IsValid == IsValid && (!IsValid || (c.red == red && c.green == green && c.blue == blue));

        public override int GetHashCode() => IsValid ? (red << 16) | (green << 8) | blue : -1;
    }

    /// <summary>
    /// Unset values mean "no override": weight -1, invalid colour, invalid pattern id.
    /// </summary>
    public class OverrideGraphicSettings
    {
        public int ProjectionLineWeight { get; private set; } = -1;
        public Color ProjectionLineColor { get; private set; } = Color.InvalidColorValue;
        public ElementId ProjectionLinePatternId { get; private set; } = ElementId.InvalidElementId;
        public Color CutForegroundPatternColor { get; private set; } = Color.InvalidColorValue;

        public OverrideGraphicSettings SetProjectionLineWeight(int weight) { ProjectionLineWeight = weight; return this; }
        public OverrideGraphicSettings SetProjectionLineColor(Color color) { ProjectionLineColor = color; return this; }
        public OverrideGraphicSettings SetProjectionLinePatternId(ElementId id) { ProjectionLinePatternId = id; return this; }
        /// <summary>
        /// Internal here, while Revit's method is public, so add-in code cannot call it against
        /// this stub.
        /// </summary>
        internal OverrideGraphicSettings SetCutForegroundPatternColor(Color color) { CutForegroundPatternColor = color; return this; }

        internal OverrideGraphicSettings Copy() => (OverrideGraphicSettings)MemberwiseClone();
    }
}
