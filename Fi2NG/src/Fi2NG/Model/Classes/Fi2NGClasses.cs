/*
 * Describes a Fi2 property message for XmlSerializer as a tree of plain classes. The message holds
 * a header with sender references and a data part. The data part has a view list that nests
 * property, structure, floor and space item ids, a data list of flat property, structure, space
 * and floor entries with ids, names, areas and polygon outlines, and an optional application area
 * whose document item is in a second namespace. Item ids in the view list are plain strings, and
 * nothing here ties them to the id attributes of the data entries. Properties left null are not
 * written.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Fi2NG.Fi2NGClasses
{
    /// <summary>
    /// A Fi2 1.3 property message for XmlSerializer, with the element names the Fi2express library
    /// writes. Elements take the serializer's default namespace (http://www.fi2.se/schemas/1.3).
    /// </summary>
    [XmlRoot("fi2propertymessage", Namespace = "http://www.fi2.se/schemas/1.3")]
    public class Fi2NGPropertyMessage
    {
        /// <summary>
        /// Written on the root in the xsi namespace, and left out entirely while null.
        /// </summary>
        [XmlAttribute("schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
        public string SchemaLocation { get; set; }
        /// <summary>
        /// Header and data are created with the message, so both elements are written even when
        /// nothing else is filled.
        /// </summary>
        [XmlElement("fi2messageheader")]
        public Fi2NGMessageHeader Fi2NGMessageHeader { get; set; } = new Fi2NGMessageHeader();
        [XmlElement("fi2messagedata")]
        public Fi2NGMessageData Fi2NGMessageData { get; set; } = new Fi2NGMessageData();
    }

    /// <summary>
    /// The date and version fields are strings, so whatever fills them decides their exact text.
    /// Messagecount is an int and is always written, as 0 when unset.
    /// </summary>
    public class Fi2NGMessageHeader
    {
        [XmlElement("fi2sender")]
        public Fi2NGSender Sender { get; set; } = new Fi2NGSender();
        [XmlElement("fi2version")]
        public string Version { get; set; }
        [XmlElement("fi2messageversion")]
        public string Messageversion { get; set; }
        [XmlElement("fi2messagedate")]
        public string Messagedate { get; set; }
        [XmlElement("fi2messagecount")]
        public int Messagecount { get; set; }
    }

    public class Fi2NGSender
    {
        /// <summary>
        /// Null by default, so no fi2reference appears until a list is assigned. Each entry then
        /// becomes one fi2reference sibling holding a code and a value, with no wrapper element.
        /// </summary>
        [XmlElement("fi2reference")]
        public List<Fi2NGValue> References { get; set; }
    }

    public class Fi2NGValue
    {
        [XmlElement("fi2value_code")]
        public string Code { get; set; }
        [XmlElement("fi2value_value")]
        public string Value { get; set; }
    }

    public class Fi2NGMessageData
    {
        [XmlElement("fi2viewlist")]
        public Fi2NGViewList Fi2NGViewList { get; set; } = new Fi2NGViewList();
        [XmlElement("fi2datalist")]
        public Fi2NGDataList Fi2NGDataList { get; set; } = new Fi2NGDataList();
        /// <summary>
        /// Unlike its two siblings this starts null, so fi2apparealist is written only when it is
        /// set.
        /// </summary>
        [XmlElement("fi2apparealist")]
        public Fi2NGAppAreaList Fi2NGAppAreaList { get; set; }
    }

    #region View list: property, structure, floor and space items by id
    public class Fi2NGViewList
    {
        /// <summary>
        /// A message carries one property view, and its items express the property, structure,
        /// floor and space hierarchy by id alone.
        /// </summary>
        [XmlElement("fi2propertyview_006")]
        public Fi2NGPropertyView06 Fi2NGPropertyView06 { get; set; } = new Fi2NGPropertyView06();
    }

    public class Fi2NGPropertyView06
    {
        [XmlElement("fi2propertyitem")]
        public List<Fi2NGPropertyItem> Fi2NGPropertyItems { get; set; } = new List<Fi2NGPropertyItem>();
    }

    /// <summary>
    /// XmlSerializer needs the parameterless constructor to read messages back. The string
    /// constructor is a shortcut for building an id.
    /// </summary>
    public class Fi2NGItemId
    {
        public Fi2NGItemId()
        {
        }
        public Fi2NGItemId(string itemId)
        {
            ItemId = itemId;
        }
        [XmlElement("fi2itemid")]
        public string ItemId { get; set; }
    }

    public class Fi2NGPropertyItem
    {
        /// <summary>
        /// The id starts null, so an item built without one writes no fi2propertyid. Its structure
        /// items begin as an empty list and then write no children.
        /// </summary>
        [XmlElement("fi2propertyid")]
        public Fi2NGItemId Fi2NGPropertyId { get; set; }
        [XmlElement("fi2structureitem")]
        public List<Fi2NGStructureItem> Fi2NGStructureItems { get; set; } = new List<Fi2NGStructureItem>();
    }

    public class Fi2NGStructureItem
    {
        [XmlElement("fi2structureid")]
        public Fi2NGItemId Fi2NGStructureId { get; set; }
        [XmlElement("fi2flooritem")]
        public List<Fi2NGFloorItem> Fi2NGFloorItems { get; set; } = new List<Fi2NGFloorItem>();
    }

    public class Fi2NGFloorItem
    {
        [XmlElement("fi2floorid")]
        public Fi2NGItemId Fi2NGFloorId { get; set; }
        [XmlElement("fi2spaceitem")]
        public List<Fi2NGSpaceItem> Fi2NGSpaceItems { get; set; } = new List<Fi2NGSpaceItem>();
    }

    public class Fi2NGSpaceItem
    {
        [XmlElement("fi2spaceid")]
        public Fi2NGItemId Fi2NGSpaceId { get; set; }
    }
    #endregion

    #region Data list, in the library's order: properties, structures, spaces, floors
    public class Fi2NGDataList
    {
        /// <summary>
        /// All four lists start null, so any that is not set writes nothing. XmlSerializer writes
        /// members in declaration order, so reordering these properties changes the output.
        /// </summary>
        [XmlElement("fi2propertylist")]
        public Fi2NGPropertyList Fi2NGPropertyList { get; set; }
        [XmlElement("fi2structurelist")]
        public Fi2NGStructureList Fi2NGStructureList { get; set; }
        [XmlElement("fi2spacelist")]
        public Fi2NGSpaceList Fi2NGSpaceList { get; set; }
        [XmlElement("fi2floorlist")]
        public Fi2NGFloorList Fi2NGFloorList { get; set; }
    }

    public class Fi2NGPropertyList
    {
        [XmlElement("fi2property")]
        public List<Fi2NGProperty> Fi2NGProperties { get; set; } = new List<Fi2NGProperty>();
    }

    public class Fi2NGStructureList
    {
        [XmlElement("fi2structure")]
        public List<Fi2NGStructure> Fi2NGStructures { get; set; } = new List<Fi2NGStructure>();
    }

    public class Fi2NGSpaceList
    {
        [XmlElement("fi2space")]
        public List<Fi2NGSpace> Fi2NGSpaces { get; set; } = new List<Fi2NGSpace>();
    }

    public class Fi2NGFloorList
    {
        [XmlElement("fi2floor")]
        public List<Fi2NGFloor> Fi2NGFloors { get; set; } = new List<Fi2NGFloor>();
    }

    /// <summary>
    /// An fi2_id or fi2_sysid: the id is the text, usage, owner and origin are attributes.
    /// </summary>
    public class Fi2NGId
    {
        /// <summary>
        /// Each attribute left null is dropped, so an id with only usage set writes just that
        /// attribute around its text.
        /// </summary>
        [XmlAttribute("usage")]
        public string Usage { get; set; }
        [XmlAttribute("owner")]
        public string Owner { get; set; }
        [XmlAttribute("origin")]
        public string Origin { get; set; }
        [XmlText]
        public string Id { get; set; }
    }

    /// <summary>
    /// The owner's element (fi2prop_ids, fi2space_ids, ...) wraps the ids.
    /// </summary>
    public class Fi2NGIdList
    {
        [XmlElement("fi2_id")]
        public List<Fi2NGId> Fi2NGIds { get; set; } = new List<Fi2NGId>();
    }

    public class Fi2NGSysIdList
    {
        [XmlElement("fi2_sysid")]
        public List<Fi2NGId> Fi2NGSysIds { get; set; } = new List<Fi2NGId>();
    }

    /// <summary>
    /// Adds no members, so it serializes exactly like its base: fi2_sysid children under
    /// fi2struct_sysids.
    /// </summary>
    public class Fi2NGStructSysIdList : Fi2NGSysIdList
    {
    }

    /// <summary>
    /// The id is an attribute of the entry. Ids and sysids each sit in their own wrapper element,
    /// and the two names are plain text elements.
    /// </summary>
    public class Fi2NGProperty
    {
        [XmlAttribute("id")]
        public string Id { get; set; }
        [XmlElement("fi2prop_ids")]
        public Fi2NGIdList Fi2NGPropIdList { get; set; }
        [XmlElement("fi2prop_sysids")]
        public Fi2NGSysIdList Fi2NG_SysIdList { get; set; }
        [XmlElement("fi2prop_name")]
        public string Fi2NGProp_Name { get; set; }
        [XmlElement("fi2prop_name2")]
        public string Fi2NGProp_Name2 { get; set; }
    }

    public class Fi2NGStructure
    {
        [XmlAttribute("id")]
        public string Id { get; set; }
        [XmlElement("fi2struct_ids")]
        public Fi2NGIdList Fi2NGStructIdList { get; set; }
        [XmlElement("fi2struct_sysids")]
        public Fi2NGStructSysIdList Fi2NGStructSysIdList { get; set; }
        [XmlElement("fi2struct_name")]
        public string Fi2NGStruct_Name { get; set; }
        [XmlElement("fi2struct_usage")]
        public string Fi2NGStruct_Usage { get; set; }
    }

    /// <summary>
    /// A floor uses the fi2spsys_* element names. Its class is a code and scheme pair, and its area
    /// is a code with a value that carries a unit.
    /// </summary>
    public class Fi2NGFloor
    {
        [XmlAttribute("id")]
        public string Id { get; set; }
        [XmlElement("fi2spsys_ids")]
        public Fi2NGIdList Fi2NGIdList { get; set; }
        [XmlElement("fi2spsys_sysids")]
        public Fi2NGSysIdList Fi2NG_SysIdList { get; set; }
        [XmlElement("fi2spsys_class")]
        public Fi2NGSpSysClass Fi2NGSpSysClass { get; set; }
        [XmlElement("fi2spsys_name")]
        public string Name { get; set; }
        [XmlElement("fi2spsys_area")]
        public Fi2NGAreaValue Fi2NGAreaValue { get; set; }
    }

    public class Fi2NGSpSysClass
    {
        [XmlElement("fi2class_code")]
        public string ClassCode { get; set; }
        [XmlElement("fi2class_scheme")]
        public string ClassScheme { get; set; }
    }

    public class Fi2NGAreaValue
    {
        [XmlElement("fi2area_code")]
        public string Code { get; set; }
        [XmlElement("fi2area_value")]
        public Fi2NGAreaValueValue Value { get; set; }
    }

    /// <summary>
    /// An area value: the number is the text, the unit an attribute.
    /// </summary>
    public class Fi2NGAreaValueValue
    {
        [XmlAttribute("unit")]
        public string Unit { get; set; }
        [XmlText]
        public string Value { get; set; }
    }

    /// <summary>
    /// Adds no members, so it writes the same unit attribute and text as its base.
    /// </summary>
    public class Fi2NGSpaceAreaValue : Fi2NGAreaValueValue
    {
    }

    public class Fi2NGSpace
    {
        [XmlAttribute("id")]
        public string Id { get; set; }
        /// <summary>
        /// The guid attribute sits on the space element itself, apart from the ids listed in
        /// fi2space_ids.
        /// </summary>
        [XmlAttribute("guid")]
        public string Guid { get; set; }
        [XmlElement("fi2space_ids")]
        public Fi2NGIdList Fi2NGSpaceIdList { get; set; }
        [XmlElement("fi2space_sysids")]
        public Fi2NGSysIdList Fi2NG_SysIdList { get; set; }
        [XmlElement("fi2space_value")]
        public List<Fi2NGValue> Fi2NGSpaceValues { get; set; }
        [XmlElement("fi2space_name")]
        public string Fi2NGSpace_Name { get; set; }
        /// <summary>
        /// Starts empty, so a space with no areas writes no fi2space_area. Each entry writes a
        /// code, a value with its unit and, when set, a shape.
        /// </summary>
        [XmlElement("fi2space_area")]
        public List<Fi2NGSpaceArea> Fi2NGSpaceAreas { get; set; } = new List<Fi2NGSpaceArea>();
    }

    public class Fi2NGSpaceArea
    {
        [XmlElement("fi2area_code")]
        public string Fi2NGAreaCode { get; set; }
        [XmlElement("fi2area_value")]
        public Fi2NGSpaceAreaValue Fi2NGSpaceAreaValue { get; set; }
        [XmlElement("fi2area_shape")]
        public Fi2NGSpaceAreaShape Fi2NGSpaceAreaShape { get; set; }
    }

    public class Fi2NGSpaceAreaShape
    {
        /// <summary>
        /// Null by default. Each polygon assigned becomes one fi2polygon under fi2area_shape.
        /// </summary>
        [XmlElement("fi2polygon")]
        public List<Fi2NGPolygon> Fi2NGPolygons { get; set; }
    }

    /// <summary>
    /// An outline, or (with interferences) the holes in it; an interference is written as a
    /// polygon of its own vertices.
    /// </summary>
    public class Fi2NGPolygon
    {
        [XmlElement("fi2vertex")]
        public List<Fi2NGVertex> Fi2NGVertices { get; set; } = new List<Fi2NGVertex>();
        /// <summary>
        /// Null unless set, in which case no fi2interference is written. The type is recursive, so
        /// its declaration puts no limit on nesting depth.
        /// </summary>
        [XmlElement("fi2interference")]
        public List<Fi2NGPolygon> Fi2NGInterferences { get; set; }
    }

    public class Fi2NGVertex
    {
        /// <summary>
        /// All coordinates are strings, so the decimal separator and precision come from the code
        /// that fills them. A null z or bulge is simply left out.
        /// </summary>
        [XmlAttribute("unit")]
        public string Unit { get; set; }
        [XmlAttribute("x")]
        public string X { get; set; }
        [XmlAttribute("y")]
        public string Y { get; set; }
        [XmlAttribute("z")]
        public string Z { get; set; }
        [XmlAttribute("bulge")]
        public string Bulge { get; set; }
    }
    #endregion

    #region Application area list: the document item
    public class Fi2NGAppAreaList
    {
        /// <summary>
        /// A single item rather than a list, so the area list holds at most one fi2appareaitem.
        /// </summary>
        [XmlElement("fi2appareaitem")]
        public Fi2NGAppAreaItem Fi2NGAppAreaItem { get; set; }
    }

    public class Fi2NGAppAreaItem
    {
        [XmlAttribute("id")]
        public string Id { get; set; }
        [XmlAttribute("usage")]
        public string Usage { get; set; }
        [XmlAttribute("origin")]
        public string Origin { get; set; }
        [XmlElement("fi2apparea_data")]
        public Fi2NGAppAreaData AppAreaData { get; set; }
    }

    public class Fi2NGAppAreaData
    {
        /// <summary>
        /// Places FI2DOKUMENT in the fi2base namespace instead of the message's default namespace.
        /// </summary>
        [XmlElement("FI2DOKUMENT", Namespace = "http://www.fi2002.se/fi2base")]
        public Fi2NGFi2Document Fi2Document { get; set; }
    }

    /// <summary>
    /// The type-level namespace also puts the document's child elements in fi2base, so
    /// FI2DokumentID and the others share FI2DOKUMENT's namespace.
    /// </summary>
    [XmlType(Namespace = "http://www.fi2002.se/fi2base")]
    public class Fi2NGFi2Document
    {
        [XmlElement("FI2DokumentID")]
        public string Fi2DocumentId { get; set; }
        [XmlElement("FI2DokumentBeteckning")]
        public string Fi2DocumentCode { get; set; }
        [XmlElement("FI2DokumentAndringsbeteckning")]
        public string Fi2DocumentChangeCode { get; set; }
        [XmlElement("FI2DokumentTitel")]
        public string Fi2DocumentTitle { get; set; }
    }
    #endregion
}
