/*
 * Turns the property, structure, floor, space and area tree reached through
 * creator.lstPropertylist into an FI2 property message and writes it to a file, in one of four
 * forms. WriteXML and WriteXML_v122 build a LINQ to XML document in the shared xmlDoc, moving the
 * shared currentElement cursor to the last element of a given name before each append, so the
 * header, view list, data list and application area list must be written in that order.
 * WriteXML_v131 fills the Fi2express message model, and the method after it fills the Fi2NG
 * classes; both serialize into memory and only then create the file. Every writer reads through
 * creator, so it must be set before a call, and each writer does nothing when the property list is
 * empty.
 */
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace BeltaRen.CQFi2Xml
{
    /// <summary>
    /// Holds export metadata, a reference to the creator that supplies the data, and the working
    /// state of the LINQ to XML writers. One instance can be written several times, because
    /// WriteXML and WriteXML_v122 start a new xmlDoc on each call. Of the values the constructors
    /// set, date is the only one the writers read.
    /// </summary>
    public class CQFi2PropertyList
    {
        /// <summary>
        /// Backing list for Property. The writers never read it directly: they go through
        /// creator.lstPropertylist.Property, which may or may not be this instance's list.
        /// </summary>
        private List<CQFi2Property> _Property = new List<CQFi2Property>();
        /// <summary>
        /// This string and the next three are set to empty by the parameterless constructor, and
        /// are taken from the arguments, null included, by the other constructor.
        /// </summary>
        private string _DwgFileNameWithoutPath;
        private string _PathToDwgFile;
        private string _DocumentVersionGUID;
        private string _DwgAuthor;
        /// <summary>
        /// Both constructors give this a new CQFi2Points instance, so it starts out unshared. The
        /// public setter instead stores whatever reference it is given.
        /// </summary>
        private CQFi2Points _ReferencePoint;
        /// <summary>
        /// Backing list for structures. Each constructor starts it as a new list, so it is never
        /// null after construction.
        /// </summary>
        private List<CQFi2Structure> _Fi2Structure;
        /// <summary>
        /// Written as the creation date in the document item of both XML apparea list writers, and
        /// also as the archive date by the 1.22 writer. When it is null, LINQ to XML ignores the
        /// null content and the element is written empty.
        /// </summary>
        public string date;
        /// <summary>
        /// WriteXML and WriteXML_v122 each create this anew. The private XML helpers read it
        /// without a null check, so they may only run after one of those two methods has made the
        /// document.
        /// </summary>
        XDocument xmlDoc;
        /// <summary>
        /// Cursor shared by all XML helpers. Each helper repoints it with a Descendants(...).Last()
        /// lookup before appending, so its value between calls has no meaning and must not be
        /// relied on.
        /// </summary>
        private XElement currentElement;
        /// <summary>
        /// Door rows keyed by an int. Each value is a list of rows, and each row is a list of
        /// strings that createFi2Element reads by position. WriteXML_v122 stores it and reads it
        /// when the element list is written; a null map just skips door output.
        /// </summary>
        private Dictionary<int, List<List<string>>> doorProp;
        private Dictionary<int, List<List<string>>> wallProp;
        private Dictionary<int, List<List<string>>> roomProp;



        /// <summary>
        /// Field initializers run before the constructor body, so month and day are already filled
        /// when date is composed.
        /// </summary>
        string month = System.DateTime.Today.Month.ToString();
        /// <summary>
        /// Like month, this is captured when the object is constructed, so the date built from them
        /// stays fixed for the life of the instance even if the export runs on a later day.
        /// </summary>
        string day = System.DateTime.Today.Day.ToString();
        string folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        /// <summary>
        /// Declared as the plain default namespace on each FI2DOKUMENT, FI2DOKUMENTVERSION and
        /// ProductRepresentation element. Those elements and all their children are named in xmlns1
        /// or xmlns3, so this declaration changes no element name the code writes.
        /// </summary>
        XNamespace xmlns = XNamespace.Get("http://www.fi2992.se/bygginfo_001");
        /// <summary>
        /// Bound to the fib prefix. The document and document-version element names are created in
        /// it.
        /// </summary>
        XNamespace xmlns1 = XNamespace.Get("http://www.fi2002.se/fi2base");
        XNamespace xmlns2 = XNamespace.Get("http://www.fi2002.se/fi2fields");
        /// <summary>
        /// Bound to the ifc prefix, and used for every geometry element name under
        /// ProductRepresentation. The rename loop in WriteXML only touches elements with no
        /// namespace, so these keep theirs.
        /// </summary>
        XNamespace xmlns3 = XNamespace.Get("http://www.iai-international.org/ifcXML/ifc2x_platform");
        XNamespace xmlns4 = XNamespace.Get("http://www.fi2002.se/bygginfo_001 .\\Main_FI2002.xsd");
        /// <summary>
        /// Bound to the xsi prefix wherever the prefixed declarations are repeated. No element or
        /// attribute here is named in it.
        /// </summary>
        XNamespace xmlns5 = XNamespace.Get("http://www.w3.org/2001/XMLSchema-instance");
        /// <summary>
        /// Target namespace of the 1.22 message. WriteXML declares it as the root's default
        /// namespace and renames every unqualified element into it. WriteXML_v122 binds it to the x
        /// prefix and relies on the text rewrite after saving to make it the default.
        /// </summary>
        XNamespace xmlns6 = XNamespace.Get("http://www.fi2.se/schemas/1.22");
        /// <summary>
        /// The setter stores the given list itself, whereas the structures setter copies.
        /// </summary>
        public List<CQFi2Property> Property
        {
            get { return _Property; }
            set { _Property = value; }
        }

        public string DwgFileNameWithoutPath
        {
            get { return _DwgFileNameWithoutPath; }
            set { _DwgFileNameWithoutPath = value; }
        }

        public string PathToDwgFile
        {
            get { return _PathToDwgFile; }
            set { _PathToDwgFile = value; }
        }

        public string DocumentVersionGUID
        {
            get { return _DocumentVersionGUID; }
            set { _DocumentVersionGUID = value; }
        }

        public string DwgAuthor
        {
            get { return _DwgAuthor; }
            set { _DwgAuthor = value; }
        }

        /// <summary>
        /// The setter keeps the caller's instance. Only the constructor with arguments takes a
        /// copy.
        /// </summary>
        public CQFi2Points ReferencePoint
        {
            get { return _ReferencePoint; }
            set { _ReferencePoint = value; }
        }

        /// <summary>
        /// Source of all exported data. It has no default value, so each public writer throws
        /// NullReferenceException if it is still null when called.
        /// </summary>
        public CQFi2Creator creator { get; set; }
        /// <summary>
        /// The getter returns the live list, so callers can add structures through it without using
        /// the setter.
        /// </summary>
        public List<CQFi2Structure> structures
        {
            get { return _Fi2Structure; }
            // The setter copies the incoming list. Later changes to the caller's list do not reach
            // this object.
            set { _Fi2Structure = new List<CQFi2Structure>(value); }
        }

        /// <summary>
        /// Leaves creator null. The string metadata start empty rather than null.
        /// </summary>
        internal CQFi2PropertyList()
        {
            this.DwgFileNameWithoutPath = string.Empty;
            this.DwgAuthor = string.Empty;
            this.DocumentVersionGUID = string.Empty;
            this.PathToDwgFile = string.Empty;
            this.ReferencePoint = new CQFi2Points();
            this._Fi2Structure = new List<CQFi2Structure>();
            // Month and day are zero-padded, so month 3 and day 7 become "-03-07", giving
            // yyyy-MM-dd. Only this constructor sets date. The other one leaves it null.
            this.date = System.DateTime.Today.Year.ToString() + "-" + (month.Length > 1 ? month : "0" + month) + "-" + (day.Length > 1 ? day : "0" + day);
        }

        /// <summary>
        /// Copies the list and the reference point but keeps the strings as passed, so null
        /// arguments stay null.
        /// </summary>
        internal CQFi2PropertyList(string dwgFileNameWithoutPath, string dwgAuthor, string documentVersionGUID, string pathToDwgFile, CQFi2Points referencePoint, List<CQFi2Structure> lststructures)
        {
            this.DwgFileNameWithoutPath = dwgFileNameWithoutPath;
            this.DwgAuthor = dwgAuthor;
            this.DocumentVersionGUID = documentVersionGUID;
            this.PathToDwgFile = pathToDwgFile;
            // The reference point is copied through the copy constructor rather than stored by
            // reference.
            this.ReferencePoint = new CQFi2Points(referencePoint);
            // A new list is built over the given structures. The structure objects themselves are
            // still shared.
            this._Fi2Structure = new List<CQFi2Structure>(lststructures);
        }

        /// <summary>
        /// Builds the older message layout: root, header, then the view list and the data list,
        /// where the data list writes a separate application area list for each property. Names are
        /// first created without a namespace and moved into xmlns6 at the end, and the finished
        /// document replaces the file at filepath.
        /// </summary>
        public void WriteXML(string filepath)
        {
            // With no properties, nothing is written and any existing file at filepath is left as
            // it was.
            if (creator.lstPropertylist.Property.Count != 0)
            {
                // Any document from an earlier call is dropped, so repeated calls on one instance
                // each start from an empty tree.
                xmlDoc = new XDocument();
                // The root carries a default namespace declaration while its own name is still
                // unqualified. The rename loop below resolves that mismatch, so it must run before
                // Save.
                XElement mainDoc = new XElement("fi2propertymessage",
                    new XAttribute("xmlns", xmlns6)); xmlDoc.Add(mainDoc);
                // Elements are created without a namespace, so the plain name "fi2propertymessage"
                // matches the root. They are put into the schema namespace just before saving.
                currentElement = xmlDoc.Descendants("fi2propertymessage").FirstOrDefault();
                WriteFi2MesssageHeader();
                WriteFi2MessageData();
                // Only elements with no namespace are renamed, so the fib and ifc elements keep
                // their own. ToList collects the full set before any name changes. After this loop
                // the root's name matches its xmlns declaration, which LINQ to XML requires when
                // saving.
                foreach (XElement element in xmlDoc.Descendants().Where(e => e.Name.Namespace == XNamespace.None).ToList())
                {
                    element.Name = xmlns6 + element.Name.LocalName;
                }
                // FileMode.Create truncates an existing file. Disposing the writer flushes it
                // before the stream closes.
                using (FileStream fs = new FileStream(filepath, FileMode.Create))
                {
                    // StreamWriter defaults to UTF-8, and Save writes an XML declaration naming
                    // the writer's encoding.
                    using (TextWriter tw = new StreamWriter(fs))
                    {
                        xmlDoc.Save(tw);
                    }
                }
            }
        }

        /// <summary>
        /// Adds the fixed placement, extrusion direction and depth to the most recent
        /// ExtrudedAreaSolid. Both apparea list writers call it once per geometry definition, right
        /// after that definition's curves are written.
        /// </summary>
        private void AppendDefaultElemetns()
        {
            // Descendants(...).Last() picks the ExtrudedAreaSolid added most recently by the
            // caller's loop. The call must come after that item's curves have been written, so
            // that position, extrusion direction and the fixed depth of 2500 follow SweptArea.
            currentElement = xmlDoc.Descendants(xmlns3 + "ExtrudedAreaSolid").Last();
            // The placement is the same for every solid: location 0.0 0.0 0.0, axis 0.0 0.0 1.0
            // and reference direction 1.0 0.0 0.0, each written as space-separated text.
            currentElement.Add(new XElement(xmlns3 + "position",
                new XElement(xmlns3 + "Axis2Placement3D",
                new XElement(xmlns3 + "location", new XElement(xmlns3 + "CartesianPoint", new XElement(xmlns3 + "coordinates", "0.0 0.0 0.0"))),
                new XElement(xmlns3 + "axis", new XElement(xmlns3 + "Direction", new XElement(xmlns3 + "directionRatios", "0.0 0.0 1.0"))),
                new XElement(xmlns3 + "refDirection", new XElement(xmlns3 + "Direction", new XElement(xmlns3 + "directionRatios", "1.0 0.0 0.0"))))));

            // This looks the element up again, but it is the same ExtrudedAreaSolid as above. The
            // extrusion direction and depth are appended after position.
            currentElement = xmlDoc.Descendants(xmlns3 + "ExtrudedAreaSolid").Last();
            // These values do not depend on the area. Every solid gets the same direction text and
            // a depth of 2500.
            currentElement.Add(
                new XElement(xmlns3 + "extrudedDirection", new XElement(xmlns3 + "Direction", new XElement(xmlns3 + "directionRatios", "0.0 1.0"))),
                new XElement(xmlns3 + "depth", "2500"));
        }

        /// <summary>
        /// Appends the message header as the root's first child. Both XML writers call it right
        /// after creating the root, so the header always comes before fi2messagedata.
        /// </summary>
        private void WriteFi2MesssageHeader()
        {
            currentElement = xmlDoc.Descendants("fi2propertymessage").FirstOrDefault();
            // The sender reference, message id and session identity are written as empty elements.
            // Version 1.22, a message count of 1 and the verb and noun class codes are constants.
            // The message date is a DateTime, which LINQ to XML formats in XML Schema form rather
            // than in the current culture.
            currentElement.Add(new XElement("fi2messageheader",
                new XElement("fi2sender",
                new XElement("fi2reference",
                new XElement("fi2value_code"),
                new XElement("fi2value_value")), new XElement("fi2systemidentity")),
                new XElement("fi2version", "1.22"),
                new XElement("fi2messageversion", "Version 1.0 release 1"),
                new XElement("fi2messageid"),
                new XElement("fi2messagedate", System.DateTime.Today),
                new XElement("fi2sessionidentity"),
                new XElement("fi2messagecount", "1"),
                new XElement("fi2messagetask",
                new XElement("fi2verb",
                new XElement("fi2class_code", "ACKNOWLEDGE")),
                new XElement("fi2noun",
                new XElement("fi2class_code", "ACTIVITY")))));

        }

        /// <summary>
        /// The view list must come first. It creates fi2messagedata, and WriteFi2DataList attaches
        /// everything else to the last such element.
        /// </summary>
        private void WriteFi2MessageData()
        {
            WriteFi2ViewList();
            WriteFi2DataList();
        }
        /// <summary>
        /// Writes one view item, named by creator.Propertyviewitem, that holds nested property,
        /// structure, floor and space references by id. Each SYMBOL area also gets its own
        /// fi2propertyview_011 entry directly under fi2viewlist, with one element component
        /// reference per geometry definition. Both XML writers share this method.
        /// </summary>
        private void WriteFi2ViewList()
        {

            // Without a view item name, no fi2messagedata element is created. WriteFi2DataList
            // then calls Descendants("fi2messagedata").Last(), which throws on an empty sequence.
            if (creator.Propertyviewitem == null)
            {
                return;
            }

            currentElement = xmlDoc.Descendants("fi2propertymessage").FirstOrDefault();
            // This is the only place that creates fi2messagedata and fi2viewlist. Each call adds
            // one of each under the root.
            currentElement.Add(new XElement("fi2messagedata", new XElement("fi2viewlist")));

            // The view item element is created once per message. Every property item is appended
            // under it.
            currentElement = xmlDoc.Descendants("fi2viewlist").Last();
            // The same value is used below as the lookup name, so every property item lands under
            // this single view item.
            currentElement.Add(new XElement(creator.Propertyviewitem));

            foreach (CQFi2Property item in creator.lstPropertylist.Property)
            {
                // The whole document uses this pattern: look up the last element with a given
                // name, then append to it. Output nesting therefore depends entirely on the order
                // of the Add calls. Adding another element of the same name elsewhere in between
                // would redirect later children.
                currentElement = xmlDoc.Descendants(creator.Propertyviewitem).Last();
                // Each property item starts with only its id. Its structure items are appended to
                // it in the loop below.
                currentElement.Add(new XElement("fi2propertyitem", new XElement("fi2propertyid", new XElement("fi2itemid", item.Fi2Itemid))));

                CQFi2Structure Structure = creator.Createstructure();
                // Floor, Room and Area act only as holders. In the loops below, their list
                // properties are pointed at the current floor's rooms, the current room's areas
                // and the current area's geometry definitions.
                CQFi2Floor Floor = creator.CreateFloor();
                CQFi2Space Room = creator.CreateRoom();
                CQFi2Appareaitem Area = creator.CreateArea();
                CQFi2Elementcomponent ElementComponent = creator.CreateGeomDef();

                foreach (CQFi2Structure structure in item.structures)
                {
                    // The fi2propertyitem added just above is the last one, so the structure nests
                    // under the current property.
                    currentElement = xmlDoc.Descendants("fi2propertyitem").Last();
                    // Structure items carry only the structure id. The full structure data is
                    // written by the data list.
                    currentElement.Add(new XElement("fi2structureitem", new XElement("fi2structureid", new XElement("fi2itemid", structure.Fi2Itemid))));

                    foreach (CQFi2Floor floor in structure.Floors)
                    {
                        // Floors are visited in list order, and each floor item is appended under
                        // the structure item added just before.
                        currentElement = xmlDoc.Descendants("fi2structureitem").Last();
                        currentElement.Add(new XElement("fi2flooritem",
                            new XElement("fi2floorid", new XElement("fi2itemid", floor.Fi2Itemid))));
                        // This assignment shares the list rather than copying it. The loop below
                        // walks the same rooms as floor.Rooms.
                        Floor.Rooms = floor.Rooms;

                        foreach (CQFi2Space room in Floor.Rooms)
                        {
                            // The space goes under the floor item added most recently, which
                            // belongs to the current floor.
                            currentElement = xmlDoc.Descendants("fi2flooritem").Last();
                            // Room.Areas now refers to room.Areas itself. The inner loop reads the
                            // current room's areas through it.
                            Room.Areas = room.Areas;

                            // The space is referenced here by Fi2Space_ids. The
                            // fi2propertyview_011 entry below refers to the same room by
                            // Fi2Itemid.
                            currentElement.Add(
                                new XElement("fi2spaceitem",
                                new XElement("fi2spaceid", new XElement("fi2itemid", room.Fi2Space_ids))));

                            foreach (CQFi2Appareaitem area in Room.Areas)
                            {
                                // The comparison is only against the SYMBOL member, so every other
                                // AreaNames value takes the reference path.
                                if (area.AreaName != CQFi2Appareaitem.AreaNames.SYMBOL)
                                {
                                    // Non-SYMBOL areas are written only as references under the
                                    // space id. SYMBOL areas get their own fi2propertyview_011
                                    // entry carrying geometry references.
                                    currentElement = xmlDoc.Descendants("fi2flooritem").Last().Descendants("fi2spaceid").Last();
                                    // The usage attribute holds the text form of the AreaNames
                                    // value, because LINQ to XML turns such a value into text with
                                    // ToString.
                                    currentElement.Add( 
                                        new XElement("fi2itemappareaitem", new XAttribute("usage", area.AreaName), new XElement("fi2apparea_id", area.Fi2Itemid)));
                                }
                                else
                                { 
                                    // Area.GeomDefs is the same list as area.GeomDefs, so the loop
                                    // below walks this area's geometry definitions.
                                    Area.GeomDefs = area.GeomDefs; 
                                    currentElement = xmlDoc.Descendants("fi2viewlist").Last();
                                    // A SYMBOL area with several geometry definitions gets one
                                    // fi2propertyview_011 holding several component items. A room
                                    // with several SYMBOL areas gets one fi2propertyview_011 per
                                    // area.
                                    currentElement.Add(
                                    new XElement("fi2propertyview_011", new XElement("fi2spaceeitem", new XElement("fi2spaceid", new XElement("fi2itemid", room.Fi2Itemid)))));

                                    foreach (CQFi2Elementcomponent Geomdef in Area.GeomDefs)
                                    {
                                    // This is the fi2spaceid inside the fi2propertyview_011 just
                                    // added, not the one under the floor item.
                                    currentElement = xmlDoc.Descendants("fi2spaceid").Last();
                                        // The component id repeats room.Fi2Itemid, so all
                                        // components under one view entry share that id and differ
                                        // only by position.
                                        currentElement.Add(
                                            new XElement("fi2elementcomponentitem", new XElement("fi2elementcomponentid", new XElement("fi2itemid", room.Fi2Itemid),
                                            new XElement("fi2itemappareaitem", new XAttribute("usage", area.AreaName), new XElement("fi2apparea_id", area.Fi2Itemid)))));

                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Older data list layout, with one fi2datalist per property. It holds the property itself,
        /// each structure in its own fi2structurelist, each floor in its own fi2floorlist followed
        /// by a sibling fi2spacelist, and then the spaces with their non-SYMBOL areas. Each
        /// property ends by writing its areas to a new application area list.
        /// </summary>
        private void WriteFi2DataList()
        {
            foreach (CQFi2Property item in creator.lstPropertylist.Property)
            {
                // These objects are created per property, so the floors, rooms and areas gathered
                // into them below never mix across properties. Their lists must be non-null when
                // created, because AddRange is called on them.
                CQFi2Structure Structure = creator.Createstructure();
                CQFi2Floor Floor = creator.CreateFloor();
                CQFi2Space Room = creator.CreateRoom();
                // Receives every area of every room of this property, and is passed to
                // WriteFi2AppareaList at the end.
                CQFi2Space RoomForSymbol = creator.CreateRoom();
                CQFi2Appareaitem Area = creator.CreateArea();
                CQFi2Elementcomponent ElementComponent = creator.CreateGeomDef();

                // The data list goes under the message data created by WriteFi2ViewList.
                currentElement = xmlDoc.Descendants("fi2messagedata").Last();
                // fi2datalist is appended under the single fi2messagedata, so a message with three
                // properties holds three data lists in a row.
                currentElement.Add(new XElement("fi2datalist", new XElement("fi2propertylist")));

                // The filter keeps entries equal to item, so for a list without repeats the body
                // runs exactly once per outer iteration.
                foreach (CQFi2Property property in creator.lstPropertylist.Property.Where(p => p == item))
                {
                    // XAttribute rejects a null value, so a null or empty owner becomes an empty
                    // string. Description, floor.Owner and room.Owner are passed without this
                    // guard and so must be non-null.
                    string Owner = string.Empty;
                    if (!string.IsNullOrEmpty(item.Owner))
                    {
                        Owner = item.Owner;
                    }

                    currentElement = xmlDoc.Descendants("fi2propertylist").Last();
                    // The first id uses the property description as its usage and Fi2prop_sysids
                    // as its value. The GUID id carries Fi2prop_ids, and the system id repeats
                    // Fi2prop_sysids.
                    currentElement.Add(
                        new XElement("fi2property", new XAttribute("id", item.Fi2Itemid),
                        new XElement("fi2prop_ids", new XElement("fi2_id", new XAttribute("usage", item.Description), new XAttribute("owner", Owner), item.Fi2prop_sysids),
                        new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", Owner), item.Fi2prop_ids)),
                        new XElement("fi2prop_sysids", new XElement("fi2_sysid", item.Fi2prop_sysids, new XAttribute("usage", "Systemid"), new XAttribute("owner", Owner))
                        )));
                }

                foreach (CQFi2Structure structure in item.structures)
                {
                    string propertyOwner = string.Empty;
                    if (!string.IsNullOrEmpty(item.Owner))
                    {
                        propertyOwner = item.Owner;
                    }
                    string structureOwner = string.Empty;
                    if (!string.IsNullOrEmpty(structure.Owner))
                    {
                        structureOwner = structure.Owner;
                    }

                    currentElement = xmlDoc.Descendants("fi2datalist").Last();
                    // The structure ids carry the structure owner, but the system id carries the
                    // property owner.
                    currentElement.Add(
                        new XElement("fi2structurelist",
                        new XElement("fi2structure",
                        new XAttribute("id", structure.Fi2Itemid),
                        new XElement("fi2struct_ids",
                        new XElement("fi2_id", new XAttribute("usage", structure.Description), new XAttribute("owner", structureOwner), structure.Fi2struct_sysids),
                        new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", structureOwner), structure.Fi2struct_ids)),
                        new XElement("fi2struct_sysids", new XElement("fi2_sysid",
                        structure.Fi2struct_sysids, new XAttribute("usage", "Systemid"), new XAttribute("owner", propertyOwner)))))

                        );

                    // Gathers the floors of all this property's structures into one list, in
                    // structure order. For example, structures with two and three floors give five
                    // floors in the next loop.
                    Structure.Floors.AddRange(structure.Floors);
                }

                foreach (CQFi2Floor floor in Structure.Floors)
                {
                    currentElement = xmlDoc.Descendants("fi2datalist").Last();

                    // The first id holds Fi2spsys_ids, while the GUID-usage id and the system id
                    // both hold Fi2spsys_sysids. No Atemp value is written in this layout.
                    currentElement.Add(
                        new XElement("fi2floorlist",
                        new XElement("fi2floor", new XAttribute("id", floor.Fi2Itemid),
                        new XElement("fi2spsys_ids", new XElement("fi2_id", new XAttribute("usage", floor.Description), new XAttribute("owner", floor.Owner), floor.Fi2spsys_ids),
                        new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", floor.Owner), floor.Fi2spsys_sysids)),
                        new XElement("fi2spsys_sysids", new XElement("fi2_sysid", new XAttribute("usage", "Systemid"), new XAttribute("owner", item.Owner ?? ""), floor.Fi2spsys_sysids)),
                        new XElement("fi2spsys_class", new XElement("fi2class_code", floor.Fi2spsys_Class))
                        ))
                        );
                    // currentElement is still the fi2datalist here, so the fi2spacelist becomes a
                    // sibling after the floor list rather than a child of it.
                    currentElement.Add(new XElement("fi2spacelist"));

                    // Collects the rooms of every floor in this property, in floor order, for the
                    // space loop below.
                    Floor.Rooms.AddRange(floor.Rooms);
                }

                foreach (CQFi2Space room in Floor.Rooms)
                {
                    // The floor loop has finished before this loop starts, so the last
                    // fi2spacelist is the one added after the final floor of this property.
                    currentElement = xmlDoc.Descendants("fi2spacelist").Last();
                    // The space id attribute is Fi2Space_ids. The GUID-usage id holds Fi2Itemid,
                    // and both the GUID and system ids take the property owner, with null turned
                    // into empty.
                    currentElement.Add(
                        new XElement("fi2space", new XAttribute("id", room.Fi2Space_ids),
                        new XElement("fi2space_ids",
                        new XElement("fi2_id", new XAttribute("usage", room.Fi2Description), new XAttribute("owner", room.Owner), room.Fi2Space_sysids),
                        new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", item.Owner ?? ""), room.Fi2Itemid)),
                        new XElement("fi2space_sysids", new XElement("fi2_sysid", new XAttribute("usage", "Systemid"), new XAttribute("owner", item.Owner ?? ""), room.Fi2Space_sysids)),
                        new XElement("fi2space_class", new XElement("fi2class_code", room.Fi2Space_Class)),
                        new XElement("fi2space_name", room.Fi2Space_name),
                        new XElement("fi2space_usage", new XElement("fi2class_code", room.Fi2Space_Function)),
                        new XElement("fi2space_status", new XElement("fi2class_code", room.Fi2Space_Status))

                        ));

                    Room.Areas = room.Areas;
                    // AddRange collects the areas of every room, SYMBOL ones included.
                    // WriteFi2AppareaList turns each of their geometry definitions into an apparea
                    // item.
                    RoomForSymbol.Areas.AddRange(room.Areas);

                    foreach (CQFi2Appareaitem area in Room.Areas)
                    {
                        // The last fi2space is the one just written for the current room, so its
                        // area children stay with it.
                        currentElement = xmlDoc.Descendants("fi2space").Last();
                        if (area.AreaName != CQFi2Appareaitem.AreaNames.SYMBOL)
                        {
                            // The area is rounded to two places and written by LINQ to XML in
                            // invariant form, so 12.3456 becomes 12.35 with a dot whatever the
                            // culture.
                            currentElement.Add(
                                new XElement("fi2space_area",
                                new XElement("fi2area_code", area.AreaName),
                                new XElement("fi2area_value", new XAttribute("unit", "KVM"),
                                Math.Round(area.AreaValue, 2)))
                                );
                        }
                        Area.GeomDefs = area.GeomDefs;
                    }
                }
                // This runs once per property. Each call adds a further fi2apparealist under the
                // same fi2messagedata.
                WriteFi2AppareaList(RoomForSymbol.Areas);
            }

        }

        /// <summary>
        /// Older application area list. It adds a new fi2apparealist under fi2messagedata, then a
        /// document item whose fields are constants apart from date, then one geometry item for
        /// each geometry definition of each given area. Every call adds another list, so
        /// WriteFi2DataList leaves one list per property.
        /// </summary>
        private void WriteFi2AppareaList(List<CQFi2Appareaitem> areas)
        {
            currentElement = xmlDoc.Descendants("fi2messagedata").Last();
            currentElement.Add(new XElement("fi2apparealist"));
            currentElement = xmlDoc.Descendants("fi2apparealist").Last();


            // The document item has a fixed id, owner and usage. The fib, fif, ifc and xsi
            // prefixes and the default namespace are declared on both FI2DOKUMENT and
            // FI2DOKUMENTVERSION.
            currentElement.Add(new XElement("fi2appareaitem",
            new XAttribute("id", "ID000002"),
            new XAttribute("usage", "DOKUMENT"),
            new XAttribute("owner", "Telsatra AB"),
            new XElement("fi2apparea_data",
            new XElement(xmlns1 + "FI2DOKUMENT",
            new XAttribute(XNamespace.Xmlns + "fib", xmlns1), new XAttribute("xmlns", xmlns), new XAttribute(XNamespace.Xmlns + "fif", xmlns2), new XAttribute(XNamespace.Xmlns + "ifc", xmlns3), new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
            new XElement(xmlns1 + "FI2DokumentID", "ID00002"),
            new XElement(xmlns1 + "FI2DokumentBeteckning", "bet"),
            new XElement(xmlns1 + "FI2DokumentAndringsbeteckning", "rings"),
            new XElement(xmlns1 + "FI2DokumentTitel", "Title")),
            new XElement(xmlns1 + "FI2DOKUMENTVERSION",
            new XAttribute(XNamespace.Xmlns + "fib", xmlns1), new XAttribute("xmlns", xmlns), new XAttribute(XNamespace.Xmlns + "fif", xmlns2), new XAttribute(XNamespace.Xmlns + "ifc", xmlns3), new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
            new XElement(xmlns1 + "FI2DokumentversionID"),
            new XElement(xmlns1 + "FI2DokumentversionForfattare"),
            new XElement(xmlns1 + "FI2DokumentversionUpprattaddatum", date),
            new XElement(xmlns1 + "FI2DokumentversionKallfil", "1.2.dwg"),
            new XElement(xmlns1 + "FI2DokumentversionSokvag", @"C:\_Kunder\Cymelor\Markritningar\Nya formatet"),
            new XElement(xmlns1 + "FI2DokumentversionArkiveringsdatum", "Anna Berg"),
            new XElement(xmlns1 + "FI2DokumentversionUtgivare", "Title"),
            new XElement(xmlns1 + "FI2DokumentversionSammanfattning", "Title"),
            new XElement(xmlns1 + "FI2DokumentversionUtgivarorganisation", "Title")))));


            // SYMBOL and non-SYMBOL areas are both included. An area with an empty GeomDefs list
            // writes nothing.
            foreach (CQFi2Appareaitem area in areas)
            {
                foreach (CQFi2Elementcomponent ElementComponent in area.GeomDefs)
                {
                    currentElement = xmlDoc.Descendants("fi2apparealist").Last();
                    // Three ids are used. The item and the ExtrudedAreaSolid both take
                    // area.Fi2Itemid, while ProductRepresentation takes the geometry definition's
                    // own Fi2Itemid. An area with two definitions therefore produces two items
                    // with the same item id.
                    currentElement.Add(
                        new XElement("fi2appareaitem", new XAttribute("id", area.Fi2Itemid), 
                        new XAttribute("usage", area.AreaName),
                        new XAttribute("owner", area.Owner),
                        new XElement("fi2apparea_data",
                        new XElement(xmlns3 + "ProductRepresentation",
                        new XAttribute("id", ElementComponent.Fi2Itemid),
                        new XAttribute(XNamespace.Xmlns + "fib", xmlns1),
                        new XAttribute("xmlns", xmlns),
                        new XAttribute(XNamespace.Xmlns + "fif", xmlns2),
                        new XAttribute(XNamespace.Xmlns + "ifc", xmlns3),
                        new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
                        new XElement(xmlns3 + "representations", new XElement(xmlns3 + "Representation",
                        new XElement(xmlns3 + "contextOfItems", new XElement(xmlns3 + "RepresentationContext")),
                        new XElement(xmlns3 + "representationIdentifier", "IAI"),
                        new XElement(xmlns3 + "representationType", "SweptSolid"),
                        new XElement(xmlns3 + "Items", new XElement(xmlns3 + "ExtrudedAreaSolid",
                        new XAttribute("id", area.Fi2Itemid),
                        new XElement(xmlns3 + "SweptArea", new XElement(xmlns3 + "ArbitraryClosedProfileDef",
                        new XElement(xmlns3 + "profileType", "area")))))))))));

                    // Inner curves are written before the outer curve in this method. The 1.22
                    // method writes them in the opposite order.
                    if(ElementComponent.InnerCurves.Count != 0)
                    {
                        // The profile just added is the last ArbitraryClosedProfileDef, so the
                        // innerCurves container attaches to the current geometry item.
                        currentElement = xmlDoc.Descendants(xmlns3 + "ArbitraryClosedProfileDef").Last();
                        currentElement.Add(new XElement(xmlns3 + "innerCurves"));
                        foreach (List<CQFi2Points> item in ElementComponent.InnerCurves)
                        {
                            currentElement = xmlDoc.Descendants(xmlns3 + "innerCurves").Last();
                            currentElement.Add(new XElement(xmlns3 + "Polyline", new XElement(xmlns3 + "points")));

                            foreach (CQFi2Points point in item)
                            {
                                // The target is the points element of the Polyline just added, so
                                // each inner curve keeps its own points.
                                currentElement = xmlDoc.Descendants(xmlns3 + "points").Last();
                                // Each coordinate is rounded to two places and formatted with
                                // invariant culture, so the point 1.234, 5.678, 0 becomes the text
                                // 1.23 5.68 0.
                                currentElement.Add(new XElement(xmlns3 + "CartesianPoint",
                                    new XElement(xmlns3 + "coordinates", Math.Round(point.X, 2).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + Math.Round(point.Y, 2).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + Math.Round(point.Z, 2).ToString(System.Globalization.CultureInfo.InvariantCulture))));
                            }
                        }

                    }
                    // An empty outer curve leaves the profile without an outerCurve element, but
                    // the default placement is still appended below.
                    if(ElementComponent.OuterCurve.Count != 0)
                    {
                        currentElement = xmlDoc.Descendants(xmlns3 + "ArbitraryClosedProfileDef").Last();
                        currentElement.Add(new XElement(xmlns3 + "outerCurve",
                            new XElement(xmlns3 + "Polyline", new XElement(xmlns3 + "points"))));



                        foreach (CQFi2Points point in ElementComponent.OuterCurve)
                        {
                            // The target is the points element inside outerCurve, which was added
                            // after any innerCurves polylines, so it is the last one.
                            currentElement = xmlDoc.Descendants(xmlns3 + "points").Last();
                            currentElement.Add(new XElement(xmlns3 + "CartesianPoint",
                                new XElement(xmlns3 + "coordinates", Math.Round(point.X, 2).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + Math.Round(point.Y, 2).ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + Math.Round(point.Z, 2).ToString(System.Globalization.CultureInfo.InvariantCulture))));
                        }
                    }
                    // This is called unconditionally, so even a definition with no curves gets
                    // position, direction and depth.
                    AppendDefaultElemetns();
                }
            }
        }

//new methods for fi2 1.22
        public void WriteXML_v122(string filepath, 
            string fI2DokumentversionKallfil, 
            string FI2DokumentversionSokvag, 
            string FI2DokumentversionArkiveringsdatum, 
            string FI2DokumentversionUtgivare,
            Dictionary<int, List<List<string>>> doorProp,
            Dictionary<int, List<List<string>>> wallProp,
            Dictionary<int, List<List<string>>> roomProp)
        {
            // Builds the 1.22 layout: one view list, one data list holding property, structure,
            // floor, space and element lists, and one application area list filled from the given
            // document metadata. The document is saved, and then the file is read back and its
            // root namespace declaration rewritten.
            this.doorProp = doorProp;
            this.wallProp = wallProp;
            this.roomProp = roomProp;
            // The same empty-list rule applies here. The door, wall and room maps are stored
            // first, so they are in place before any writing starts.
            if (creator.lstPropertylist.Property.Count != 0)
            {
                // Each call makes a new document, so earlier content is discarded.
                xmlDoc = new XDocument();
                XElement mainDoc = new XElement("fi2propertymessage",
                    new XAttribute("xmlns", "http://www.fi2.se/schemas/1.22")); 
                // This replaces the element built just above. LINQ to XML refuses to save a plain
                // "xmlns" declaration on an element whose own name has no namespace. So the 1.22
                // namespace is declared under the prefix x, and the saved file is rewritten below
                // so that the prefix becomes the default namespace.
                mainDoc = new XElement("fi2propertymessage",
                    new XAttribute(XNamespace.Xmlns + "x", xmlns6)); xmlDoc.Add(mainDoc);
                // The root name is unqualified and carries only a prefixed declaration, so Save
                // accepts the tree as built. No rename loop is needed here.
                currentElement = xmlDoc.Descendants("fi2propertymessage").FirstOrDefault();
                WriteFi2MesssageHeader();
                // The archive argument must have at least ten characters, or Substring throws
                // ArgumentOutOfRangeException before the file is opened. A longer value keeps only
                // its first ten characters.
                WriteFi2MessageData(
                    fI2DokumentversionKallfil,
                    FI2DokumentversionSokvag,
                    FI2DokumentversionArkiveringsdatum.Substring(0, 10),
                    FI2DokumentversionUtgivare);
                // Disposing the writer flushes the buffered text and closes the file before the
                // file is read back below.
                using (FileStream fs = new FileStream(filepath, FileMode.Create))
                {
                    using (TextWriter tw = new StreamWriter(fs))
                    {
                        xmlDoc.Save(tw);
                    }
                }

                // This is a second pass over the saved file. It finds the first line that declares
                // "xmlns:x", which is the root start tag, and turns that declaration into a
                // default namespace. When the file is read back, every unprefixed element then
                // falls into the 1.22 namespace. This pass must run after the using blocks above
                // have closed the file.
                StreamReader sr = new StreamReader(filepath);
                // rootLine receives the rewritten copy of the matched line.
                string rootLine = string.Empty;

                string line = string.Empty;
                // The loop stops at the first matching line. line then holds that line's full
                // text, indentation included.
                while ((line = sr.ReadLine()) != null)
                {
                    if (line.Contains("xmlns:x"))
                    {
                        break;
                    }
                }
                // Only the declaring line is rewritten, for example `xmlns:x="…"` becomes
                // `xmlns="…"`. Elements never carried the x prefix, so nothing else needs
                // renaming.
                rootLine = System.Text.RegularExpressions.Regex.Replace(line, "xmlns:x", "xmlns");
                sr.Close();

                // The whole file is loaded into memory for the replacement. The first reader has
                // already been closed at this point.
                StreamReader reader = new StreamReader(filepath);
                string contents = reader.ReadToEnd();
                // The matched root line is passed as a regex pattern, so each '.' in it matches
                // any character. If no line contained "xmlns:x", line is null here and
                // Regex.Replace throws.
                contents = System.Text.RegularExpressions.Regex.Replace(contents, line, rootLine);
                reader.Close();
                // A StreamWriter opened on a path overwrites the file, so the rewritten text fully
                // replaces the saved document.
                StreamWriter sWriter = new StreamWriter(filepath);
                sWriter.Write(contents);
                sWriter.Close();
            }
        }
        // new write method version 1.3
        public void WriteXML_v131(string filepath, bool is131, string fi2xml_id_text)
        {
            // No license path is set and no file is written when there are no properties.
            if (creator.lstPropertylist.Property.Count != 0)
            {
                // License
                Galberix.Fi2express.Settings.LicensePath = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "fi2express.lic");

                // The message model is filled entirely in memory. The header comes first, then the
                // data list and view tree in one pass over the properties, and last the
                // application area list holding the document item.
                var message = new Galberix.Fi2express.Propertymessage.Propertymessage();
                message.SchemaLocation = "http://www.fi2.se/schemas/1.3/Fi2propertymessage.xsd";
                
                // The sender reference carries fi2xml_id_text under the code F.V. The same text
                // becomes the document id in the application area item below.
                Galberix.Fi2express.Value intRef = new Galberix.Fi2express.Value();
                Galberix.Fi2express.ValueValue intRefVal = new Galberix.Fi2express.ValueValue();
                intRefVal.Content = fi2xml_id_text;
                intRef.Code = "F.V";
                intRef.ValueData = intRefVal;
                // References is replaced with a new collection, so the header holds exactly this
                // one reference.
                message.Messageheader.Sender.References = new Galberix.Fi2express.ValueCollection();
                message.Messageheader.Sender.References.Add(intRef);
                message.Messageheader.Version = "1.3";
                // is131 picks the message version text. The header version stays 1.3 either way.
                if (is131)
                {
                    message.Messageheader.Messageversion = "Version 1.1 release 1";}
                else
                {
                    message.Messageheader.Messageversion = "Version 1.0 release 1";
                }
                // Messagedate is given today's date as a DateTime. Its text form is decided when
                // the model is serialized.
                message.Messageheader.Messagedate = System.DateTime.Today;
                message.Messageheader.Messagecount = 1;
                message.Messageheader.Messagetask.Verb = new Galberix.Fi2express.Class("SEND", "0", "0");
                message.Messageheader.Messagetask.Noun = new Galberix.Fi2express.Class("PROPERTYMESSAGE", "0", "0");

                // The returned view is the root that property, structure, floor and space view
                // items are nested under.
                var propertyView = message.Messagedata.ViewList.Add(6); //6 property, 5 structure
                // These four variables are reassigned to the item returned at each level, so each
                // Add below attaches to the parent item created most recently.
                var property = new Galberix.Fi2express.Propertymessage.ViewItem();
                var structure = new Galberix.Fi2express.Propertymessage.ViewItem();
                var floor = new Galberix.Fi2express.Propertymessage.ViewItem();
                var space = new Galberix.Fi2express.Propertymessage.ViewItem();
                foreach (CQFi2Property item in creator.lstPropertylist.Property)
                {
                    // The property id attribute is Fi2Itemid. Its designation, both names and its
                    // system id all carry Fi2prop_sysids, and its GUID carries Fi2prop_ids.
                    var propr = new Galberix.Fi2express.Property();
                    propr.IdAttribute = item.Fi2Itemid;
                    // Each Add call passes the value, the usage, the owner and an empty fourth
                    // argument. The owner here is a fixed string, not the property's Owner.
                    propr.Ids.Add(item.Fi2prop_sysids, "Fastighetsbeteckning", "Telsatra", "");
                    propr.Ids.Add(item.Fi2prop_ids, "GUID", "Telsatra", "");
                    propr.SysIds.Add(item.Fi2prop_sysids, "Systemid", "Telsatra", "");
                    propr.Names.Add(item.Fi2prop_sysids);
                    propr.Names2.Add(item.Fi2prop_sysids);
                    message.Messagedata.DataList.Properties.Add(propr);

                    // Each data item is added to the data list and also to the view tree. The view
                    // items only reference ids held in the data list.
                    property = propertyView.ViewItems.Add(propr);

                    foreach (CQFi2Structure structureitem in item.structures)
                    {
                        // Structure name and usage are set to empty strings. The designation and
                        // system id come from Fi2struct_sysids, and the GUID comes from
                        // Fi2struct_ids.
                        var struct2 = new Galberix.Fi2express.Structure();
                        struct2.IdAttribute = structureitem.Fi2Itemid;
                        struct2.Usage = "";
                        struct2.Name = "";
                        struct2.Ids.Add(structureitem.Fi2struct_sysids, "Byggnadsbeteckning", "Telsatra", "");
                        struct2.Ids.Add(structureitem.Fi2struct_ids, "GUID", "Telsatra", "");
                        struct2.SysIds.Add(structureitem.Fi2struct_sysids, "Systemid", "Telsatra", "");
                        message.Messagedata.DataList.Structures.Add(struct2);

                        // The structure view item nests under the current property's view item.
                        structure = property.ViewItems.Add(struct2);
                        foreach (CQFi2Floor flooritem in structureitem.Floors)
                        {
                            // One square foot is 0.3048² = 0.09290304 m². Atemp is multiplied by
                            // this, so 1000 gives 92.90 KVM after rounding to two places.
                            double meterFactor = Math.Pow(0.3048, 2); //square meter
                            // The floor designation, system id and name all use Fi2spsys_ids. The
                            // GUID-usage id holds Fi2spsys_sysids.
                            var fl = new Galberix.Fi2express.Floor();
                            fl.IdAttribute = flooritem.Fi2Itemid;
                            fl.Ids.Add(flooritem.Fi2spsys_ids, "Planbeteckning", "Telsatra", "");
                            fl.Ids.Add(flooritem.Fi2spsys_sysids, "GUID", "Telsatra", "");
                            fl.SysIds.Add(flooritem.Fi2spsys_ids, "Systemid", "Telsatra", "");
                            fl.Name = flooritem.Fi2spsys_ids;
                            // The value is rounded as a double and then cast to decimal, so the
                            // stored value keeps two places.
                            fl.Areas.Add("Atemp", (decimal)Math.Round(((flooritem.Fi2Atemp) * meterFactor), 2), "KVM");
                            // Every floor gets the same class code, with empty extra fields and a
                            // new Scheme.
                            fl.Classes.Add("Floor", "", "", new Galberix.Fi2express.Scheme());

                            message.Messagedata.DataList.Floors.Add(fl);

                            // The spaces of this floor nest under this floor view item.
                            floor = structure.ViewItems.Add(fl);

                            foreach (CQFi2Space roomitem in flooritem.Rooms)
                            {
                                var sp = new Galberix.Fi2express.Space();
                                // The space guid attribute is set only for 1.3.1 output. In 1.3.0
                                // the GUID appears only among the ids.
                                if (is131) //ifc guid for 1.3
                                {
                                    sp.GuidAttribute = roomitem.Fi2Itemid;
                                }
                                // The space id attribute is Fi2Space_ids. The room number and
                                // system id use Fi2Space_sysids, and the GUID id uses Fi2Itemid.
                                sp.IdAttribute = roomitem.Fi2Space_ids;
                                sp.Ids.Add(roomitem.Fi2Space_sysids, "Rumsnummer", "Telsatra", "");
                                sp.Ids.Add(roomitem.Fi2Itemid, "GUID", "Telsatra", "");
                                sp.SysIds.Add(roomitem.Fi2Space_sysids, "Systemid", "Telsatra", "");
                                sp.Name = roomitem.Fi2Space_name;
                                // Custom parameters are optional. A null collection writes no
                                // values, and each entry adds one value under its parameter name
                                // with the other three arguments null.
                                if (roomitem.CustomParameters != null)
                                {
                                    foreach (var parameter in roomitem.CustomParameters)
                                    {
                                        sp.Values.Add(parameter.ParameterName, parameter.Value,null,null,null);
                                    }
                                }
                                
                                // The class code comes from Fi2Space_Class. Usage and status are
                                // separate classes built from Fi2Space_Function and
                                // Fi2Space_Status.
                                sp.Classes.Add(roomitem.Fi2Space_Class, "is_not_written_to_xml", "", new Galberix.Fi2express.Scheme());
                                sp.Usage = new Galberix.Fi2express.Class("Usage", roomitem.Fi2Space_Function, "");
                                sp.Status = new Galberix.Fi2express.Class("Status", roomitem.Fi2Space_Status, "");

                                foreach (CQFi2Appareaitem appArea in roomitem.Areas)
                                {
                                    // Unlike the XML writers, this one turns every area, SYMBOL
                                    // included, into a space area, with its code set to the name
                                    // of its AreaNames value.
                                    var area = new Galberix.Fi2express.Area();
                                    area.Code = appArea.AreaName.ToString();
                                    // The area value is rounded to two places and the vertices
                                    // below to four. For example, 12.3456 becomes 12.35, and a
                                    // coordinate of 1.23474 becomes 1.2347.
                                    area.Value = new Galberix.Fi2express.UnitValue() { Unit = "KVM", Value = Math.Round(appArea.AreaValue, 2) };

                                    var shape = new Galberix.Fi2express.Shape();
                                    var polygon = new Galberix.Fi2express.Polygon();
                                    // Only the first geometry definition of each area is exported.
                                    // An area with an empty GeomDefs list throws
                                    // ArgumentOutOfRangeException.
                                    foreach (CQFi2Points point in appArea.GeomDefs[0].OuterCurve)
                                    {
                                        // Bulge is 0.0 for every vertex, outer and inner alike.
                                        polygon.Vertices.Add(new Galberix.Fi2express.Vertex
                                        {
                                            X = Math.Round(point.X, 4),
                                            Y = Math.Round(point.Y, 4),
                                            Z = Math.Round(point.Z, 4),
                                            Bulge=0.0
                                        });
                                    }
                                   
                                    // The first polygon holds the outer boundary, even when the
                                    // outer curve has no points.
                                    shape.Polygons.Add(polygon);
                                    if (appArea.GeomDefs[0].InnerCurves.Count > 0)
                                    {
                                        // All inner curves become interferences of one second
                                        // polygon. The first polygon carries only the outer
                                        // boundary.
                                        polygon = new Galberix.Fi2express.Polygon();
                                        foreach (List<CQFi2Points> innerCurve in appArea.GeomDefs[0].InnerCurves)
                                        {
                                            Galberix.Fi2express.Interference inter = new Galberix.Fi2express.Interference();
                                            foreach (CQFi2Points point in innerCurve)
                                            {
                                                inter.Vertices.Add(new Galberix.Fi2express.Vertex
                                                {
                                                    X = Math.Round(point.X, 4),
                                                    Y = Math.Round(point.Y, 4),
                                                    Z = Math.Round(point.Z, 4),
                                                    Bulge = 0.0
                                                });
                                            }
                                            
                                            polygon.Interferences.Add(inter);
                                        }
                                        // An area with inner curves therefore ends up with exactly
                                        // two polygons, and an area without them has one.
                                        shape.Polygons.Add(polygon);

                                    }
                                    
                                    // Each area carries one shape, added before the area joins the
                                    // space.
                                    area.Shapes.Add(shape);
                                    sp.Areas.Add(area);
                                }
                                // The space is added both to the data list and to the current
                                // floor's view item, as at the other levels.
                                message.Messagedata.DataList.Spaces.Add(sp);

                                space = floor.ViewItems.Add(sp);

                            }
                        }
                    }
                }


                // Any application area collection already on the message is replaced, leaving only
                // the document item.
                message.Messagedata.AppareaList = new Galberix.Fi2express.Propertymessage.AppareaItemCollection();
                var document = new Galberix.Fi2express.Propertymessage.AppareaItem();
                document.Owner = "Telsatra AB";
                document.Usage = "DOKUMENT";
                document.Id ="ID000001";
                document.Origin = "Telsatra AB";

                // The document data is a prebuilt XML string with the fib, ifc and fif prefixes
                // and a default namespace declared on its root. Only the FI2DokumentID content
                // changes, taking fi2xml_id_text.
                string documentXml = "<fib:FI2DOKUMENT xmlns:fib=\"http://www.fi2002.se/fi2base\" xmlns=\"http://www.fi2992.se/bygginfo_001\" xmlns:fif=\"http://www.fi2002.se/fi2fields\" xmlns:ifc=\"http://www.iai-international.org/ifcXML/ifc2x_platform\"><fib:FI2DokumentID>" + fi2xml_id_text + "</fib:FI2DokumentID><fib:FI2DokumentBeteckning>-</fib:FI2DokumentBeteckning><fib:FI2DokumentAndringsbeteckning>-</fib:FI2DokumentAndringsbeteckning><fib:FI2DokumentTitel>FI2NG by Telsatra Labs (Revit)</fib:FI2DokumentTitel></fib:FI2DOKUMENT>";
                document.Data = documentXml;
                message.Messagedata.AppareaList.Add(document);

                // Errors from building the serializer, from serializing and from writing the file
                // all reach the catch below.
                try
                {
                    // The second argument makes the 1.3 schema namespace the default namespace for
                    // every serialized element.
                    System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(Galberix.Fi2express.Propertymessage.Propertymessage), "http://www.fi2.se/schemas/1.3");
                    MemoryStream ms = new MemoryStream();
                    serializer.Serialize(ms, message);
                    // Without rewinding, the reader would start at the end of the stream and
                    // return an empty string.
                    ms.Position = 0;
                    // The text is serialized to memory first, so a serialization failure leaves
                    // any existing file at filepath untouched. The file is opened with
                    // FileMode.Create only after this succeeds.
                    StreamReader sr = new StreamReader(ms);
                    string xmlText = sr.ReadToEnd();
                    sr.Close();
                    ms.Close();

                    // The serialized text, including the XML declaration produced by the
                    // serializer, is written unchanged.
                    using (FileStream fs = new FileStream(filepath, FileMode.Create))
                    {
                        using (TextWriter tw = new StreamWriter(fs))
                        {
                            tw.Write(xmlText);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The dialog text joins the target path, a blank line and the exception
                    // message.
                    string message2 = "Could not write to file (" + filepath + ").\n\n";
                    message2 += ex.Message;
                    Autodesk.Revit.UI.TaskDialog.Show("Failure", message2 + "Error");
                    // The user sees the dialog, and then the exception is rethrown with its
                    // original stack for the caller.
                    throw;
                }

            }
        }

        // new write method version 1.3
        public void WriteXML_v131_Telsatra(string filepath, bool is131, string fi2xml_id_text)
        {
            // No file is written when there are no properties.
            if (creator.lstPropertylist.Property.Count != 0)
            {
                // Builds the same hierarchy with the Fi2NG classes in two passes over the
                // properties. The first pass fills the property view with nested items that hold
                // ids only, and the second fills the property, structure, floor and space lists
                // with full data. Here is131 only changes the message version, and the space Guid
                // is set in both cases.
                Fi2NG.Fi2NGClasses.Fi2NGPropertyMessage message = new Fi2NG.Fi2NGClasses.Fi2NGPropertyMessage();
                message.SchemaLocation = "http://www.fi2.se/schemas/1.3/Fi2propertymessage.xsd";

                // The sender reference is a plain code and string value. fi2xml_id_text appears
                // again as the document id at the end.
                Fi2NG.Fi2NGClasses.Fi2NGValue intRef = new Fi2NG.Fi2NGClasses.Fi2NGValue();
                intRef.Code = "F.V";
                intRef.Value = fi2xml_id_text;
                message.Fi2NGMessageHeader.Sender.References = new List<Fi2NG.Fi2NGClasses.Fi2NGValue>();
                message.Fi2NGMessageHeader.Sender.References.Add(intRef);
                message.Fi2NGMessageHeader.Version = "1.3";
                if (is131)
                {
                    message.Fi2NGMessageHeader.Messageversion = "Version 1.1 release 1";
                }
                else
                {
                    message.Fi2NGMessageHeader.Messageversion = "Version 1.0 release 1";
                }
                // An explicit yyyy-MM-dd format keeps the date independent of the current culture.
                message.Fi2NGMessageHeader.Messagedate = System.DateTime.Today.ToString("yyyy-MM-dd");
                message.Fi2NGMessageHeader.Messagecount = 1;

                // First pass: the view tree. Each level holds only an item id, and child items are
                // attached before the parent is added to its own parent.
                foreach (CQFi2Property item in creator.lstPropertylist.Property)
                {
                    Fi2NG.Fi2NGClasses.Fi2NGPropertyItem property = new Fi2NG.Fi2NGClasses.Fi2NGPropertyItem();

                    // Property, structure and floor view items use Fi2Itemid. The space view item
                    // uses Fi2Space_ids, which matches the id of the space in the data list.
                    Fi2NG.Fi2NGClasses.Fi2NGItemId fi2FastighetsId = new Fi2NG.Fi2NGClasses.Fi2NGItemId(item.Fi2Itemid);
                    property.Fi2NGPropertyId = fi2FastighetsId;

                    foreach (CQFi2Structure structureitem in item.structures)
                    {
                        Fi2NG.Fi2NGClasses.Fi2NGStructureItem structure = new Fi2NG.Fi2NGClasses.Fi2NGStructureItem();

                        Fi2NG.Fi2NGClasses.Fi2NGItemId fi2ByggnadsId = new Fi2NG.Fi2NGClasses.Fi2NGItemId(structureitem.Fi2Itemid);
                        structure.Fi2NGStructureId = fi2ByggnadsId;

                        foreach (CQFi2Floor flooritem in structureitem.Floors)
                        {
                            Fi2NG.Fi2NGClasses.Fi2NGFloorItem fi2Floor = new Fi2NG.Fi2NGClasses.Fi2NGFloorItem();

                            Fi2NG.Fi2NGClasses.Fi2NGItemId fi2PlanId = new Fi2NG.Fi2NGClasses.Fi2NGItemId(flooritem.Fi2Itemid);
                            fi2Floor.Fi2NGFloorId = fi2PlanId;

                            foreach (CQFi2Space roomitem in flooritem.Rooms)
                            {
                                Fi2NG.Fi2NGClasses.Fi2NGSpaceItem fi2SpaceItem = new Fi2NG.Fi2NGClasses.Fi2NGSpaceItem();
                                Fi2NG.Fi2NGClasses.Fi2NGItemId fi2RumsId = new Fi2NG.Fi2NGClasses.Fi2NGItemId(roomitem.Fi2Space_ids);
                                fi2SpaceItem.Fi2NGSpaceId = fi2RumsId;
                                fi2Floor.Fi2NGSpaceItems.Add(fi2SpaceItem);
                            }
                            structure.Fi2NGFloorItems.Add(fi2Floor);
                        }
                        property.Fi2NGStructureItems.Add(structure);
                    }
                    // Every property view item goes into Fi2NGPropertyView06.
                    message.Fi2NGMessageData.Fi2NGViewList.Fi2NGPropertyView06.Fi2NGPropertyItems.Add(property);
                }

                // Second pass: the data lists. Properties, structures, floors and spaces are
                // appended in the depth-first order in which they are met.
                foreach (CQFi2Property item in creator.lstPropertylist.Property)
                {
                    // The ids follow the same mapping as in WriteXML_v131. Fi2prop_sysids serves
                    // as designation, system id and both names, Fi2prop_ids serves as the GUID,
                    // and the owner is a fixed string.
                    Fi2NG.Fi2NGClasses.Fi2NGProperty fi2Property = new Fi2NG.Fi2NGClasses.Fi2NGProperty();
                    fi2Property.Id = item.Fi2Itemid;

                    Fi2NG.Fi2NGClasses.Fi2NGIdList fi2PropIdList = new Fi2NG.Fi2NGClasses.Fi2NGIdList();
                    Fi2NG.Fi2NGClasses.Fi2NGId fi2Prop = new Fi2NG.Fi2NGClasses.Fi2NGId();
                    fi2Prop.Id = item.Fi2prop_sysids;
                    fi2Prop.Usage = "Fastighetsbeteckning";
                    fi2Prop.Owner = "Telsatra";
                    fi2Prop.Origin = "";
                    fi2PropIdList.Fi2NGIds.Add(fi2Prop);
                    Fi2NG.Fi2NGClasses.Fi2NGId fi2PropGUID = new Fi2NG.Fi2NGClasses.Fi2NGId();
                    fi2PropGUID.Id = item.Fi2prop_ids;
                    fi2PropGUID.Usage = "GUID";
                    fi2PropGUID.Owner = "Telsatra";
                    fi2PropGUID.Origin = "";
                    fi2PropIdList.Fi2NGIds.Add(fi2PropGUID);
                    fi2Property.Fi2NGPropIdList = fi2PropIdList;

                    Fi2NG.Fi2NGClasses.Fi2NGSysIdList fi2PropSysIdList = new Fi2NG.Fi2NGClasses.Fi2NGSysIdList();
                    Fi2NG.Fi2NGClasses.Fi2NGId fi2PropSysId = new Fi2NG.Fi2NGClasses.Fi2NGId();
                    fi2PropSysId.Id = item.Fi2prop_sysids;
                    fi2PropSysId.Usage = "Systemid";
                    fi2PropSysId.Owner = "Telsatra";
                    fi2PropSysId.Origin = "";
                    fi2PropSysIdList.Fi2NGSysIds.Add(fi2PropSysId);
                    fi2Property.Fi2NG_SysIdList = fi2PropSysIdList;
                    fi2Property.Fi2NGProp_Name = item.Fi2prop_sysids;
                    fi2Property.Fi2NGProp_Name2 = item.Fi2prop_sysids;

                    // Lists are created only when the first item arrives. XmlSerializer omits null
                    // members, so a message without properties carries no empty property list.
                    if (message.Fi2NGMessageData.Fi2NGDataList.Fi2NGPropertyList == null)
                    {
                        message.Fi2NGMessageData.Fi2NGDataList.Fi2NGPropertyList = new Fi2NG.Fi2NGClasses.Fi2NGPropertyList();
                    }
                    message.Fi2NGMessageData.Fi2NGDataList.Fi2NGPropertyList.Fi2NGProperties.Add(fi2Property);

                    foreach (CQFi2Structure structureitem in item.structures)
                    {
                        // Name and usage are written as empty strings. The designation and system
                        // id come from Fi2struct_sysids, and the GUID comes from Fi2struct_ids.
                        Fi2NG.Fi2NGClasses.Fi2NGStructure fi2Structure = new Fi2NG.Fi2NGClasses.Fi2NGStructure();
                        fi2Structure.Id = structureitem.Fi2Itemid;

                        Fi2NG.Fi2NGClasses.Fi2NGIdList fi2StructIdList = new Fi2NG.Fi2NGClasses.Fi2NGIdList();
                        Fi2NG.Fi2NGClasses.Fi2NGId fi2Struct = new Fi2NG.Fi2NGClasses.Fi2NGId();
                        fi2Struct.Id = structureitem.Fi2struct_sysids;
                        fi2Struct.Usage = "Byggnadsbeteckning";
                        fi2Struct.Owner = "Telsatra";
                        fi2Struct.Origin = "";
                        fi2StructIdList.Fi2NGIds.Add(fi2Struct);
                        Fi2NG.Fi2NGClasses.Fi2NGId fi2StructGUID = new Fi2NG.Fi2NGClasses.Fi2NGId();
                        fi2StructGUID.Id = structureitem.Fi2struct_ids;
                        fi2StructGUID.Usage = "GUID";
                        fi2StructGUID.Owner = "Telsatra";
                        fi2StructGUID.Origin = "";
                        fi2StructIdList.Fi2NGIds.Add(fi2StructGUID);
                        fi2Structure.Fi2NGStructIdList = fi2StructIdList;

                        Fi2NG.Fi2NGClasses.Fi2NGStructSysIdList fi2StructSysIdList = new Fi2NG.Fi2NGClasses.Fi2NGStructSysIdList();
                        Fi2NG.Fi2NGClasses.Fi2NGId fi2StructSysId = new Fi2NG.Fi2NGClasses.Fi2NGId();
                        fi2StructSysId.Id = structureitem.Fi2struct_sysids;
                        fi2StructSysId.Usage = "Systemid";
                        fi2StructSysId.Owner = "Telsatra";
                        fi2StructSysId.Origin = "";
                        fi2StructSysIdList.Fi2NGSysIds.Add(fi2StructSysId);
                        fi2Structure.Fi2NGStructSysIdList = fi2StructSysIdList;
                        fi2Structure.Fi2NGStruct_Name = "";
                        fi2Structure.Fi2NGStruct_Usage = "";

                        // Same rule as above: the structure list is created on first use.
                        if (message.Fi2NGMessageData.Fi2NGDataList.Fi2NGStructureList == null)
                        {
                            message.Fi2NGMessageData.Fi2NGDataList.Fi2NGStructureList = new Fi2NG.Fi2NGClasses.Fi2NGStructureList();
                        }
                        message.Fi2NGMessageData.Fi2NGDataList.Fi2NGStructureList.Fi2NGStructures.Add(fi2Structure);

                        foreach (CQFi2Floor flooritem in structureitem.Floors)
                        {
                            // This is recomputed for each floor, with the same value every time.
                            double meterFactor = Math.Pow(0.3048, 2); //square meter

                            Fi2NG.Fi2NGClasses.Fi2NGFloor fi2Floor = new Fi2NG.Fi2NGClasses.Fi2NGFloor();
                            fi2Floor.Id = flooritem.Fi2Itemid;
                            // The floor name, designation and system id all use Fi2spsys_ids. The
                            // GUID-usage id holds Fi2spsys_sysids.
                            fi2Floor.Name = flooritem.Fi2spsys_ids;

                            Fi2NG.Fi2NGClasses.Fi2NGIdList fi2PlanIdList = new Fi2NG.Fi2NGClasses.Fi2NGIdList();
                            Fi2NG.Fi2NGClasses.Fi2NGId fi2Plan = new Fi2NG.Fi2NGClasses.Fi2NGId();
                            fi2Plan.Id = flooritem.Fi2spsys_ids;
                            fi2Plan.Usage = "Planbeteckning";
                            fi2Plan.Owner = "Telsatra";
                            fi2Plan.Origin = "";
                            fi2PlanIdList.Fi2NGIds.Add(fi2Plan);
                            Fi2NG.Fi2NGClasses.Fi2NGId fi2PlanGUID = new Fi2NG.Fi2NGClasses.Fi2NGId();
                            fi2PlanGUID.Id = flooritem.Fi2spsys_sysids;
                            fi2PlanGUID.Usage = "GUID";
                            fi2PlanGUID.Owner = "Telsatra";
                            fi2PlanGUID.Origin = "";
                            fi2PlanIdList.Fi2NGIds.Add(fi2PlanGUID);
                            fi2Floor.Fi2NGIdList = fi2PlanIdList;

                            Fi2NG.Fi2NGClasses.Fi2NGSysIdList fi2PlanSysIdList = new Fi2NG.Fi2NGClasses.Fi2NGSysIdList();
                            Fi2NG.Fi2NGClasses.Fi2NGId fi2PlanSysId = new Fi2NG.Fi2NGClasses.Fi2NGId();
                            fi2PlanSysId.Id = flooritem.Fi2spsys_ids;
                            fi2PlanSysId.Usage = "Systemid";
                            fi2PlanSysId.Owner = "Telsatra";
                            fi2PlanSysId.Origin = "";
                            fi2PlanSysIdList.Fi2NGSysIds.Add(fi2PlanSysId);
                            fi2Floor.Fi2NG_SysIdList = fi2PlanSysIdList;

                            fi2Floor.Fi2NGAreaValue = new Fi2NG.Fi2NGClasses.Fi2NGAreaValue();
                            fi2Floor.Fi2NGAreaValue.Code = "Atemp";
                            fi2Floor.Fi2NGAreaValue.Value = new Fi2NG.Fi2NGClasses.Fi2NGAreaValueValue();
                            fi2Floor.Fi2NGAreaValue.Value.Unit = "KVM";
                            // Invariant culture keeps a dot as the decimal separator, for example
                            // "92.9", whatever the Revit session's culture is.
                            fi2Floor.Fi2NGAreaValue.Value.Value = Math.Round(((flooritem.Fi2Atemp) * meterFactor), 2).ToString(System.Globalization.CultureInfo.InvariantCulture);

                            // Each floor carries the fixed class code Floor with an empty scheme.
                            Fi2NG.Fi2NGClasses.Fi2NGSpSysClass fi2SpSysClass = new Fi2NG.Fi2NGClasses.Fi2NGSpSysClass();
                            fi2SpSysClass.ClassCode = "Floor";
                            fi2SpSysClass.ClassScheme = "";
                            fi2Floor.Fi2NGSpSysClass = fi2SpSysClass;

                            // Same rule as above: the floor list is created on first use.
                            if (message.Fi2NGMessageData.Fi2NGDataList.Fi2NGFloorList == null)
                            {
                                message.Fi2NGMessageData.Fi2NGDataList.Fi2NGFloorList = new Fi2NG.Fi2NGClasses.Fi2NGFloorList();
                            }
                            message.Fi2NGMessageData.Fi2NGDataList.Fi2NGFloorList.Fi2NGFloors.Add(fi2Floor);

                            foreach (CQFi2Space roomitem in flooritem.Rooms)
                            {
                                // Guid is set from Fi2Itemid whatever is131 is, unlike in the
                                // Fi2express writer.
                                Fi2NG.Fi2NGClasses.Fi2NGSpace fi2Space = new Fi2NG.Fi2NGClasses.Fi2NGSpace();
                                fi2Space.Id = roomitem.Fi2Space_ids;
                                fi2Space.Fi2NGSpace_Name = roomitem.Fi2Space_name;
                                fi2Space.Guid = roomitem.Fi2Itemid;

                                if (roomitem.CustomParameters != null)
                                {
                                    List<Fi2NG.Fi2NGClasses.Fi2NGValue> spaceValues = new List<Fi2NG.Fi2NGClasses.Fi2NGValue>();
                                    foreach (var parameter in roomitem.CustomParameters)
                                    {
                                        Fi2NG.Fi2NGClasses.Fi2NGValue spaceValue = new Fi2NG.Fi2NGClasses.Fi2NGValue();
                                        spaceValue.Code = parameter.ParameterName;
                                        // A null parameter value is written as an empty string, so
                                        // the value element is still emitted.
                                        spaceValue.Value = parameter.Value ?? "";
                                        spaceValues.Add(spaceValue);
                                    }
                                    fi2Space.Fi2NGSpaceValues = spaceValues;
                                }

                                // The room number and system id use Fi2Space_sysids, and the GUID
                                // id repeats Fi2Itemid.
                                Fi2NG.Fi2NGClasses.Fi2NGIdList fi2SpaceIdList = new Fi2NG.Fi2NGClasses.Fi2NGIdList();
                                Fi2NG.Fi2NGClasses.Fi2NGId fi2Rum = new Fi2NG.Fi2NGClasses.Fi2NGId();
                                fi2Rum.Id = roomitem.Fi2Space_sysids;
                                fi2Rum.Usage = "Rumsnummer";
                                fi2Rum.Owner = "Telsatra";
                                fi2Rum.Origin = "";
                                fi2SpaceIdList.Fi2NGIds.Add(fi2Rum);
                                Fi2NG.Fi2NGClasses.Fi2NGId fi2RumGUID = new Fi2NG.Fi2NGClasses.Fi2NGId();
                                fi2RumGUID.Id = roomitem.Fi2Itemid;
                                fi2RumGUID.Usage = "GUID";
                                fi2RumGUID.Owner = "Telsatra";
                                fi2RumGUID.Origin = "";
                                fi2SpaceIdList.Fi2NGIds.Add(fi2RumGUID);
                                fi2Space.Fi2NGSpaceIdList = fi2SpaceIdList;

                                Fi2NG.Fi2NGClasses.Fi2NGSysIdList fi2SpaceSysIdList = new Fi2NG.Fi2NGClasses.Fi2NGSysIdList();
                                Fi2NG.Fi2NGClasses.Fi2NGId fi2RumSysId = new Fi2NG.Fi2NGClasses.Fi2NGId();
                                fi2RumSysId.Id = roomitem.Fi2Space_sysids;
                                fi2RumSysId.Usage = "Systemid";
                                fi2RumSysId.Owner = "Telsatra";
                                fi2RumSysId.Origin = "";
                                fi2SpaceSysIdList.Fi2NGSysIds.Add(fi2RumSysId);
                                fi2Space.Fi2NG_SysIdList = fi2SpaceSysIdList;

                                // All areas are exported, SYMBOL included. Each takes its code
                                // from the name of its AreaNames value and its value rounded to
                                // two places in invariant text, so 7.8912 becomes 7.89.
                                foreach (CQFi2Appareaitem appArea in roomitem.Areas)
                                {
                                    Fi2NG.Fi2NGClasses.Fi2NGSpaceArea spaceArea = new Fi2NG.Fi2NGClasses.Fi2NGSpaceArea();
                                    spaceArea.Fi2NGAreaCode = appArea.AreaName.ToString();

                                    Fi2NG.Fi2NGClasses.Fi2NGSpaceAreaValue spaceAreaValue = new Fi2NG.Fi2NGClasses.Fi2NGSpaceAreaValue();
                                    spaceAreaValue.Unit = "KVM";
                                    spaceAreaValue.Value = Math.Round(appArea.AreaValue, 2).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                    spaceArea.Fi2NGSpaceAreaValue = spaceAreaValue;

                                    Fi2NG.Fi2NGClasses.Fi2NGSpaceAreaShape shape = new Fi2NG.Fi2NGClasses.Fi2NGSpaceAreaShape();
                                    List<Fi2NG.Fi2NGClasses.Fi2NGPolygon> polygons = new List<Fi2NG.Fi2NGClasses.Fi2NGPolygon>();
                                    Fi2NG.Fi2NGClasses.Fi2NGPolygon polygon = new Fi2NG.Fi2NGClasses.Fi2NGPolygon();
                                    // Only GeomDefs[0] is used, and an empty list throws.
                                    // Coordinates are rounded to four places and written with
                                    // invariant culture, for example 1.23456 becomes "1.2346".
                                    foreach (CQFi2Points point in appArea.GeomDefs[0].OuterCurve)
                                    {
                                        Fi2NG.Fi2NGClasses.Fi2NGVertex vertex = new Fi2NG.Fi2NGClasses.Fi2NGVertex();
                                        vertex.X = Math.Round(point.X, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                        vertex.Y = Math.Round(point.Y, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                        vertex.Z = Math.Round(point.Z, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                        vertex.Bulge = "0";
                                        vertex.Unit = "";
                                        polygon.Fi2NGVertices.Add(vertex);
                                    }
                                    polygons.Add(polygon);

                                    // innerPolygon is always created, but it stays out of the
                                    // shape unless it receives interferences.
                                    Fi2NG.Fi2NGClasses.Fi2NGPolygon innerPolygon = new Fi2NG.Fi2NGClasses.Fi2NGPolygon();
                                    if (appArea.GeomDefs[0].InnerCurves.Count > 0)
                                    {
                                        List<Fi2NG.Fi2NGClasses.Fi2NGPolygon> interferences = new List<Fi2NG.Fi2NGClasses.Fi2NGPolygon>();
                                        foreach (List<CQFi2Points> innerCurve in appArea.GeomDefs[0].InnerCurves)
                                        {
                                            // Each inner curve becomes its own interference
                                            // polygon, and all of them sit inside the single
                                            // second polygon.
                                            Fi2NG.Fi2NGClasses.Fi2NGPolygon inter = new Fi2NG.Fi2NGClasses.Fi2NGPolygon();
                                            foreach (CQFi2Points point in innerCurve)
                                            {
                                                Fi2NG.Fi2NGClasses.Fi2NGVertex vertex2 = new Fi2NG.Fi2NGClasses.Fi2NGVertex();
                                                vertex2.X = Math.Round(point.X, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                                vertex2.Y = Math.Round(point.Y, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                                vertex2.Z = Math.Round(point.Z, 4).ToString(System.Globalization.CultureInfo.InvariantCulture);
                                                vertex2.Bulge = "0";
                                                vertex2.Unit = "";
                                                inter.Fi2NGVertices.Add(vertex2);
                                            }
                                            interferences.Add(inter);
                                        }
                                        innerPolygon.Fi2NGInterferences = interferences;
                                    }
                                    // The hole polygon is added only when there are inner curves,
                                    // so a plain area has exactly one polygon.
                                    if (innerPolygon.Fi2NGInterferences != null && innerPolygon.Fi2NGInterferences.Count > 0)
                                    {
                                        polygons.Add(innerPolygon);
                                    }
                                    shape.Fi2NGPolygons = polygons;
                                    spaceArea.Fi2NGSpaceAreaShape = shape;
                                    fi2Space.Fi2NGSpaceAreas.Add(spaceArea);
                                }

                                // Same rule as above: the space list is created on first use.
                                if (message.Fi2NGMessageData.Fi2NGDataList.Fi2NGSpaceList == null)
                                {
                                    message.Fi2NGMessageData.Fi2NGDataList.Fi2NGSpaceList = new Fi2NG.Fi2NGClasses.Fi2NGSpaceList();
                                }
                                message.Fi2NGMessageData.Fi2NGDataList.Fi2NGSpaceList.Fi2NGSpaces.Add(fi2Space);
                            }
                        }
                    }
                }


                // The application area list holds a single document item, with a fixed id and the
                // given message id text.
                message.Fi2NGMessageData.Fi2NGAppAreaList = new Fi2NG.Fi2NGClasses.Fi2NGAppAreaList();

                // Unlike in the Fi2express writer, no Owner is set on this document item.
                Fi2NG.Fi2NGClasses.Fi2NGAppAreaItem document = new Fi2NG.Fi2NGClasses.Fi2NGAppAreaItem();
                document.Usage = "DOKUMENT";
                document.Id = "ID000001";
                document.Origin = "Telsatra AB";
                Fi2NG.Fi2NGClasses.Fi2NGAppAreaData appAreaData = new Fi2NG.Fi2NGClasses.Fi2NGAppAreaData();
                Fi2NG.Fi2NGClasses.Fi2NGFi2Document fi2Document = new Fi2NG.Fi2NGClasses.Fi2NGFi2Document();

                fi2Document.Fi2DocumentId = fi2xml_id_text;
                fi2Document.Fi2DocumentCode = "-";
                fi2Document.Fi2DocumentChangeCode = "-";
                // The title is a fixed string, and the code and change code are dashes. Only the
                // document id varies.
                fi2Document.Fi2DocumentTitle = "FI2NG by Telsatra Labs(Revit)";

                appAreaData.Fi2Document = fi2Document;
                document.AppAreaData = appAreaData;
                try
                {
                    // The item is attached inside the try, so a failure here is reported through
                    // the same dialog.
                    message.Fi2NGMessageData.Fi2NGAppAreaList.Fi2NGAppAreaItem = document;
                    // The default namespace given here applies to every type in the message that
                    // does not name its own namespace.
                    System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(Fi2NG.Fi2NGClasses.Fi2NGPropertyMessage), "http://www.fi2.se/schemas/1.3");
                    MemoryStream ms = new MemoryStream();
                    serializer.Serialize(ms, message);
                    // Rewinding is required, or the reader starts at the end and returns an empty
                    // string.
                    ms.Position = 0;
                    StreamReader sr = new StreamReader(ms);
                    string xmlText = sr.ReadToEnd();
                    sr.Close();
                    ms.Close();

                    using (FileStream fs = new FileStream(filepath, FileMode.Create))
                    {
                        using (TextWriter tw = new StreamWriter(fs))
                        {
                            tw.Write(xmlText);
                        }
                    }
                }
                catch (Exception ex)
                {
                    string message2 = "Could not write to file (" + filepath + ").\n\n";
                    message2 += ex.Message;
                    Autodesk.Revit.UI.TaskDialog.Show("Failure", message2 + "Error");
                    // The exception is shown and then rethrown, as in the Fi2express variant.
                    throw;
                }

            }
        }







        //new methods for fi2 1.22
        private void WriteFi2MessageData(
            string fI2DokumentversionKallfil, 
            string FI2DokumentversionSokvag, 
            string FI2DokumentversionArkiveringsdatum, 
            string FI2DokumentversionUtgivare)
        {
            // Same order as the older overload: the view list creates fi2messagedata, which the
            // data list below depends on.
            WriteFi2ViewList();
            WriteFi2DataList(
                fI2DokumentversionKallfil,
                FI2DokumentversionSokvag,
                FI2DokumentversionArkiveringsdatum,
                FI2DokumentversionUtgivare);
        }

        /// <summary>
        /// Builds a single fi2datalist with all properties, structures, floors and spaces in four
        /// flat lists, then an element list with the door entries. It then calls the apparea writer
        /// with every gathered area and a document id made from the first non-empty ids.
        /// </summary>
        private void WriteFi2DataList(
            string fI2DokumentversionKallfil,
            string FI2DokumentversionSokvag,
            string FI2DokumentversionArkiveringsdatum,
            string FI2DokumentversionUtgivare)
        {
            // Any exception here is shown in a dialog and rethrown, so the caller saves no
            // half-written document.
            try
            {
                // Structure, Floor and Room are holders pointed at the current item's list, and
                // RoomForSymbol collects areas across the whole message.
                CQFi2Structure Structure = creator.Createstructure();
                CQFi2Floor Floor = creator.CreateFloor();
                CQFi2Space Room = creator.CreateRoom();
                CQFi2Appareaitem Area = creator.CreateArea();
                CQFi2Elementcomponent ElementComponent = creator.CreateGeomDef();
                CQFi2Space RoomForSymbol = creator.CreateRoom();

                currentElement = xmlDoc.Descendants("fi2messagedata").Last();
                // All four lists are created up front. Properties, structures, floors and spaces
                // are later appended to the last list of each kind.
                currentElement.Add(
            new XElement("fi2datalist",
            new XElement("fi2propertylist"),
            new XElement("fi2structurelist"),
            new XElement("fi2floorlist"),
            new XElement("fi2spacelist")));

                // These start empty. The checks below fill each one at most once, unless the first
                // value seen is itself empty.
                string Fi2prop_sysids = "";
                string Fi2struct_sysids = "";
                string Fi2spsys_sysids = "";

                // Properties are visited in list order, and their structures, floors and rooms are
                // written depth first, so the flat lists keep the tree's relative order.
                foreach (CQFi2Property property in creator.lstPropertylist.Property)
                {
                    string Owner = string.Empty;
                    if (!string.IsNullOrEmpty(property.Owner))
                    {
                        Owner = property.Owner;
                    }

                    // This layout has one fi2propertylist, so every property lands in it.
                    currentElement = xmlDoc.Descendants("fi2propertylist").Last();
                    currentElement.Add(
                        new XElement("fi2property", new XAttribute("id", property.Fi2Itemid),
                        new XElement("fi2prop_ids", new XElement("fi2_id", new XAttribute("usage", property.Description), new XAttribute("owner", Owner), property.Fi2prop_sysids),
                        new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", Owner), property.Fi2prop_ids)),
                        new XElement("fi2prop_sysids", new XElement("fi2_sysid", property.Fi2prop_sysids, new XAttribute("usage", "Systemid"), new XAttribute("owner", Owner))
                        )));
                    // Only the first property with a non-empty id feeds the document id. A later
                    // property is used only while this value is still empty.
                    if (Fi2prop_sysids == "")
                    {
                        Fi2prop_sysids = property.Fi2prop_sysids;
                    }

                    foreach (CQFi2Structure structure in property.structures)
                    {
                        string propertyOwner = string.Empty;
                        if (!string.IsNullOrEmpty(property.Owner))
                        {
                            propertyOwner = property.Owner;
                        }
                        string structureOwner = string.Empty;
                        if (!string.IsNullOrEmpty(structure.Owner))
                        {
                            structureOwner = structure.Owner;
                        }

                        // All structures of all properties go into the one fi2structurelist.
                        currentElement = xmlDoc.Descendants("fi2structurelist").Last();
                        currentElement.Add(
                            new XElement("fi2structure",
                            new XAttribute("id", structure.Fi2Itemid),
                            new XElement("fi2struct_ids",
                            new XElement("fi2_id", new XAttribute("usage", structure.Description), new XAttribute("owner", structureOwner), structure.Fi2struct_sysids),
                            new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", structureOwner), structure.Fi2struct_ids)),
                            new XElement("fi2struct_sysids", new XElement("fi2_sysid",
                            structure.Fi2struct_sysids, new XAttribute("usage", "Systemid"), new XAttribute("owner", propertyOwner)))));
                        
                        // Structure.Floors shares the current structure's list, so the floor loop
                        // covers exactly this structure.
                        Structure.Floors = structure.Floors;

                        if (Fi2struct_sysids == "")
                        {
                            Fi2struct_sysids = structure.Fi2struct_sysids;
                        }

                        foreach (CQFi2Floor floor in Structure.Floors)
                        {
                            // All floors go into the one fi2floorlist, in the order they are
                            // visited.
                            currentElement = xmlDoc.Descendants("fi2floorlist").Last();
                            // This is the same square-foot to square-metre factor. For example,
                            // 500 × 0.09290304 = 46.45.
                            double meterFactor = Math.Pow(0.3048, 2);

                            // Unlike in the older layout, floors carry an Atemp value, computed
                            // from Fi2Atemp and rounded to two places. The system id takes the
                            // property owner and the value Fi2spsys_ids.
                            currentElement.Add(
                                new XElement("fi2floor", new XAttribute("id", floor.Fi2Itemid),
                                new XElement("fi2spsys_ids", new XElement("fi2_id", new XAttribute("usage", floor.Description), new XAttribute("owner", floor.Owner), floor.Fi2spsys_ids),
                                new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", floor.Owner), floor.Fi2spsys_sysids)),
                                new XElement("fi2spsys_sysids", new XElement("fi2_sysid", new XAttribute("usage", "Systemid"), new XAttribute("owner", Owner), floor.Fi2spsys_ids)),
                                new XElement("fi2spsys_class", new XElement("fi2class_code", floor.Fi2spsys_Class)),
                                new XElement("fi2spsys_value", new XElement("fi2value_code", "Atemp"),
                                new XElement("fi2value_value", new XAttribute("unit", "KVM"), Math.Round(((floor.Fi2Atemp) * meterFactor), 2))) //square meter
                                ));
                            // Floor.Rooms shares the current floor's list, so the room loop covers
                            // exactly this floor.
                            Floor.Rooms = floor.Rooms;

                            // The floor part of the document id takes Fi2spsys_ids, not
                            // Fi2spsys_sysids.
                            if (Fi2spsys_sysids == "")
                            {
                                Fi2spsys_sysids = floor.Fi2spsys_ids;
                            }

                            foreach (CQFi2Space room in Floor.Rooms)
                            {
                                // The single fi2spacelist receives every space in the message.
                                currentElement = xmlDoc.Descendants("fi2spacelist").Last();
                                // This layout adds a Department value, taken from
                                // FI2Space_Department, between the name and usage elements.
                                currentElement.Add(
                                    new XElement("fi2space", new XAttribute("id", room.Fi2Space_ids),
                                    new XElement("fi2space_ids",
                                    new XElement("fi2_id", new XAttribute("usage", room.Fi2Description), new XAttribute("owner", room.Owner), room.Fi2Space_sysids),
                                    new XElement("fi2_id", new XAttribute("usage", "GUID"), new XAttribute("owner", Owner), room.Fi2Itemid)),
                                    new XElement("fi2space_sysids", new XElement("fi2_sysid", new XAttribute("usage", "Systemid"), new XAttribute("owner", Owner), room.Fi2Space_sysids)),
                                    new XElement("fi2space_class", new XElement("fi2class_code", room.Fi2Space_Class)),
                                    new XElement("fi2space_name", room.Fi2Space_name),
                                    new XElement("fi2space_value", new XElement("fi2value_code", "Department"), new XElement("fi2value_value", room.FI2Space_Department)),
                                    new XElement("fi2space_usage", new XElement("fi2class_code", room.Fi2Space_Function)),
                                    new XElement("fi2space_status", new XElement("fi2class_code", room.Fi2Space_Status))

                                    )); 
                                
                                Room.Areas = room.Areas;
                                // Areas from all properties, structures and floors pile up here.
                                // They are written once, after the data list is complete.
                                RoomForSymbol.Areas.AddRange(room.Areas);

                                foreach (CQFi2Appareaitem area in Room.Areas)
                                {
                                    // The last fi2space is the one just written, so the areas
                                    // attach to the current room.
                                    currentElement = xmlDoc.Descendants("fi2space").Last();

                                    // SYMBOL areas are kept out of fi2space_area. They still reach
                                    // the apparea list through RoomForSymbol.
                                    if (area.AreaName != CQFi2Appareaitem.AreaNames.SYMBOL) //updated 220628
                                    {
                                        // The area is rounded to two places, so 7.8912 becomes
                                        // 7.89.
                                        currentElement.Add(
                                        new XElement("fi2space_area",
                                        new XElement("fi2area_code", area.AreaName),
                                        new XElement("fi2area_value", new XAttribute("unit", "KVM"),
                                        Math.Round(area.AreaValue, 2))));
                                    }
                                    
                                    Area.GeomDefs = area.GeomDefs;
                                }
                            }

                        }
                    }
                }
                //Add new Element Slot
                currentElement = xmlDoc.Descendants("fi2datalist").Last();
                // The element list is added after the four data lists, as the last child of the
                // data list.
                currentElement.Add(
            new XElement("fi2elementlist"));
                //Add new Element
                currentElement = xmlDoc.Descendants("fi2elementlist").Last();
                // Exactly one fi2element is created, whether or not any door entries exist.
                currentElement.Add(new XElement("fi2element"));

                currentElement = xmlDoc.Descendants("fi2element").Last();
                // Only the door entries are written into this single fi2element. Every door
                // contributes its id and class children to the same element.
                if (doorProp != null)
                {
                    // Doors are visited in the dictionary's enumeration order. Each adds its id
                    // and class children, so two doors with one id row each give two
                    // fi2element_ids under the same element.
                    foreach (KeyValuePair<int, List<List<string>>> entry in doorProp)
                    {
                        createFi2Element(currentElement, entry.Value);
                    }
                }

                // The document id joins the first non-empty property, structure and floor ids. For
                // example, "A1", "B2" and "03" give "ID_A1_B2_03". Any part still empty leaves an
                // adjacent pair of underscores.
                string FI2DokumentID = "ID_" + Fi2prop_sysids + "_" + Fi2struct_sysids + "_" + Fi2spsys_sysids;
                
                // The areas from every room of every property go to a single apparea list, after
                // the data list is complete.
                WriteFi2AppareaList(
                    RoomForSymbol.Areas, 
                    fI2DokumentversionKallfil, 
                    FI2DokumentversionSokvag, 
                    FI2DokumentversionArkiveringsdatum, 
                    FI2DokumentversionUtgivare,                    
                    FI2DokumentID);
            }
            catch (Exception ex)
            {
                // Exceptions from the apparea writer reach this catch after that writer has shown
                // its own dialog and rethrown, so they are shown twice.
                Autodesk.Revit.UI.TaskDialog.Show("R", ex.Message + "\nError");
                throw;
            }

        }

        /// <summary>
        /// Appends to the element passed in, which hides the field of the same name, so the field
        /// is not changed. Each row is read by position into five named columns, and only the value
        /// column is written out.
        /// </summary>
        private void createFi2Element(XElement currentElement, List<List<string>> rows)
        {
            DataTable dt = new DataTable();
            // The column order matches the row positions: 0 object, 1 property, 2 parameter value,
            // 3 target tag, 4 Revit object.
            dt.Columns.Add("FI2Object", typeof(string));
            dt.Columns.Add("FI2Property", typeof(string));
            dt.Columns.Add("RevitParameterValue", typeof(string));
            dt.Columns.Add("SysID", typeof(string));
            dt.Columns.Add("RevitObject", typeof(string));

            foreach (var item in rows)
            {
                // Rows with fewer than five entries are dropped. Extra entries beyond the fifth
                // are ignored.
                if (item.Count >= 5)
                {
                    dt.Rows.Add(item[0], item[1], item[2], item[3], item[4]);
                }
            }
            
            // The SysID column names the target tag. Only rows marked fi2element_ids or
            // fi2element_class produce output, and in that order: all ids first, then all classes.
            var idRows = dt.AsEnumerable().Where(r => r.Field<string>("SysID") == "fi2element_ids");
            var classRows = dt.AsEnumerable().Where(r => r.Field<string>("SysID") == "fi2element_class");

            // Each id row gets its own fi2element_ids wrapper with one fi2_id, so three id rows
            // produce three wrappers.
            foreach (var row in idRows)
            {
                currentElement.Add(
                new XElement("fi2element_ids",
                new XElement("fi2_id", row.Field<string>("RevitParameterValue"))));
            }
            // Class rows follow the same rule of one wrapper per row, and all of them come after
            // every id row.
            foreach (var row in classRows)
            {
                currentElement.Add(
                new XElement("fi2element_class",
                new XElement("fi2class_code", row.Field<string>("RevitParameterValue"))));
            }
        }

        /// <summary>
        /// 1.22 application area list. It adds a new fi2apparealist under fi2messagedata, then a
        /// document item filled from the arguments and this object's date, then one geometry item
        /// per geometry definition of each area, with outer curves before inner ones.
        /// </summary>
        private void WriteFi2AppareaList(List<CQFi2Appareaitem> areas, 
            string fI2DokumentversionKallfil, 
            string FI2DokumentversionSokvag, 
            string FI2DokumentversionArkiveringsdatum, 
            string FI2DokumentversionUtgivare,
            string FI2DokumentID)
        {
            // Errors here are reported and rethrown in the same way, so no file is saved with a
            // partial apparea list.
            try
            {
                // Each call adds a new fi2apparealist. The 1.22 data list calls this once, so the
                // message has one.
                currentElement = xmlDoc.Descendants("fi2messagedata").Last();
                currentElement.Add(new XElement("fi2apparealist"));
                currentElement = xmlDoc.Descendants("fi2apparealist").Last();


                // The document item always has the id ID000001. The author and publisher fields
                // both take the publisher argument, and both date fields take this object's date.
                currentElement.Add(new XElement("fi2appareaitem",
                new XAttribute("id", "ID000001"),
                new XAttribute("usage", "DOKUMENT"),
                new XAttribute("owner", "Telsatra AB"),
                new XElement("fi2apparea_data",
                new XElement(xmlns1 + "FI2DOKUMENT",
                new XAttribute(XNamespace.Xmlns + "fib", xmlns1), new XAttribute("xmlns", xmlns), new XAttribute(XNamespace.Xmlns + "fif", xmlns2), new XAttribute(XNamespace.Xmlns + "ifc", xmlns3), new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
                new XElement(xmlns1 + "FI2DokumentID", FI2DokumentID),
                new XElement(xmlns1 + "FI2DokumentBeteckning", "bet"),
                new XElement(xmlns1 + "FI2DokumentAndringsbeteckning", "rings"),
                new XElement(xmlns1 + "FI2DokumentTitel", "Title")),
                new XElement(xmlns1 + "FI2DOKUMENTVERSION",
                new XAttribute(XNamespace.Xmlns + "fib", xmlns1), new XAttribute("xmlns", xmlns), new XAttribute(XNamespace.Xmlns + "fif", xmlns2), new XAttribute(XNamespace.Xmlns + "ifc", xmlns3), new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
                new XElement(xmlns1 + "FI2DokumentversionID"),
                new XElement(xmlns1 + "FI2DokumentversionForfattare", FI2DokumentversionUtgivare),
                new XElement(xmlns1 + "FI2DokumentversionUpprattaddatum", date),
                new XElement(xmlns1 + "FI2DokumentversionKallfil", fI2DokumentversionKallfil),
                new XElement(xmlns1 + "FI2DokumentversionSokvag", FI2DokumentversionSokvag),
                new XElement(xmlns1 + "FI2DokumentversionArkiveringsdatum", date),
                new XElement(xmlns1 + "FI2DokumentversionUtgivare", FI2DokumentversionUtgivare),
                new XElement(xmlns1 + "FI2DokumentversionSammanfattning", "Title"),
                new XElement(xmlns1 + "FI2DokumentversionUtgivarorganisation", "Title")))));

                // An area with an empty GeomDefs list adds no item.
                foreach (CQFi2Appareaitem area in areas)
                {
                    foreach (CQFi2Elementcomponent ElementComponent in area.GeomDefs)
                    {
                        currentElement = xmlDoc.Descendants("fi2apparealist").Last();
                        // ProductRepresentation takes area.Fi2Itemid here, not the geometry
                        // definition's id. The ExtrudedAreaSolid id is the area's number plus one.
                        // Fi2Itemid must be two characters followed by digits, so ID000041 gives
                        // 41 + 1 = 42, formatted as ID000042; any other form makes int.Parse
                        // throw.
                        currentElement.Add(
                            new XElement("fi2appareaitem", new XAttribute("id", area.Fi2Itemid),
                            new XAttribute("usage", area.AreaName),
                            new XAttribute("owner", area.Owner),
                            new XElement("fi2apparea_data",
                            new XElement(xmlns3 + "ProductRepresentation",
                            new XAttribute("id", area.Fi2Itemid),
                            new XAttribute(XNamespace.Xmlns + "fib", xmlns1),
                            new XAttribute("xmlns", xmlns),
                            new XAttribute(XNamespace.Xmlns + "fif", xmlns2),
                            new XAttribute(XNamespace.Xmlns + "ifc", xmlns3),
                            new XAttribute(XNamespace.Xmlns + "xsi", xmlns5),
                            new XElement(xmlns3 + "representations", new XElement(xmlns3 + "Representation",
                            new XElement(xmlns3 + "contextOfItems", new XElement(xmlns3 + "RepresentationContext")),
                            new XElement(xmlns3 + "representationIdentifier", "IAI"),
                            new XElement(xmlns3 + "representationType", "SweptSolid"),
                            new XElement(xmlns3 + "Items", new XElement(xmlns3 + "ExtrudedAreaSolid",
                            new XAttribute("id", (int.Parse(area.Fi2Itemid.Substring(2)) + 1).ToString("ID000000")),
                            new XElement(xmlns3 + "SweptArea", new XElement(xmlns3 + "ArbitraryClosedProfileDef",
                            new XElement(xmlns3 + "profileType", "area")))))))))));

                        // The outer curve goes first here. An area with no outer points gets no
                        // outerCurve element at all.
                        if (ElementComponent.OuterCurve.Count != 0)
                        {
                            // The outerCurve element goes in first, so any inner curves that
                            // follow come after it within the profile.
                            currentElement = xmlDoc.Descendants(xmlns3 + "ArbitraryClosedProfileDef").Last();
                            currentElement.Add(new XElement(xmlns3 + "outerCurve",
                                new XElement(xmlns3 + "Polyline", new XElement(xmlns3 + "points"))));

                            foreach (CQFi2Points point in ElementComponent.OuterCurve)
                            {
                                // double.ToString() follows the current culture, and a Swedish
                                // culture writes a decimal comma. The comma is swapped for a dot.
                                // For example, "12,35 4,5 0" becomes "12.35 4.5 0". The spaces
                                // between coordinates are not affected, because the default format
                                // adds no group separators.
                                string XYZ = Math.Round(point.X, 2).ToString() + " " + Math.Round(point.Y, 2).ToString() + " " + Math.Round(point.Z, 2).ToString();
                                if (XYZ.Contains(","))
                                {
                                    StringBuilder replaced = new StringBuilder();
                                    replaced.Append(XYZ);
                                    replaced.Replace(',', '.');
                                    XYZ = replaced.ToString();
                                }

                                // The last points element is the one inside the outerCurve just
                                // added.
                                currentElement = xmlDoc.Descendants(xmlns3 + "points").Last();
                                currentElement.Add(new XElement(xmlns3 + "CartesianPoint",
                                    new XElement(xmlns3 + "coordinates", XYZ)));
                            }
                        }
                        // The innerCurves container is added only when at least one inner curve
                        // exists. Each curve becomes its own Polyline.
                        if (ElementComponent.InnerCurves.Count != 0)
                        {
                            // This is added after outerCurve, so at this point it is the last
                            // child of the profile.
                            currentElement = xmlDoc.Descendants(xmlns3 + "ArbitraryClosedProfileDef").Last();
                            currentElement.Add(new XElement(xmlns3 + "innerCurves"));
                            foreach (List<CQFi2Points> item in ElementComponent.InnerCurves)
                            {
                                currentElement = xmlDoc.Descendants(xmlns3 + "innerCurves").Last();
                                // Each inner curve gets its own Polyline with a new points
                                // element, which the point loop then targets as the last one.
                                currentElement.Add(new XElement(xmlns3 + "Polyline", new XElement(xmlns3 + "points")));

                                foreach (CQFi2Points point in item)
                                {
                                   // This is the same culture-dependent formatting and
                                   // comma-to-dot swap as for the outer curve.
                                   string XYZ = Math.Round(point.X, 2).ToString() + " " + Math.Round(point.Y, 2).ToString() + " " + Math.Round(point.Z, 2).ToString();
                                    if (XYZ.Contains(","))
                                    {
                                        StringBuilder replaced = new StringBuilder();
                                        replaced.Append(XYZ);
                                        replaced.Replace(',', '.');
                                        XYZ = replaced.ToString(); 
                                    }
                                        currentElement = xmlDoc.Descendants(xmlns3 + "points").Last();
                                    currentElement.Add(new XElement(xmlns3 + "CartesianPoint",
                                        new XElement(xmlns3 + "coordinates", XYZ)));
                                }
                            }
                        }
                        // This runs after both curve blocks, so placement, direction and depth
                        // follow the swept area.
                        AppendDefaultElemetns();
                    }
                }
            }
            catch (Exception ex)
            {
                Autodesk.Revit.UI.TaskDialog.Show("R", ex.Message + "\nError");
                throw;
            }

        }





    }

}
