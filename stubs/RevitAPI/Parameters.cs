// Stand-in for Revit (RevitAPI.dll): parameters that keep their value by storage type, parameter
// bindings, data types and units, and the shared-parameter file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Imitates Revit parameters, each holding one value that is read back by the As method for its
    /// storage type, together with their definitions, type ids, unit conversion, category bindings
    /// and a shared-parameter file reader. A write hands the owning element's document an action
    /// that restores the old value, then stores the new one.
    /// </summary>
    public enum StorageType { Integer, Double, String, ElementId }

    public enum BuiltInParameter
    {
        ALL_MODEL_INSTANCE_COMMENTS, DEFAULT_VIEW_TEMPLATE, FUNCTION_PARAM, HOST_AREA_COMPUTED, ROOM_PHASE, VIEW_PHASE, VIEW_PHASE_FILTER, VIEW_TEMPLATE
    }

    public class Parameter
    {
        readonly Element owner;
        object value;
        readonly Func<object> computed;

        internal Parameter(Element owner, Definition definition, object value = null, Func<object> computed = null)
        {
            this.owner = owner;
            Definition = definition;
            this.value = value;
            this.computed = computed;
        }

        internal static string NameOf(BuiltInParameter parameter) => parameter switch
        {
            BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS => "Comments",
            BuiltInParameter.FUNCTION_PARAM => "Function",
            BuiltInParameter.HOST_AREA_COMPUTED => "Area",
            BuiltInParameter.VIEW_PHASE or BuiltInParameter.ROOM_PHASE => "Phase",
            BuiltInParameter.VIEW_PHASE_FILTER => "Phase Filter",
            _ => "View Template"
        };

        public Definition Definition { get; }
        public StorageType StorageType => Definition.StorageType;
        bool IsReadOnly => computed != null;
        public bool HasValue => Value != null;

        object Value => computed != null ? computed() : value;

        public string AsString() => StorageType == StorageType.String ? (string)Value : null;
        public int AsInteger() => StorageType == StorageType.Integer && Value != null ? (int)Value : 0;
        public double AsDouble() => StorageType == StorageType.Double && Value != null ? (double)Value : 0;
        public ElementId AsElementId() => StorageType == StorageType.ElementId ? (ElementId)Value ?? ElementId.InvalidElementId : ElementId.InvalidElementId;

        public bool Set(string value) => Write(StorageType.String, value);
        public bool Set(int value) => Write(StorageType.Integer, value);
        public bool Set(double value) => Write(StorageType.Double, value);
        public bool Set(ElementId value) => Write(StorageType.ElementId, value);

        /// <summary>
        /// A value of another storage type, or a read-only parameter, is refused and nothing written.
        /// </summary>
        bool Write(StorageType type, object newValue)
        {
            if (type != StorageType || IsReadOnly) return false;
            object old = value;
            owner.Document?.Changing(() => value = old);
            value = newValue;
            return true;
        }

        internal Parameter CopyFor(Element element) => new Parameter(element, Definition, value, computed);
    }

    public class Definition
    {
        readonly ForgeTypeId dataType;

        internal Definition(string name, ForgeTypeId dataType, StorageType storageType)
        {
            Name = name;
            this.dataType = dataType;
            StorageType = storageType;
        }

        internal Definition(string name, ForgeTypeId dataType)
            : this(name, dataType, dataType == SpecTypeId.String.Text ? StorageType.String : dataType == SpecTypeId.Boolean.YesNo ? StorageType.Integer : StorageType.Double) { }

        public string Name { get; }
        internal StorageType StorageType { get; }

        public ForgeTypeId GetDataType() => dataType;
    }

    public class ForgeTypeId : IEquatable<ForgeTypeId>
    {
        internal ForgeTypeId(string typeId) { TypeId = typeId; }

        string TypeId { get; }

        public bool Equals(ForgeTypeId other) => other is object && other.TypeId == TypeId;
        public override bool Equals(object obj) => Equals(obj as ForgeTypeId);
        public override int GetHashCode() => TypeId.GetHashCode();
        public static bool operator ==(ForgeTypeId a, ForgeTypeId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ForgeTypeId a, ForgeTypeId b) => !(a == b);
    }

    public static class SpecTypeId
    {
        public static ForgeTypeId Area { get; } = new ForgeTypeId("spec:area");
        public static ForgeTypeId Number { get; } = new ForgeTypeId("spec:number");

        public static class String
        {
            public static ForgeTypeId Text { get; } = new ForgeTypeId("spec:text");
        }

        public static class Boolean
        {
            public static ForgeTypeId YesNo { get; } = new ForgeTypeId("spec:yesno");
        }
    }

    public static class GroupTypeId
    {
        public static ForgeTypeId Text { get; } = new ForgeTypeId("group:text");
    }

    public static class UnitTypeId
    {
        public static ForgeTypeId SquareFeet { get; } = new ForgeTypeId("unit:squareFeet");
        public static ForgeTypeId SquareMeters { get; } = new ForgeTypeId("unit:squareMeters");
    }

    public class Units
    {
        readonly Dictionary<ForgeTypeId, ForgeTypeId> units;

        internal Units(Dictionary<ForgeTypeId, ForgeTypeId> unitBySpec) { units = unitBySpec; }

        /// <summary>
        /// A spec missing from the dictionary throws KeyNotFoundException here, while Revit returns
        /// format options for any spec that has units.
        /// </summary>
        public FormatOptions GetFormatOptions(ForgeTypeId specTypeId) => new FormatOptions(units[specTypeId]);
    }

    public class FormatOptions
    {
        readonly ForgeTypeId unit;

        internal FormatOptions(ForgeTypeId unitTypeId) { unit = unitTypeId; }

        public ForgeTypeId GetUnitTypeId() => unit;
    }

    /// <summary>
    /// Only square meters are converted, by 0.3048 squared (10 square feet give about 0.929); any
    /// other unit returns the value unchanged, while Revit converts every unit it supports.
    /// </summary>
    public static class UnitUtils
    {
        /// <summary>
        /// Internal areas are in square feet.
        /// </summary>
        public static double ConvertFromInternalUnits(double value, ForgeTypeId unitTypeId) =>
            unitTypeId == UnitTypeId.SquareMeters ? value * 0.3048 * 0.3048 : value;
    }

    public abstract class Binding { }

    public class InstanceBinding : Binding
    {
        public InstanceBinding(CategorySet categories) { Categories = categories; }

        public CategorySet Categories { get; }
    }

    /// <summary>
    /// The parameters bound to categories; a name is bound once.
    /// </summary>
    public class BindingMap
    {
        readonly Document document;
        readonly List<KeyValuePair<Definition, Binding>> entries = new List<KeyValuePair<Definition, Binding>>();

        internal BindingMap(Document document) { this.document = document; }

        /// <summary>
        /// The parameter group is ignored here, while Revit shows the parameter under that group.
        /// </summary>
        public bool Insert(Definition key, Binding item, ForgeTypeId parameterGroup)
        {
            if (entries.Any(e => e.Key.Name == key.Name)) return false;
            var entry = new KeyValuePair<Definition, Binding>(key, item);
            document.Changing(() => entries.Remove(entry));
            entries.Add(entry);
            return true;
        }

        public DefinitionBindingMapIterator ForwardIterator() => new DefinitionBindingMapIterator(entries.ToList());

        internal Definition Find(string name, Element element) => entries.FirstOrDefault(e => e.Key.Name == name
            && !(element is ElementType) && element.Category != null && e.Value is InstanceBinding b && b.Categories.Contains(element.Category)).Key;
    }

    public class DefinitionBindingMapIterator
    {
        readonly List<KeyValuePair<Definition, Binding>> entries;
        int index = -1;

        internal DefinitionBindingMapIterator(List<KeyValuePair<Definition, Binding>> entries) { this.entries = entries; }

        public void Reset() => index = -1;
        public bool MoveNext() => ++index < entries.Count;
        public object Current => entries[index].Value;
        public Definition Key => entries[index].Key;
    }

    /// <summary>
    /// A shared-parameter file: tab-separated rows, each kind (META, GROUP, PARAM) with the
    /// columns named in its "*KIND" header row; '#' starts a comment.
    /// </summary>
    public class DefinitionFile
    {
        /// <summary>
        /// Only GROUP and PARAM rows and the TEXT, AREA, YESNO and NUMBER data types are read,
        /// another data type throws KeyNotFoundException, and the GUID is dropped; Revit reads
        /// every data type of the format and keeps each parameter's GUID.
        /// </summary>
        internal DefinitionFile(IEnumerable<string> lines)
        {
            var columns = new Dictionary<string, string[]>();
            var groups = new Dictionary<string, DefinitionGroup>();
            foreach (string line in lines.Where(l => l.Length > 0 && l[0] != '#'))
            {
                string[] cells = line.Split('\t');
                if (cells[0].StartsWith("*"))
                {
                    columns[cells[0].Substring(1)] = cells;
                    continue;
                }
                string Cell(string column) => cells[Array.IndexOf(columns[cells[0]], column)];
                if (cells[0] == "GROUP")
                {
                    Groups.list.Add(groups[Cell("ID")] = new DefinitionGroup(Cell("NAME")));
                }
                else if (cells[0] == "PARAM")
                {
                    groups[Cell("GROUP")].Definitions.list.Add(new Definition(Cell("NAME"), DataTypes[Cell("DATATYPE")]));
                }
            }
        }

        static readonly Dictionary<string, ForgeTypeId> DataTypes = new Dictionary<string, ForgeTypeId>
        {
            ["TEXT"] = SpecTypeId.String.Text, ["AREA"] = SpecTypeId.Area, ["YESNO"] = SpecTypeId.Boolean.YesNo, ["NUMBER"] = SpecTypeId.Number
        };

        public DefinitionGroups Groups { get; } = new DefinitionGroups();
    }

    public class DefinitionGroups
    {
        internal readonly List<DefinitionGroup> list = new List<DefinitionGroup>();

        public DefinitionGroup get_Item(string name) => list.FirstOrDefault(g => g.Name == name);
    }

    public class DefinitionGroup
    {
        internal DefinitionGroup(string name) { Name = name; }

        internal string Name { get; }
        public Definitions Definitions { get; } = new Definitions();
    }

    public class Definitions
    {
        internal readonly List<Definition> list = new List<Definition>();

        public Definition get_Item(string name) => list.FirstOrDefault(d => d.Name == name);
    }
}
