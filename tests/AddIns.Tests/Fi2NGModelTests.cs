/*
 * Tests Fi2NG_Model and its configuration and export-selection models against models loaded from
 * the Data folder through RevitHost. Each test starts with Open, which copies a model into its own
 * temp folder and resets the process-wide settings. The helpers P and Mapped then read
 * ConfigurationManager's static document and mappings, so they depend on the latest Open in the
 * same test. The tests drive the model through its room list, combos and button methods, then
 * check the parameters written to the elements and the model's own lists.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Fi2NG.Model;
using Fi2NG.Model.Classes;
using Fi2NG.ViewModel;
using Xunit;
using static Fi2NG.Model.Classes.ExportOptions;

namespace AddIns.Tests
{
    [Collection("Console")]
    public class Fi2NGModelTests
    {
        /// <summary>
        /// The path is resolved from the test assembly's base directory, where the Data files are
        /// looked up.
        /// </summary>
        static readonly string Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data");

        /// <summary>
        /// Fi2NG's model on a copy of a Data model file, with the parameter mapping saved beside it
        /// (unless not mapped) and the user settings cleared but for the location file.
        /// </summary>
        internal static Fi2NG_Model Open(string model = "fi2ng-model.json", bool mapped = true, string location = null)
        {
            // Each call makes a new GUID-named folder, so copies from different tests stay apart.
            string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fi2ng-" + Guid.NewGuid())).FullName;
            // The copy is always named Project.json, and the export tests rely on the "Project"
            // prefix in their output file names.
            File.Copy(Path.Combine(Data, model), Path.Combine(dir, "Project.json"));
            // Without the configuration file beside it, the model opens with no parameter mapping,
            // which the bare-model test needs.
            if (mapped) File.Copy(Path.Combine(Data, ConfigurationManager.Fi2NGConfigurationFileName), Path.Combine(dir, ConfigurationManager.Fi2NGConfigurationFileName));
            // Settings.Default is shared by the whole process, so every filter and previous pick
            // is cleared here and each test starts from the same state.
            var s = Fi2NG.Properties.Settings.Default;
            s.hide_not_visible = false;
            s.regexfilter = s.regexminusfilter = s.previous_property = s.previous_building = s.previous_plane = "";
            s.fi2xml_settings_file = location == null ? "" : Path.Combine(Data, location);
            return new Fi2NG_Model(RevitHost.Host.Open(Path.Combine(dir, "Project.json")));
        }

        /// <summary>
        /// Returns the first element of any kind in ConfigurationManager's document whose Name
        /// matches, and throws if there is none. If a room and a level had the same name, whichever
        /// the collector lists first would be used.
        /// </summary>
        static Parameter P(string element, string parameter) =>
            new FilteredElementCollector(ConfigurationManager.doc).First(e => e.Name == element).LookupParameter(parameter);

        /// <summary>
        /// The names are sorted so that assertions don't depend on the order in which the model
        /// lists its rooms.
        /// </summary>
        static string[] Listed(Fi2NG_Model m) => m.fi2rooms.Select(r => r.Name).OrderBy(n => n).ToArray();

        /// <summary>
        /// Throws if no standard parameter carries the tag. In the bare model, an unmapped tag
        /// reads as an empty name.
        /// </summary>
        static string Mapped(string tag) => ConfigurationManager.standardParameters.First(p => p.Tag == tag).ParameterName;

        [Fact]
        public void RoomList_HoldsPlacedRooms_FilteredByRegexLevelPhaseAndView()
        {
            var m = Open();
            // Only Office 101 starts out selected.
            Assert.Equal(new[] { "Office 101", "Office 102", "Office 104", "Office 201", "Storage 103" }, Listed(m));
            Assert.Equal(new[] { "Office 101" }, m.fi2rooms.Where(r => r.Selected).Select(r => r.Name));

            // Worked case: "office" matches all four offices whatever their case and drops Storage
            // 103. The minus pattern "10[12]" then removes Office 101 and 102, which leaves 104
            // and 201.
            ConfigurationManager.regExFilter = "office";
            ConfigurationManager.regExMinusFilter = "10[12]";
            // The filters are set directly on ConfigurationManager, and RefreshUI rebuilds
            // fi2rooms from them.
            m.RefreshUI();
            Assert.Equal(new[] { "Office 104", "Office 201" }, Listed(m));
            // An unfinished pattern hides nothing.
            ConfigurationManager.regExFilter = "[";
            ConfigurationManager.regExMinusFilter = "";
            m.RefreshUI();
            Assert.Equal(5, m.fi2rooms.Count);

            m.selectedlevelindex = m.combolevels.IndexOf(m.combolevels.First(c => c.Text == "Level 2"));
            m.RefreshUI();
            Assert.Equal(new[] { "Office 201" }, Listed(m));
            // Setting index 0 again lifts the level filter before the phase filter is tried, as
            // the phase result below shows.
            m.selectedlevelindex = 0;
            m.selectedphaseindex = m.combophases.IndexOf(m.combophases.First(c => c.Text == "Existing"));
            m.RefreshUI();
            Assert.Equal(new[] { "Office 104" }, Listed(m));
            m.selectedphaseindex = 0;
            // With this flag on, Office 104 and 201 drop out of the list.
            ConfigurationManager.hideNotVisible = true;
            m.RefreshUI();
            Assert.Equal(new[] { "Office 101", "Office 102", "Storage 103" }, Listed(m));
        }

        [Fact]
        public void AddGuidsToRooms_GivesSelectedRoomsWithoutOneANewGuid()
        {
            var m = Open();
            m.fi2rooms.First(r => r.Name == "Office 201").Selected = true;
            // Office 101 already holds "g1" and keeps it, while the newly selected Office 201 gets
            // a parsed GUID that is mirrored in the room list.
            m.AddGuidsToRooms();

            Assert.Equal("g1", P("Office 101", "CQFi2RoomGUID").AsString());
            Assert.True(Guid.TryParse(P("Office 201", "CQFi2RoomGUID").AsString(), out _));
            Assert.Equal(P("Office 201", "CQFi2RoomGUID").AsString(), m.fi2rooms.First(r => r.Name == "Office 201").GUID);
            // Office 104 is not selected, so it stays without a GUID.
            Assert.Null(P("Office 104", "CQFi2RoomGUID").AsString());
        }

        [Fact]
        public void AddXmlToRooms_WritesThePickedPropertyBuildingAndPlanToSelectedRoomsWithGuid()
        {
            var m = Open(location: "location.xml");
            var vm = new Fi2NG_ViewModel { Fi2NG_Model = m };
            // The view model listens to the model and raises its own PropertyChanged events, which
            // are collected in raised.
            m.PropertyChanged += vm.Model_PropertyChanged;
            var raised = new List<string>();
            vm.PropertyChanged += (s, e) => raised.Add(e.PropertyName);
            Assert.Equal(new[] { "Plan 1", "Plan 2" }, m.comboplanes.Select(c => c.Text));
            m.UpdateXmlCombos(false, false, true);
            // The view model passes the combo change on under its own properties' names.
            Assert.Contains("SelectedPlaneIndex", raised);
            // Every name raised must be a real property of the view model, so that a binding can
            // resolve it.
            Assert.All(raised, name => Assert.NotNull(typeof(Fi2NG_ViewModel).GetProperty(name)));

            // Index 1 is "Plan 2" in the combo checked above.
            m.selectedplaneindex = 1;
            m.fi2rooms.First(r => r.Name == "Office 102").Selected = true;
            m.fi2rooms.First(r => r.Name == "Office 201").Selected = true;
            // Office 101 is already selected, and Office 201 is selected but has no GUID.
            m.AddXmlToRooms();

            var expected = new Dictionary<string, string>
            {
                ["CQFi2PropertyGUID"] = "pg-1", ["CQFi2PropertyDesignation"] = "Fast 1", ["CQFi2PropertyName"] = "Property One",
                ["CQFi2BuildingGUID"] = "bg-a", ["CQFi2BuildingDesignation"] = "Hus A", ["CQFi2BuildingName"] = "Building A",
                ["CQFi2LevelGUID"] = "plg-2", ["CQFi2LevelDesignation"] = "Plan 2", ["CQFi2LevelName"] = "Floor Two"
            };
            Assert.All(expected, kv => Assert.Equal(kv.Value, P("Office 102", kv.Key).AsString()));
            // Storage 103 is not selected and Office 201 has no GUID, so the level GUID stays
            // empty on both.
            Assert.Null(P("Storage 103", "CQFi2LevelGUID").AsString());
            Assert.Null(P("Office 201", "CQFi2LevelGUID").AsString());
            var room = m.fi2rooms.First(r => r.Name == "Office 102");
            // The room list entry is updated together with the parameters, including the plan's
            // GUID.
            Assert.Equal(("Fast 1", "Hus A", "Plan 2", "plg-2"), (room.Property, room.Building, room.Plane, room.XMLPlan.Plan_GUID));
        }

        [Fact]
        public void UpdateAreasInModel_WritesPreviewAreasOrZero_ZoneSumsAndLevelATemp()
        {
            var m = Open();
            // Worked numbers: Office 101's previews give BTA 100, BRA 81 and NTA 64. The zone area
            // of 111 equals 81 + 30, the BRA of Office 101 and 102, and the level's ATemp is the
            // same 111.
            m.update_areas_in_model();

            // The third argument compares the values to 6 decimal places.
            Assert.Equal(100, P("Office 101", "CQ_BTA").AsDouble(), 6);
            Assert.Equal(81, P("Office 101", "CQ_BRA").AsDouble(), 6);
            Assert.Equal(64, P("Office 101", "CQ_NTA").AsDouble(), 6);
            // No BTA preview: the 7 it had becomes 0.
            Assert.Equal(0, P("Office 102", "CQ_BTA").AsDouble());
            Assert.Equal(30, P("Office 102", "CQ_BRA").AsDouble(), 6);
            Assert.Equal(111, P("Office 101", "NVFi2ZoneArea").AsDouble(), 6);
            Assert.Equal(111, P("Office 102", "NVFi2ZoneArea").AsDouble(), 6);
            Assert.Equal(20, P("Storage 103", "NVFi2ZoneArea").AsDouble(), 6);
            // The ATemp rooms of the level: Office 101 and 102, not Storage 103.
            Assert.Equal(111, P("Level 1", "NVFi2Atemp").AsDouble(), 6);
        }

        [Fact]
        public void DeletePreviews_RemovesTheSelectedRoomsRegionsOfTheTickedAreaTypes()
        {
            var m = Open();
            // Unticking NTA keeps regions of that type out of the deletion.
            m.comboareatypes.First(c => c.Text == "NTA").Selected = false;
            m.DeletePreviews();

            var left = new FilteredElementCollector(ConfigurationManager.doc).OfClass(typeof(FilledRegion))
                .Select(r => r.LookupParameter("CQFi2RoomGUID").AsString() + " " + r.LookupParameter("CQFi2AreaClass").AsString());
            // Only Office 101 (g1) is selected, so its BTA and BRA regions go, while g2 and g3
            // keep theirs.
            Assert.Equal(new[] { "g1 NTA", "g2 BRA", "g3 BRA" }, left.OrderBy(x => x));
            // The room's preview count follows the single region it has left.
            Assert.Equal(1, m.fi2rooms.First(r => r.Name == "Office 101").Previews);
        }

        [Fact]
        public void CloseApplication_WritesAreasBack_SavesThePicksForNextTime_AndAsksToClose()
        {
            var m = Open(location: "location.xml");
            // Index 1 is "Plan 2", and this pick must survive into a freshly opened model.
            m.selectedplaneindex = 1;
            bool closed = false;
            m.OnRequestClose += (s, e) => closed = true;
            // Closing writes the preview areas back, so BRA 81 appears here without a call to
            // update_areas_in_model.
            m.CloseApplication();

            Assert.True(closed);
            Assert.Equal(81, P("Office 101", "CQ_BRA").AsDouble(), 6);
            // Opening the JSON file behind the current document again gives a new model, which has
            // to read back the saved pick.
            var next = new Fi2NG_Model(RevitHost.Host.Open(Path.ChangeExtension(ConfigurationManager.doc.PathName, ".json")));
            Assert.Equal("Plan 2", next.comboplanes[next.selectedplaneindex].Text);
        }

        [Fact]
        public void ConfigurationModel_CreatesTheCQParametersFromTheShippedFile_AndMapsThem()
        {
            // The bare model opens without a mapping file, so the BRA tag starts out unmapped.
            Open("bare-model.json", mapped: false);
            Assert.Equal("", Mapped("RoomBRA"));
            new Fi2NG_Configuration_Model().ButtonCreateCQParameters();

            // Areas are stored as doubles, and the ATemp flag as an integer.
            Assert.Equal(StorageType.Double, P("Office", "CQ_BRA").StorageType);
            Assert.Equal(StorageType.Integer, P("Office", "NVFi2isAtemp").StorageType);
            Assert.NotNull(P("Office", "CQFi2RoomGUID"));
            Assert.NotNull(P("Level 1", "NVFi2Atemp"));
            Assert.Equal(("CQFi2RoomGUID", "CQ_BRA", "NVFi2Atemp"), (Mapped("RoomGUID"), Mapped("RoomBRA"), Mapped("LevelATemp")));
            // The custom parameters from the shipped file are listed as well.
            Assert.Contains(ConfigurationManager.customParameters, p => p.ParameterName == "CQFi2Function");
        }

        [Fact]
        public void Configuration_SavedAsJson_IsReadBack_AndAFileWithoutAll18MappingsIsRefused()
        {
            Open();
            var c = new Fi2NG_Configuration_Model();
            // The import method is private, so the test reaches it by reflection.
            var import = typeof(Fi2NG_Configuration_Model).GetMethod("ImportConfigurationFromJSONFile", BindingFlags.NonPublic | BindingFlags.Instance);
            string folder = Path.GetDirectoryName(ConfigurationManager.doc.PathName), file = Path.Combine(folder, ConfigurationManager.Fi2NGConfigurationFileName);
            ConfigurationManager.customParameters.First(p => p.ParameterName == "CQFi2LevelName").Selected = true;
            // This writes the mapping file into the model's folder, at the path held in file.
            ConfigurationManager.ExportConfigurationToJSON(folder);

            // Overwriting every mapping and deselecting every custom parameter makes the effect of
            // the import visible.
            foreach (var p in ConfigurationManager.standardParameters) p.ParameterName = "x";
            foreach (var p in ConfigurationManager.customParameters) p.Selected = false;
            import.Invoke(c, new object[] { file });
            Assert.Equal(("CQ_BRA", "NVFi2Atemp"), (Mapped("RoomBRA"), Mapped("LevelATemp")));
            Assert.Equal(new[] { "CQFi2LevelName" }, ConfigurationManager.customParameters.Where(p => p.Selected).Select(p => p.ParameterName));

            // A file with one mapping and an empty custom list is refused, so BRA keeps CQ_BRA.
            File.WriteAllText(file, "[[{\"Tag\": \"RoomBRA\", \"ParameterName\": \"y\"}], []]");
            import.Invoke(c, new object[] { file });
            Assert.Equal("CQ_BRA", Mapped("RoomBRA"));
        }

        [Fact]
        public void ExportSelection_GivesBackTheFormatAndOrientationItOpensWith()
        {
            Open();
            var levels = new FilteredElementCollector(ConfigurationManager.doc).OfClass(typeof(Level)).Cast<Level>().ToList();
            // Every pair of orientation and format is fed into the model and must come back
            // unchanged through the view model's flags.
            foreach (ExportOrientation orientation in Enum.GetValues(typeof(ExportOrientation)))
            {
                foreach (ExportFormat format in Enum.GetValues(typeof(ExportFormat)))
                {
                    var vm = new Fi2NG_ExportSelection_ViewModel { Fi2NG_ExportSelection_Model = new Fi2NG_ExportSelection_Model(new[] { 3, 1 }, Path.GetTempPath(), levels, "New Construction", orientation, format) };
                    // Read back as Fi2NG_Model.GetExportConfiguration does when the window closes.
                    var o = vm.OrientationProjectNorth ? ExportOrientation.ProjectNorth : vm.OrientationByRegionView ? ExportOrientation.ByRegionView : ExportOrientation.Internal;
                    var f = vm.Export122 ? ExportFormat.Fi2XMLv122 : vm.Export131 ? ExportFormat.Fi2XMLv131 : ExportFormat.Fi2XMLv131Telsatra;
                    Assert.Equal((orientation, format), (o, f));
                }
            }
        }

        [Fact]
        public void Manifest_RegistersTheStartCommand_Export2TiffAndExperimental()
        {
            // The manifest is read from the folder of the model assembly.
            string dir = Path.GetDirectoryName(typeof(Fi2NG_Model).Assembly.Location);
            var entries = XElement.Load(Path.Combine(dir, "Fi2NG.addin")).Elements("AddIn").ToList();
            Assert.Equal(new[] { "Fi2NG.Fi2NG_Application", "Fi2NG.Export2Tiff.Export2Tiff", "Fi2NG.Fi2NG_Experimental" }, entries.Select(e => (string)e.Element("FullClassName")));
            // GetType with true throws if a listed class is missing, and each listed class must
            // implement IExternalCommand.
            Assert.All(entries, e => Assert.True(typeof(IExternalCommand).IsAssignableFrom(
                Assembly.LoadFrom(Path.Combine(dir, (string)e.Element("Assembly"))).GetType((string)e.Element("FullClassName"), true))));
        }
    }
}
