/*
 * Exports the example model's rooms to Fi2 XML in each format and checks the files that result. It
 * checks the per-level file names, the property, building, floor and space entries, the area
 * values and the outline rings with their holes and orientation. Export calls the exporter
 * directly on the rooms that have previews and captures what it prints. Outline reads a ring back
 * either from the 1.22 geometry or from the vertex layout of the other formats. A last test builds
 * a property list by hand and writes it under a decimal-comma culture.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Fi2NG.Model;
using Fi2NG.Model.Classes;
using Xunit;
using static Fi2NG.Model.Classes.ExportOptions;

namespace AddIns.Tests
{
    [Collection("Console")]
    public class Fi2XmlExportTests
    {
        /// <summary>
        /// Exports the example model's rooms with previews (listed by Fi2NG_Model), as ExportToFi2Xml
        /// does once levels are picked, into "out" beside the model; gives the result and what it
        /// printed.
        /// </summary>
        static bool Export(ExportFormat format, out string folder, out string printed, ExportOrientation orientation = ExportOrientation.Internal)
        {
            // Open resets the settings and the mapping, so each export starts from the same
            // example model.
            var model = Fi2NGModelTests.Open("fi2-example.json");
            var doc = ConfigurationManager.doc;
            folder = Path.Combine(Path.GetDirectoryName(doc.PathName), "out");
            var levels = new FilteredElementCollector(doc).OfClass(typeof(Level)).Cast<Level>().ToList();
            // The console is redirected to capture the dialogs printed during the export, and it
            // is restored in finally even if the export throws.
            var console = Console.Out;
            var output = new StringWriter();
            Console.SetOut(output);
            try
            {
                // Only rooms with at least one preview region are passed to the exporter.
                return Export2Fi2XML.ExportRooms2Fi2XML_NG(doc, levels, folder, model.fi2rooms.Where(r => r.Previews > 0).ToList(),
                    "New Construction", format, "NVFi2Atemp", orientation);
            }
            finally
            {
                Console.SetOut(console);
                // Set in finally, so printed holds the output even when the export returns false.
                printed = output.ToString();
            }
        }

        /// <summary>
        /// Matching on the local name makes the lookup work whatever namespace a format uses, and
        /// the results keep document order.
        /// </summary>
        static XElement[] Named(XContainer x, string name) => x.Descendants().Where(e => e.Name.LocalName == name).ToArray();

        /// <summary>
        /// The outer ring and the hole rings of the first room's area outline, each point as "x y z".
        /// </summary>
        static (string[] outer, string[][] holes) Outline(XDocument xml, string code, ExportFormat format)
        {
            // Version 1.22 keeps each point as the text of a coordinates element. The other
            // formats keep x, y and z as attributes of fi2vertex children, which are joined here
            // into the same "x y z" form.
            string[] Points(XElement ring) => format == ExportFormat.Fi2XMLv122
                ? Named(ring, "coordinates").Select(c => c.Value).ToArray()
                : ring.Elements().Where(v => v.Name.LocalName == "fi2vertex").Select(v => (string)v.Attribute("x") + " " + (string)v.Attribute("y") + " " + (string)v.Attribute("z")).ToArray();
            if (format == ExportFormat.Fi2XMLv122)
            {
                // In 1.22 the area type is the usage attribute of an fi2appareaitem. Its single
                // outerCurve is the outer ring, and each child of innerCurves is one hole.
                var item = Named(xml, "fi2appareaitem").First(i => (string)i.Attribute("usage") == code);
                return (Points(Named(item, "outerCurve").Single()), Named(item, "innerCurves").SelectMany(c => c.Elements()).Select(Points).ToArray());
            }
            // In the other formats the area is the first fi2space_area whose first code matches.
            // Its first fi2polygon is the outer ring, and each fi2interference is a hole.
            var area = Named(xml, "fi2space_area").First(a => Named(a, "fi2area_code")[0].Value == code);
            return (Points(Named(area, "fi2polygon")[0]), Named(area, "fi2interference").Select(Points).ToArray());
        }

        [Theory]
        [InlineData(ExportFormat.Fi2XMLv122)]
        [InlineData(ExportFormat.Fi2XMLv131Telsatra)]
        public void Export_WritesALevelsRoomsWithIdentity_WithTheirAreasAndPreviewOutlines(ExportFormat format)
        {
            Assert.True(Export(format, out string folder, out _));
            // One file is written per level, named after the model file, the level and the phase.
            Assert.Equal(new[] { "Project Level 1 New Construction.xml", "Project Level 2 New Construction.xml" },
                Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(n => n));

            var level1 = XDocument.Load(Path.Combine(folder, "Project Level 1 New Construction.xml"));
            Assert.Single(Named(level1, "fi2property"));
            Assert.Contains(Named(level1, "fi2floor")[0].Descendants(), e => e.Value == "92.9");
            // Store (102) has no property, building or plan GUID: only Office (building A) and
            // Lab (building B) are written.
            Assert.Equal(new[] { "Office", "Lab" }, Named(level1, "fi2space_name").Select(n => n.Value));
            // These are the first space's areas in document order, and NTA is written as 0.
            Assert.Equal(new[] { "BRA 15.51", "BTA 18.58", "NTA 0" },
                Named(Named(level1, "fi2space")[0], "fi2space_area").Select(a => Named(a, "fi2area_code")[0].Value + " " + Named(a, "fi2area_value")[0].Value));
            // The view list holds each building with its own floor and space, as the data list.
            Assert.Equal(2, Named(level1, "fi2structureitem").Count(s => Named(s, "fi2flooritem").Length == 1 && Named(s, "fi2spaceitem").Length == 1));
            // The ids of the data elements and of their view items must match one for one, in the
            // same order.
            foreach (var (data, view) in new[] { ("fi2structure", "fi2structureid"), ("fi2floor", "fi2floorid"), ("fi2space", "fi2spaceid") })
                Assert.Equal(Named(level1, data).Select(e => (string)e.Attribute("id")), Named(level1, view).Select(e => Named(e, "fi2itemid")[0].Value));

            var bta = Outline(level1, "BTA", format);
            // The BTA ring has no holes, and its corners span 6096 by 3048.
            Assert.Equal(new[] { "0 0 0", "6096 0 0", "6096 3048 0", "0 3048 0" }, bta.outer);
            Assert.Empty(bta.holes);
            // The region lists its hole first: the largest loop is the outer ring.
            var bra = Outline(level1, "BRA", format);
            // BRA's outer ring lies 152.4 inside the BTA ring on every side, and its hole is a
            // square 609.6 wide.
            Assert.Equal(new[] { "152.4 152.4 0", "5943.6 152.4 0", "5943.6 2895.6 0", "152.4 2895.6 0" }, bra.outer);
            Assert.Equal(new[] { "609.6 609.6 0", "1219.2 609.6 0", "1219.2 1219.2 0", "609.6 1219.2 0" }, bra.holes.Single());

            var level2 = XDocument.Load(Path.Combine(folder, "Project Level 2 New Construction.xml"));
            Assert.Contains(Named(level2, "fi2floor").Single().Descendants(), e => e.Value == "46.45");
            Assert.Equal("Meeting", Named(Named(level2, "fi2space").Single(), "fi2space_name").Single().Value);
            // Level 2's points carry z 3048, where Level 1's carry 0.
            Assert.Equal("0 0 3048", Outline(level2, "NTA", format).outer[0]);
        }

        /// <summary>
        /// True north is 90° from project north; Level 2's plan is turned by -90°.
        /// </summary>
        [Theory]
        [InlineData(ExportOrientation.ProjectNorth, "0 -3048 3048")]
        [InlineData(ExportOrientation.ByRegionView, "0 3048 3048")]
        public void Export_TurnsTheOutlinesForTheOrientation(ExportOrientation orientation, string corner)
        {
            // The export's result isn't checked here, only the turned second corner of Level 2's
            // NTA ring.
            Export(ExportFormat.Fi2XMLv131Telsatra, out string folder, out _, orientation);
            var level2 = XDocument.Load(Path.Combine(folder, "Project Level 2 New Construction.xml"));
            Assert.Equal(corner, Outline(level2, "NTA", ExportFormat.Fi2XMLv131Telsatra).outer[1]);
        }

        [Fact]
        public void Export_v131_ThroughThePropertymessage_EndsAtTheLicenceRefusal()
        {
            // The v1.31 export stops at the licence dialog: it returns false, the captured output
            // starts with the dialog's title and no file is written.
            Assert.False(Export(ExportFormat.Fi2XMLv131, out string folder, out string printed));
            Assert.StartsWith("TaskDialog \"R 367\": ", printed);
            Assert.Contains("licens", printed);
            Assert.Empty(Directory.GetFiles(folder));
        }

        /// <summary>
        /// The 1.22 writers on a hand-built list under a decimal-comma culture: property P1 with two
        /// buildings, P2 (no owner) whose room has a symbol area and then a BRA area.
        /// </summary>
        [Fact]
        public void WriteXML_WritesEveryPropertyBuildingFloorAndRoomOnce_InTheSchemaNamespace()
        {
            var creator = new BeltaRen.CQFi2Xml.CQFi2Creator { Propertyviewitem = "fi2propertyview_006" };
            var list = creator.lstPropertylist = creator.CreatePropertyList();
            foreach (var (p, rooms) in new[] { ("P1", new[] { "1", "2" }), ("P2", new[] { "3" }) })
            {
                var property = creator.CreateProperty(list);
                property.Fi2Itemid = p;
                property.Owner = p == "P1" ? "T" : null;
                foreach (var r in rooms)
                {
                    // Each room gets its own structure and floor, so the S, F and R ids share the
                    // room's number.
                    var structure = creator.Createstructure(property);
                    var floor = creator.CreateFloor(structure);
                    var room = creator.CreateRoom(floor);
                    (structure.Fi2Itemid, floor.Fi2Itemid, room.Fi2Space_ids) = ("S" + r, "F" + r, "R" + r);
                    structure.Description = floor.Description = floor.Owner = room.Fi2Description = room.Owner = "T";
                    foreach (var name in p == "P2" ? new[] { BeltaRen.CQFi2Xml.CQFi2Appareaitem.AreaNames.SYMBOL, BeltaRen.CQFi2Xml.CQFi2Appareaitem.AreaNames.BRA } : new BeltaRen.CQFi2Xml.CQFi2Appareaitem.AreaNames[0])
                    {
                        var area = creator.CreateArea(room);
                        (area.AreaName, area.Fi2Itemid, area.Owner) = (name, "ID00001" + (int)name, "T");
                        area.GeomDefs.Add(new BeltaRen.CQFi2Xml.CQFi2Elementcomponent { Fi2Itemid = "G", OuterCurve = { new BeltaRen.CQFi2Xml.CQFi2Points(1.5, 2, 0) } });
                    }
                }
            }
            string file = Path.GetTempFileName(), file122 = Path.GetTempFileName();
            var culture = System.Globalization.CultureInfo.CurrentCulture;
            // sv-SE writes decimals with a comma, so finding "1.5 2 0" below shows that the writer
            // does not follow the current culture.
            System.Globalization.CultureInfo.CurrentCulture = new System.Globalization.CultureInfo("sv-SE");
            try
            {
                list.WriteXML(file);
                list.WriteXML_v122(file122, "a.tif", "dir", "2024-01-02 10:00", "x", null, null, null);
            }
            finally
            {
                // The culture is restored in finally, so a failing writer can't leave it changed
                // for later tests.
                System.Globalization.CultureInfo.CurrentCulture = culture;
            }

            var xml = XDocument.Load(file);
            // WriteXML uses the 1.22 schema namespace.
            Assert.Equal("http://www.fi2.se/schemas/1.22", xml.Root.Name.NamespaceName);
            Assert.Equal(new[] { "P1", "P2" }, Named(xml, "fi2property").Select(e => (string)e.Attribute("id")));
            Assert.Equal(new[] { "F1", "F2", "F3" }, Named(xml, "fi2floor").Select(e => (string)e.Attribute("id")));
            Assert.Equal(new[] { "R1", "R2", "R3" }, Named(xml, "fi2space").Select(e => (string)e.Attribute("id")));
            // The BRA reference stays with the room in the property view, after the symbol's own view.
            Assert.Equal("BRA", (string)Named(Named(xml, "fi2flooritem").Last(), "fi2itemappareaitem").Single().Attribute("usage"));
            Assert.Contains("1.5 2 0", Named(xml, "coordinates").Select(c => c.Value));
            // The v1.22 writer gives the same three spaces in the same order.
            Assert.Equal(new[] { "R1", "R2", "R3" }, Named(XDocument.Load(file122), "fi2space").Select(e => (string)e.Attribute("id")));
            File.Delete(file);
            File.Delete(file122);
        }
    }
}
