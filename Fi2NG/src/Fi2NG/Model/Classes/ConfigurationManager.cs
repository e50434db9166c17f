using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text.Json;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Fi2NG.Model.Parameters;

namespace Fi2NG.Model.Classes
{
    /// <summary>
    /// Session state shared by the Fi2NG models: the document and view the command runs on, the
    /// parameter mapping and the user's settings. Initialize must run before anything reads it.
    /// </summary>
    public static class ConfigurationManager
    {
        public const string Fi2NGConfigurationFileName = "Fi2NG Configuration.json";

        public static Document doc;
        public static UIApplication uiApp;
        public static Autodesk.Revit.DB.View activeView;
        public static IList<ElementId> preSelectedRoomIds = new List<ElementId>();

        public static IList<StandardParameter> standardParameters = new List<StandardParameter>();
        public static ObservableCollection<StandardParameter> customParameters = new ObservableCollection<StandardParameter>();

        public static string fi2XmlLocationFilePath;
        public static bool hideNotVisible;
        public static string regExFilter = "";
        public static string regExMinusFilter = "";
        public static string previous_property, previous_building, previous_plane;

        private static readonly string[] Tags = { "RoomGUID", "RoomZone", "RoomZoneArea", "RoomATemp", "RoomNTA", "RoomBRA", "RoomBTA", "PreviewAreaClass", "BuildingGUID", "BuildingDesignation", "BuildingName", "PropertyGUID", "PropertyDesignation", "PropertyName", "LevelGUID", "LevelDesignation", "LevelName", "LevelATemp" };

        /// <summary>
        /// Reads the settings, takes the rooms selected in Revit as the pre-selection and loads the
        /// configuration saved beside the project (ExportConfigurationToJSON), if there is one.
        /// </summary>
        public static void Initialize(ExternalCommandData commandData)
        {
            uiApp = commandData.Application;
            doc = uiApp.ActiveUIDocument.Document;
            activeView = uiApp.ActiveUIDocument.ActiveView;
            preSelectedRoomIds = uiApp.ActiveUIDocument.Selection.GetElementIds().Where(id => doc.GetElement(id) is Autodesk.Revit.DB.Architecture.Room).ToList();

            var settings = Properties.Settings.Default;
            fi2XmlLocationFilePath = settings.fi2xml_settings_file;
            hideNotVisible = settings.hide_not_visible;
            regExFilter = settings.regexfilter ?? "";
            regExMinusFilter = settings.regexminusfilter ?? "";
            previous_property = settings.previous_property;
            previous_building = settings.previous_building;
            previous_plane = settings.previous_plane;

            standardParameters = Tags.Select(t => new StandardParameter(t)).ToList();
            customParameters = new ObservableCollection<StandardParameter>();
            RefreshCustomParameters();

            string file = string.IsNullOrEmpty(doc.PathName) ? null : Path.Combine(Path.GetDirectoryName(doc.PathName), Fi2NGConfigurationFileName);
            if (file != null && File.Exists(file))
            {
                var lists = JsonSerializer.Deserialize<List<List<StandardParameter>>>(File.ReadAllText(file));
                foreach (var p in lists[0])
                {
                    var sp = standardParameters.FirstOrDefault(x => x.Tag == p.Tag);
                    if (sp != null) { sp.ParameterName = p.ParameterName; }
                }
                UpdateCustomParameters(lists[1]);
            }
        }

        /// <summary>
        /// Keeps the picks and filters in the user settings for the next session.
        /// </summary>
        public static void SaveAllConfigurations(string property, string building, string plane)
        {
            var settings = Properties.Settings.Default;
            settings.fi2xml_settings_file = fi2XmlLocationFilePath;
            settings.hide_not_visible = hideNotVisible;
            settings.regexfilter = regExFilter;
            settings.regexminusfilter = regExMinusFilter;
            settings.previous_property = property;
            settings.previous_building = building;
            settings.previous_plane = plane;
            settings.Save();
        }

        /// <summary>
        /// Writes the two lists ImportConfigurationFromJSONFile reads: the standard mapping and the
        /// custom parameters chosen for export.
        /// </summary>
        public static void ExportConfigurationToJSON(string folder)
        {
            var lists = new List<IList<StandardParameter>> { standardParameters, customParameters.Where(p => p.Selected).ToList() };
            File.WriteAllText(Path.Combine(folder, Fi2NGConfigurationFileName), JsonSerializer.Serialize(lists, new JsonSerializerOptions { WriteIndented = true }));
        }

        /// <summary>
        /// Selects exactly the custom parameters named in the given list.
        /// </summary>
        public static void UpdateCustomParameters(IList<StandardParameter> parameters)
        {
            foreach (var parameter in customParameters)
            {
                parameter.Selected = parameters.Any(p => p.ParameterName == parameter.ParameterName);
            }
        }

        /// <summary>
        /// Lists again the parameters bound to rooms, keeping the choice of those still there.
        /// </summary>
        public static void RefreshCustomParameters()
        {
            var selected = customParameters.Where(p => p.Selected).Select(p => p.ParameterName).ToList();
            var rooms = Category.GetCategory(doc, BuiltInCategory.OST_Rooms);
            var names = new List<string>();

            DefinitionBindingMapIterator iterator = doc.ParameterBindings.ForwardIterator();
            iterator.Reset();
            while (iterator.MoveNext())
            {
                if (iterator.Current is InstanceBinding binding && binding.Categories.Contains(rooms))
                {
                    names.Add(iterator.Key.Name);
                }
            }

            customParameters.Clear();
            foreach (var name in names.OrderBy(n => n))
            {
                customParameters.Add(new StandardParameter("Custom", name) { Selected = selected.Contains(name) });
            }
        }
    }
}
