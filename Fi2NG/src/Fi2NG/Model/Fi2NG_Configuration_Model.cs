/*
 * Backs a window that maps 18 fixed export purposes, such as room, building, property and level
 * identifiers and areas, to parameter names in the open Revit document, then copies the chosen
 * names into ConfigurationManager.standardParameters. The constructor first collects the
 * document's instance-bound definitions per category, then builds one row per purpose whose choice
 * list is filtered from those definitions by data type and category. Rows can be overwritten by
 * importing JSON files, or by binding a bundled shared parameter file and pointing every row at
 * its names. Every path that changes the mapping ends in MatchConfigurationManager, and any
 * rebuild must refresh the model lists before the choice lists are recomputed. Saving is delegated
 * to the manager, and ConfigurationManager.doc, uiApp, standardParameters and customParameters
 * must all be ready before an instance is created.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Diagnostics;
using Fi2NG.Model.Parameters;
using Fi2NG.Model.Classes;
using Autodesk.Revit.DB;
using MaterialDesignThemes.Wpf;
using System.Windows;
using Microsoft.Win32;
using System.Text.Json;
using System.Windows.Controls;
using Autodesk.Revit.UI;
using System.Linq.Expressions;
using System.Collections;
using System.Collections.ObjectModel;
using Fi2NG.Model.Interface;


namespace Fi2NG.Model
{
    /// <summary>
    /// Holds the editable rows and the model definition lists, and raises change notifications by
    /// property name so a bound view can redraw after the whole row collection is rebuilt.
    /// </summary>
    class Fi2NG_Configuration_Model : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// Raises PropertyChanged with this object as sender; when no listener is attached the call
        /// does nothing, so it is harmless to call before a view binds.
        /// </summary>
        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                this.PropertyChanged(
                    this,
                    new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Raised only by ButtonClose, after the current choices have been copied to the manager.
        /// </summary>
        public event EventHandler? OnRequestClose;

        /// <summary>
        /// Typed as IParameter, but every loop in this class casts each element to
        /// ConfigurationParameter, so only ConfigurationParameter objects may be added or those
        /// loops throw InvalidCastException.
        /// </summary>
        public ObservableCollection<IParameter> ConfigurationParameters = new ObservableCollection<IParameter>();

        /// <summary>
        /// Filled by GetModelParameters. room_parameters holds every instance definition whose
        /// binding includes Rooms, so it also contains definitions bound to Rooms together with
        /// other categories.
        /// </summary>
        public IList<Definition> room_parameters = new List<Definition>();
        /// <summary>
        /// Holds only definitions bound to both Rooms and Detail Items; region_parameters and
        /// level_parameters hold those bound to Detail Items and to Levels respectively, with other
        /// categories allowed.
        /// </summary>
        public IList<Definition> room_region_parameters = new List<Definition>();
        public IList<Definition> region_parameters = new List<Definition>();
        public IList<Definition> level_parameters = new List<Definition>();

        /// <summary>
        /// Set to the path of the last standard or legacy configuration file that was found and
        /// read.
        /// </summary>
        string parameterConfigurationFilePath;
        /// <summary>
        /// Fixed name looked up in the folder of a non-standard file chosen in ButtonLoadJson; the
        /// legacy import reads this name, not the file picked.
        /// </summary>
        string parameterConfigurationFileName = "Fi2NG Parameter Configuration.json";
        string customParameterConfigurationFilePath;                                   
        /// <summary>
        /// Fixed name of the legacy custom parameter list, looked up in the same folder as the
        /// legacy configuration file.
        /// </summary>
        string customParameterConfigurationFileName = "Fi2NG Custom Parameter Configuration.json";

        /// <summary>
        /// Order matters here: the row builder calls get_items, which reads the four definition
        /// lists, so those lists must be filled first or every row would offer only the
        /// placeholder.
        /// </summary>
        public Fi2NG_Configuration_Model()
        {
            GetModelParameters();
            GetConfigurationParameters();
        }

        /// <summary>
        /// Clearing before the rebuild matters: GetConfigurationParameters only appends, so without
        /// it the 18 rows would be added twice.
        /// </summary>
        public void refresh_parameters()
        { 
            // The bindings are re-read first so the rebuilt rows get choice lists that reflect the
            // document as it is now, and their default names come from the manager's current
            // standardParameters.
            GetModelParameters();
            ConfigurationParameters.Clear();
            GetConfigurationParameters();
            RaisePropertyChanged("ConfigurationParameters");
            RaisePropertyChanged("CustomConfigurationParameters");
        }

        /// <summary>
        /// Re-reads the model bindings; must run before get_items whenever bindings may have
        /// changed, for example after parameters are created.
        /// </summary>
        public void GetModelParameters()
        {
            // Passing null as the second category selects the single-category branch, which keeps
            // any binding whose category set contains Rooms.
            room_parameters = GetParametersByCategories(Category.GetCategory(ConfigurationManager.doc, BuiltInCategory.OST_Rooms), null);
            // With two categories a definition qualifies only when its binding contains both, so a
            // definition bound to Rooms alone never appears here.
            room_region_parameters = GetParametersByCategories(Category.GetCategory(ConfigurationManager.doc, BuiltInCategory.OST_Rooms), Category.GetCategory(ConfigurationManager.doc, BuiltInCategory.OST_DetailComponents));
            region_parameters = GetParametersByCategories(Category.GetCategory(ConfigurationManager.doc, BuiltInCategory.OST_DetailComponents), null);
            level_parameters = GetParametersByCategories(Category.GetCategory(ConfigurationManager.doc, BuiltInCategory.OST_Levels), null);

        }
        /// <summary>
        /// Recomputes only each row's choice list from the current definition lists; ParameterName,
        /// Active and the other row fields are left as they are.
        /// </summary>
        public void UpdateConfigurationParameters()
        {
            foreach (ConfigurationParameter configurationParameter in ConfigurationParameters)
            {
                configurationParameter.ParameterNames = get_items(configurationParameter);
            }
        }

        /// <summary>
        /// Appends 18 new rows built from parallel lists and does not clear first, so callers other
        /// than the constructor must clear ConfigurationParameters before calling it.
        /// </summary>
        private void GetConfigurationParameters()
        {
            // The order of this list sets the row order in ConfigurationParameters and the index
            // used to read every parallel list below.
            List<String> purposes = new List<String>();
            purposes.Add("Room GUID");
            purposes.Add("Room Zone Name");
            purposes.Add("Room Zone Area");
            purposes.Add("Room ATemp");
            purposes.Add("Room NTA Area");
            purposes.Add("Room BRA Area");
            purposes.Add("Room BTA Area");
            purposes.Add("Preview Area Class");
            purposes.Add("Building GUID");
            purposes.Add("Building Designation");
            purposes.Add("Building Name");
            purposes.Add("Property GUID");
            purposes.Add("Property Designation");
            purposes.Add("Property Name");
            purposes.Add("Level GUID");
            purposes.Add("Level Designation");
            purposes.Add("Level Name");
            purposes.Add("Level ATemp");

            // Tags are the keys by which MatchConfigurationManager and both create buttons find a
            // row, so each tag string must match those lookups exactly, including case.
            IList<string> Tags = new List<String>() { "RoomGUID", "RoomZone", "RoomZoneArea", "RoomATemp", "RoomNTA", "RoomBRA", "RoomBTA", "PreviewAreaClass", "BuildingGUID", "BuildingDesignation", "BuildingName", "PropertyGUID", "PropertyDesignation", "PropertyName", "LevelGUID", "LevelDesignation", "LevelName", "LevelATemp" };
            // The lists below are parallel to purposes and are read by the same index, so an
            // entry added, removed or moved in one list must be changed at the same position in
            // all of them. ParameterType is display text only; filtering uses ParameterTypeF and
            // categories.
            IList<string> ParameterType = new List<String>() { "Text, Rooms & Detail Items",         "Text, Rooms",         "Area, Rooms", "Yes/No, Rooms",   "Area, Rooms",    "Area,  Rooms",    "Area, Rooms",       "Text, Detail Items",                 "Text, Rooms",     "Text, Rooms",              "Text, Rooms",       "Text, Rooms",          "Text, Rooms",        "Text, Rooms",      "Text, Rooms",             "Text, Rooms",     "Text, Rooms",    "Area, Levels" };
            // These data type ids are compared with Definition.GetDataType in get_items, so a row
            // only offers definitions of exactly this spec; for example the RoomATemp row offers
            // only Yes/No definitions.
            IList<ForgeTypeId> ParameterTypeF = new List<ForgeTypeId>() { SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.Area, SpecTypeId.Boolean.YesNo, SpecTypeId.Area, SpecTypeId.Area, SpecTypeId.Area, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.String.Text, SpecTypeId.Area };
            // get_items compares these strings exactly ("Rooms + Detail Items", "Rooms", "Detail
            // Items", "Levels"); any other spelling yields a list holding only "<Not Selected>".
            IList<string> categories = new List<String>() { "Rooms + Detail Items", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Detail Items", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Rooms", "Levels"};
            // Each lookup dereferences FirstOrDefault directly, so standardParameters must contain
            // every one of these 18 tags or construction throws a NullReferenceException.
            IList<string> defaults = new List<String>() { ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomATemp").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName };

            // One shared index reads the same position from Tags, ParameterType, ParameterTypeF,
            // categories and defaults; with 18 purposes it runs from 0 to 17.
            int index = 0;
            foreach (string purpose in purposes)
            {
                ConfigurationParameter configurationParameter = new ConfigurationParameter();
                // Every new row starts active and selectable, with the Error icon kind as its
                // initial status.
                configurationParameter.Active = true;
                configurationParameter.Purpose = purpose;
                configurationParameter.ParameterType = ParameterType[index];
                // The starting name comes from the manager, so rows show whatever mapping
                // standardParameters currently holds. For example, once an import has set the
                // manager's RoomNTA entry to "CQ_NTA", a rebuild shows "CQ_NTA" on the Room NTA
                // Area row.
                configurationParameter.ParameterName = defaults[index];
                configurationParameter.Tag = Tags[index];
                configurationParameter.Status = PackIconKind.Error;
                configurationParameter.datatype = ParameterTypeF[index];
                configurationParameter.categories = categories[index];
                // An empty stored name is shown as the "<Not Selected>" placeholder so it matches
                // the first combo item that get_items always adds.
                if (configurationParameter.ParameterName == "") { configurationParameter.ParameterName = "<Not Selected>"; }
                configurationParameter.Selectable = true;
                // The combo items depend on room_parameters and the other model lists, so
                // GetModelParameters must have run before this.
                configurationParameter.ParameterNames = get_items(configurationParameter);

                ConfigurationParameters.Add(configurationParameter);
                index++;
            }

            // Notifies listeners once after all 18 rows are appended; the collection itself also
            // raises change events for each Add.
            RaisePropertyChanged("ConfigurationParameters");
        }

        /// <summary>
        /// Reads the legacy custom parameter list from the given folder and marks matching known
        /// custom parameters as selected; it changes no standard mapping.
        /// </summary>
        private void ImportCustomParametersFromLegacyJSON(string configurationDirectory)
        {
            // The path is the folder joined with a backslash and the fixed legacy file name, so
            // whichever file was picked in the dialog is ignored here.
            string selectFile = configurationDirectory + "\\" + customParameterConfigurationFileName;

            IList<StandardParameter> importedcustomParameters = new List<StandardParameter>();

            if (File.Exists(selectFile))
            {
                // Recorded before parsing, so the path is kept even when the file turns out not to
                // parse.
                customParameterConfigurationFilePath = selectFile;
                // WriteIndented only affects writing JSON, so on this read path the options do not
                // change how the file is parsed.
                var options = new JsonSerializerOptions
                {
                    WriteIndented = true
                };

                // The read sits outside the try, so an error while reading the file is not caught
                // by the handler below.
                string jsonString = File.ReadAllText(selectFile);
                try
                {
                    importedcustomParameters = JsonSerializer.Deserialize<IList<StandardParameter>>(jsonString, options);
                }
                catch (System.Exception ex)
                {
                    // After this message the imported list stays empty, so the loop below marks
                    // nothing.
                    TaskDialog.Show("R", "Custom Parameter File Read but not Understood.\nPlease Verify or Delete!\n\n" + ex.Message);
                }
            }

            // Marks as selected each known custom parameter whose name appears in the file. With
            // no file, or when it cannot be read, the imported list stays empty and nothing is
            // marked.
            foreach(StandardParameter parameter in ConfigurationManager.customParameters.Where(p => importedcustomParameters.Any(ip => ip.ParameterName == p.ParameterName)))
            {
                // Matching is by exact ParameterName. Entries are only ever set to selected here,
                // never cleared, so a custom parameter already selected stays selected even when
                // the file does not list it.
                parameter.Selected = true;
            }

        }

        /// <summary>
        /// Builds the combo choices for one row: always the "&lt;Not Selected&gt;" placeholder
        /// first, then model parameters whose data type equals the row's datatype, taken from the
        /// list that matches its category string.
        /// </summary>
        private IList<ComboItem> get_items(ConfigurationParameter ConfigurationParameter)
        {
           // A new list is built on every call, so a row's previous choices are replaced, not
           // merged.
           IList<ComboItem> items = new List<ComboItem>();

            // The placeholder always comes first; it has the same text that
            // GetConfigurationParameters substitutes for an empty default name, so an unmapped row
            // selects this item.
            ComboItem item = new ComboItem();
            item.ParameterName = "<Not Selected>";
            item.Text = "<Not Selected>";
            items.Add(item);

           // The four category checks are exact, case-sensitive string comparisons, and each row's
           // category string matches at most one of them.
           if (ConfigurationParameter.categories == "Rooms + Detail Items")
           {
               foreach (Definition parameter in room_region_parameters)
               {
                   // Only definitions whose data type equals the row's spec are added. For
                   // example, the Room GUID row, with Text type and "Rooms + Detail Items", gets
                   // the placeholder plus each Text definition bound to both Rooms and Detail
                   // Items.
                   if (parameter.GetDataType().Equals(ConfigurationParameter.datatype))
                   {
                       ComboItem parameterItem = new ComboItem();
                       parameterItem.ParameterName = parameter.Name;
                       parameterItem.Text = parameter.Name;
                       items.Add(parameterItem);
                   }
               }
           }
           // For example, the Room NTA Area row, with Area type and "Rooms", gets the placeholder
           // followed by each Area definition bound to Rooms; no Department entry is added because
           // its type is not Text.
           if (ConfigurationParameter.categories == "Rooms")
           {
               // Text rows on rooms also offer the built-in "Department" field, which is not a
               // shared binding and so never comes from room_parameters.
               if (ConfigurationParameter.datatype.Equals(SpecTypeId.String.Text))
               {
                   ComboItem departmentItem = new ComboItem();
                   departmentItem.ParameterName = "Department";
                   departmentItem.Text = "Department";
                   items.Add(departmentItem);
               }
               // Definitions bound to Rooms together with Detail Items are also in
               // room_parameters, so they appear here as well as in "Rooms + Detail Items" rows.
               foreach (Definition parameter in room_parameters)
               {
                   if (parameter.GetDataType().Equals(ConfigurationParameter.datatype))
                   {
                       ComboItem parameterItem = new ComboItem();
                       parameterItem.ParameterName = parameter.Name;
                       parameterItem.Text = parameter.Name;
                       items.Add(parameterItem);
                   }
               }
           }
           // Only the Preview Area Class row uses this category, so it offers Text definitions
           // whose binding includes Detail Items.
           if (ConfigurationParameter.categories == "Detail Items")
           {
               foreach (Definition parameter in region_parameters)
               {
                   if (parameter.GetDataType().Equals(ConfigurationParameter.datatype))
                   {
                       ComboItem parameterItem = new ComboItem();
                       parameterItem.ParameterName = parameter.Name;
                       parameterItem.Text = parameter.Name;
                       items.Add(parameterItem);
                   }
               }
           }
           // Only the Level ATemp row uses this category, so it offers Area definitions whose
           // binding includes Levels.
           if (ConfigurationParameter.categories == "Levels")
           {
               foreach (Definition parameter in level_parameters)
               {
                   if (parameter.GetDataType().Equals(ConfigurationParameter.datatype))
                   {
                       ComboItem parameterItem = new ComboItem();
                       parameterItem.ParameterName = parameter.Name;
                       parameterItem.Text = parameter.Name;
                       items.Add(parameterItem);
                   }
               }
           }
            // The list always holds at least the placeholder, even when the document has no
            // matching definitions.
            return items;
        }

        /// <summary>
        /// Collects definitions with an instance binding on the given category, and, when
        /// second_category is not null, on both categories. Only Text, Area and Yes/No types are
        /// kept, the only types the rows use.
        /// </summary>
        private IList<Definition> GetParametersByCategories(Category category, Category second_category)
        {
            // Definitions are added in the order the binding iterator returns them, and this is
            // the order the choice lists show.
            IList<Definition> items = new List<Definition>();

            // Walks the document's parameter binding map, where each entry pairs a definition (the
            // key) with its binding (the value).
            DefinitionBindingMapIterator iterator = ConfigurationManager.doc.ParameterBindings.ForwardIterator();
            // Reset puts the iterator before the first entry, so the first MoveNext lands on the
            // first binding.
            iterator.Reset();

            while (iterator.MoveNext())
            {
                var current = iterator.Current;
                // Type bindings are skipped, so parameters bound to element types never become
                // choices.
                if (current is InstanceBinding)
                {
                    if (second_category is not null)
                    {
                        // Both categories must be in the same binding; for example a definition
                        // bound to Rooms and Detail Items qualifies for the pair, while one bound
                        // to Rooms only does not.
                        if (((InstanceBinding)current).Categories.Contains(category) && ((InstanceBinding)current).Categories.Contains(second_category))
                        {
                            Definition defnition = iterator.Key;
                            ForgeTypeId type = defnition.GetDataType();
                            // Definitions of any other data type are dropped here, so they can
                            // never appear in any row's choices.
                            if (type.Equals(SpecTypeId.String.Text) || type.Equals(SpecTypeId.Area) || type.Equals(SpecTypeId.Boolean.YesNo))
                            {
                                items.Add(defnition);
                            }
                        }
                    }
                    else
                    {
                        // Any binding whose set contains the category qualifies, whatever else it
                        // is also bound to.
                        if (((InstanceBinding)current).Categories.Contains(category))
                        {
                            Definition defnition = iterator.Key;
                            ForgeTypeId type = defnition.GetDataType();
                            if (type.Equals(SpecTypeId.String.Text) || type.Equals(SpecTypeId.Area) || type.Equals(SpecTypeId.Boolean.YesNo))
                            {
                                items.Add(defnition);
                            }
                        }
                    }
                }
            }

            // Returns an empty list when nothing matches; callers then offer only the placeholder.
            return items;
        }

        /// <summary>
        /// Points the application's shared parameter file at the file beside the add-in assembly,
        /// binds its definitions to Rooms, Levels and Rooms + Detail Items in one transaction, then
        /// maps every row to the new names. The shared parameters file setting stays changed
        /// afterwards.
        /// </summary>
        public void ButtonCreateCQParameters()
        {
            // The shared parameter file is expected in the same folder as the running add-in
            // assembly.
            string fi2ngAssemblyPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            string path = fi2ngAssemblyPath + "\\" + @"CQFi2Export.txt";

            // When the file is missing, nothing is bound or changed and only a message is shown.
            if (File.Exists(path))
            {
                // This writes an application-wide setting, and the next line opens whatever file
                // this setting now names.
                ConfigurationManager.uiApp.Application.SharedParametersFilename = path;
                DefinitionFile file = ConfigurationManager.uiApp.Application.OpenSharedParameterFile();

                // These three categories come from the document's settings and feed the three
                // category sets built inside the transaction.
                Category categoryR = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_Rooms);
                Category categoryDC = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_DetailComponents);
                Category categoryL = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_Levels);
                // get_Item returns null when the group or a definition name is missing from the
                // file, and the following calls then fail; these names must match the file
                // exactly.
                DefinitionGroup group = file.Groups.get_Item("CQFi2ExportGroup");
                // These twenty definitions are bound to Rooms only. Five of them (Extra,
                // DocumentAuthor, Function, RoomHeight, Status) are bound but assigned to no row
                // below.
                IList<string> paramR = new List<string>() { "CQFi2Extra", "CQFi2BuildingDesignation", "CQFi2LevelGUID", "CQFi2BuildingGUID", "CQFi2DocumentAuthor", "CQFi2PropertyName", "CQ_BTA", "CQFi2Function", "CQFi2BuildingName", "CQFi2RoomHeight", "CQFi2PropertyGUID", "CQFi2Status", "CQ_BRA", "CQFi2LevelName", "CQFi2PropertyDesignation", "CQFi2LevelDesignation", "CQ_NTA", "NVFi2isAtemp", "NVFi2ZoneName", "NVFi2ZoneArea" };
                // Bound to both Detail Items and Rooms, so these two appear in
                // room_region_parameters, room_parameters and region_parameters alike; this is how
                // CQFi2RoomGUID fits the "Rooms + Detail Items" row and CQFi2AreaClass fits the
                // Detail Items row.
                IList<string> paramDCR = new List<string>() { "CQFi2AreaClass", "CQFi2RoomGUID" };
                // Bound to Levels only, so after the refresh below it is offered to the Level
                // ATemp row.
                IList<string> paramL = new List<string>() { "NVFi2Atemp" };

                // Binding changes must happen inside a transaction; a throw before Commit leaves
                // the using block to dispose it, which rolls every binding back.
                using (Transaction transaction = new Transaction(ConfigurationManager.doc, "Fi2NG - Create Parameters"))
                {
                    // Everything up to Commit runs in one transaction, so all three groups of
                    // bindings are saved together or none are.
                    transaction.Start();
                    // A fresh category set is built for each group so each group of bindings
                    // carries exactly its own categories.
                    CategorySet categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryR);
                    foreach (string p in paramR)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        // Each definition is inserted as an instance binding with the current
                        // category set and shown under the Text group.
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryL);
                    foreach (string p in paramL)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryDC);
                    categories.Insert(categoryR);
                    foreach (string p in paramDCR)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    // After Commit the new bindings are in the document, but the definition lists
                    // in this class stay stale until GetModelParameters runs below.
                    transaction.Commit();
                }

                // FirstOrDefault is dereferenced directly; this works because the constructor
                // created a row for every one of these 18 tags. Each name set here is one of the
                // definitions bound above.
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName = "CQFi2RoomGUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName = "NVFi2ZoneName";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName = "NVFi2ZoneArea";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomATemp").ParameterName = "NVFi2isAtemp";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName = "CQ_NTA";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName = "CQ_BRA";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName = "CQ_BTA";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName = "CQFi2AreaClass";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName = "CQFi2BuildingGUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName = "CQFi2BuildingDesignation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName = "CQFi2BuildingName";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName = "CQFi2PropertyGUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName = "CQFi2PropertyDesignation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName = "CQFi2PropertyName";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName = "CQFi2LevelGUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName = "CQFi2LevelDesignation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName = "CQFi2LevelName";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName = "NVFi2Atemp";

                // Removing and re-adding the same objects raises collection change notifications
                // so bound views redraw rows whose ParameterName changed.
                IList<ConfigurationParameter> parameterslist = new List<ConfigurationParameter>();
                // The cast requires every row to be a ConfigurationParameter, which
                // GetConfigurationParameters ensures.
                foreach (ConfigurationParameter configurationParameter in ConfigurationParameters)
                {
                    parameterslist.Add(configurationParameter);
                }
                // Clearing then re-adding the saved references keeps the same row objects and
                // order; only the notifications are new.
                ConfigurationParameters.Clear();
                foreach (ConfigurationParameter p in parameterslist)
                {
                    ConfigurationParameters.Add(p);
                }

                // Order matters: the model lists are refreshed first so the new bindings show up
                // in each row's choices, then the chosen names are copied to the manager.
                GetModelParameters();
                // Without this step the rows would hold the new names but their choice lists would
                // still lack the newly bound definitions.
                UpdateConfigurationParameters();
                // Copies the 18 new names into the manager's standardParameters by tag.
                MatchConfigurationManager(ConfigurationParameters.ToList());
                ConfigurationManager.RefreshCustomParameters();
                // Notifies listeners so bound views re-read this property after the custom
                // parameters are refreshed.
                RaisePropertyChanged("CustomConfigurationParameters");
            }
            else
            {
                // Shown when the shared parameter file is not beside the assembly; bindings and
                // rows stay unchanged.
                TaskDialog.Show("Fi2NG", "Could not find Parameter file!");
            }
            
        }

        public void ButtonLoadJson()
        {
            // Lets the user pick a JSON file; which importer runs depends on the picked file's
            // name.
            OpenFileDialog dlg = new OpenFileDialog();

            // Starts in the document's folder when it exists on disk, for example for a saved
            // project, and otherwise on the desktop.
            if (Directory.Exists(Path.GetDirectoryName(ConfigurationManager.doc.PathName)))
            {
                dlg.InitialDirectory = Path.GetDirectoryName(ConfigurationManager.doc.PathName);
            }
            else
            {
                dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
            }
            dlg.Title = "Please Locate a Settings File";
            dlg.DefaultExt = ".json";
            dlg.Filter = "JSON documents (.json)|*.json"; // Filter files by extension

            // Show open file dialog box
            bool? result = dlg.ShowDialog();

            // Process open file dialog box results
            if (result == true)
            {
                string selectFile = dlg.FileName;

                if (File.Exists(selectFile))
                {
                    // Only a file whose name contains the standard configuration file name is read
                    // in the two-list format; any other choice is, after confirmation, read as
                    // legacy files looked up by fixed name in the same folder, not the file
                    // picked.
                    if (selectFile.Contains(ConfigurationManager.Fi2NGConfigurationFileName))
                    {
                        ImportConfigurationFromJSONFile(selectFile);
                    }
                    else
                    { 
                        if (TaskDialog.Show("Fi2NG", "The selected file is not the standard Fi2NG configuration file. Do you want to proceed?", TaskDialogCommonButtons.Yes | TaskDialogCommonButtons.No) == TaskDialogResult.Yes)
                        {
                            // Both legacy readers receive only the folder and look for their fixed
                            // file names there; a missing file is silently skipped.
                            ImportConfigurationFromLegacyJSONFile(Path.GetDirectoryName(dlg.FileName));
                            ImportCustomParametersFromLegacyJSON(Path.GetDirectoryName(dlg.FileName));
                        }
                    }
                    // The imports write only to the manager, and this rebuild reads the defaults
                    // back from it. For example, an imported RoomBRA name reaches the manager
                    // first and then shows on the rebuilt row; the rebuild also runs when the user
                    // answers No.
                    refresh_parameters();
                }
            }
        }

        public void ButtonSaveJson()
        {
            // Picks a save location for the current configuration; the writing itself is done by
            // the manager.
            SaveFileDialog dlg = new SaveFileDialog();

            if (Directory.Exists(Path.GetDirectoryName(ConfigurationManager.doc.PathName)))
            {
                dlg.InitialDirectory = Path.GetDirectoryName(ConfigurationManager.doc.PathName);
            }
            else
            {
                dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
            }
            dlg.Title = "Please Locate Where to Save the Settings";
            dlg.DefaultExt = ".json";
            dlg.Filter = "JSON documents (.json)|*.json"; // Filter files by extension
            // Only a suggested name for the dialog; as noted below, the name the user enters is
            // not used.
            dlg.FileName = "Fi2NG Parameter Configuration.json";

            // Show save file dialog box
            bool? result = dlg.ShowDialog();

            // Process save file dialog box results
            if (result == true)
            {
                // Only the folder is passed; the chosen file name is not, so the manager decides
                // the saved file's name.
                ConfigurationManager.ExportConfigurationToJSON(Path.GetDirectoryName(dlg.FileName));
            }
        }

        /// <summary>
        /// Reads the two-list configuration format, updates the custom parameters from the second
        /// list and copies the standard mappings from the first into the manager.
        /// </summary>
        private void ImportConfigurationFromJSONFile(string configurationFile)
        {
            if (File.Exists(configurationFile))
            {
                // Recorded before parsing, so it is kept even when the file is rejected later.
                parameterConfigurationFilePath = configurationFile;

                var options = new JsonSerializerOptions
                {
                    WriteIndented = true
                };

                string jsonString = File.ReadAllText(configurationFile);
                // Starts empty so the count check below still has a list to inspect when
                // deserialization throws.
                IList<IList<StandardParameter>> parameters = new List<IList<StandardParameter>>();
                try
                {
                    // The options object above is not passed here, so default serializer settings
                    // are used.
                    parameters = JsonSerializer.Deserialize<IList<IList<StandardParameter>>>(jsonString);
                    // The file holds two lists: index 0 is the 18 standard mappings, index 1 the
                    // custom parameters. A file with fewer than two lists throws here and lands in
                    // the catch.
                    // Older files spell the tag "LevelAtemp"; renaming it here lets the lookups by
                    // "LevelATemp" in MatchConfigurationManager find it.
                    if(parameters[0].FirstOrDefault(p => p.Tag == "LevelAtemp")!=null)
                    {
                        // Only the first entry with the old spelling is renamed; any further
                        // entries with it keep the old tag.
                        parameters[0].FirstOrDefault(p => p.Tag == "LevelAtemp").Tag = "LevelATemp";
                    }

                    // A null second list leaves the custom parameters unchanged; when present,
                    // every entry is marked selected before it is handed to the manager.
                    if (parameters[1] != null)
                    {
                        foreach (StandardParameter parameter in parameters[1])
                        {
                            parameter.Selected = true;
                        }
                        // This runs before the 18-entry check below, so a file with a valid custom
                        // list but, say, 17 standard entries still updates the custom parameters
                        // and is then rejected for the standard part.
                        ConfigurationManager.UpdateCustomParameters(parameters[1]);
                    }
                }
                catch (System.Exception ex)
                {
                    // The standard mappings are not applied after this message, unless the
                    // exception came after an 18-entry first list had been read.
                    TaskDialog.Show("R", "Parameter File Read but not Correct.\nPlease Verify or Create a new Configuration!\n\n" + ex.Message);
                }

                // The 18 is the length of the purpose list built in GetConfigurationParameters; a
                // file with any other count is rejected rather than partly matched. If
                // deserialization threw above, parameters is still the empty list, so this check
                // shows a second message instead of crashing.
                if (parameters.Count > 0 && parameters[0].Count == 18)
                {
                    // Cast requires StandardParameter to implement IParameter; each of the 18
                    // entries must carry a distinct tag from the fixed set, or the lookups in
                    // MatchConfigurationManager throw.
                    MatchConfigurationManager(parameters[0].Cast<IParameter>().ToList());
                }
                else
                {
                    TaskDialog.Show("Fi2NG", "Parameter File Read but not Correct.\nPlease Verify or Create a new Configuration!");
                }
            }
        }

        /// <summary>
        /// Reads the older format, one flat list of standard entries in a file with a fixed name
        /// inside the given folder.
        /// </summary>
        void ImportConfigurationFromLegacyJSONFile(string configurationDirectory)
        {
            // The path is built from the folder and the fixed legacy name; a folder without that
            // file does nothing and shows no message.
            string selectFile = configurationDirectory + "\\" + parameterConfigurationFileName;

            if (File.Exists(selectFile))
            {
                parameterConfigurationFilePath = selectFile;
                var options = new JsonSerializerOptions
                {
                    WriteIndented = true
                };

                string jsonString = File.ReadAllText(selectFile);
                IList<StandardParameter> parameters = new List<StandardParameter>();
                try
                {
                    // The first matching entry with the old "LevelAtemp" spelling is renamed in
                    // the next step so that the lookup by "LevelATemp" finds it.
                    parameters = JsonSerializer.Deserialize<IList<StandardParameter>>(jsonString, options);

                    if (parameters.FirstOrDefault(p => p.Tag == "LevelAtemp") != null)
                    {
                        parameters.FirstOrDefault(p => p.Tag == "LevelAtemp").Tag = "LevelATemp";
                    }
                }
                catch (System.Exception ex)
                {
                    // After this message the list is still the empty default, so the count check
                    // below rejects it with a second message.
                    TaskDialog.Show("R", "Parameter File Read but not Correct.\nPlease Verify or Create a new Configuration!\n\n" + ex.Message);
                }

                // A legacy file holds one flat list of the 18 standard entries; any other count,
                // including the empty list left after a failed deserialization, is rejected with a
                // message.
                if (parameters.Count == 18)
                {
                    // As with the standard import, the 18 entries must cover every fixed tag, or
                    // the lookups in MatchConfigurationManager throw.
                    MatchConfigurationManager(parameters.Cast<IParameter>().ToList());
                }
                else
                {
                    TaskDialog.Show("Fi2NG", "Parameter File Read but not Correct.\nPlease Verify or Create a new Configuration!");
                }
            }
        }

        /// <summary>
        /// Same steps as ButtonCreateCQParameters, using the FM shared parameter file, group and
        /// names.
        /// </summary>
        public void ButtonCreateFMParameters()
        {
            string fi2ngAssemblyPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // The FM file is expected beside the add-in assembly, next to the CQ file used by the
            // other button.
            string path = fi2ngAssemblyPath + "\\" + @"FM_Fi2XML_Export.txt";

            if (File.Exists(path))
            {
                ConfigurationManager.uiApp.Application.SharedParametersFilename = path;
                DefinitionFile file = ConfigurationManager.uiApp.Application.OpenSharedParameterFile();

                Category categoryR = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_Rooms);
                Category categoryDC = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_DetailComponents);
                Category categoryL = ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_Levels);
                // The group and every definition name below must exist in this file exactly as
                // written; get_Item returns null for a missing name, and the binding calls that
                // follow then fail.
                DefinitionGroup group = file.Groups.get_Item("Fi2XMLExportGroup");
                // Twenty definitions bound to Rooms only; Extra, Document Author, Function, Room
                // Height and Status are bound but not assigned to any row.
                IList<string> paramR = new List<string>() { "FM Extra", "FM Building Designation", "FM Level GUID", "FM Building GUID", "FM Document Author", "FM Property Name", "FM BTA Area", "FM Function", "FM Building Name", "FM Room Height", "FM Property GUID", "FM Status", "FM BRA Area", "FM Level Name", "FM Property Designation", "FM Level Designation", "FM NTA Area", "FM ATemp", "FM Zone Name", "FM Zone Area" };
                // Bound to Detail Items and Rooms, so "FM Room GUID" fits the "Rooms + Detail
                // Items" row and "FM Area Class" fits the Detail Items row.
                IList<string> paramDCR = new List<string>() { "FM Area Class", "FM Room GUID" };
                // Bound to Levels only, matching the Level ATemp row's "Levels" category.
                IList<string> paramL = new List<string>() { "FM Level ATemp" };

                // A throw before Commit leaves the using block to dispose the transaction, which
                // rolls back every binding made so far.
                using (Transaction transaction = new Transaction(ConfigurationManager.doc, "Fi2NG - Create Parameters"))
                {
                    transaction.Start();
                    CategorySet categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryR);
                    foreach (string p in paramR)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryL);
                    foreach (string p in paramL)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    categories = ConfigurationManager.uiApp.Application.Create.NewCategorySet();
                    categories.Insert(categoryDC);
                    categories.Insert(categoryR);
                    foreach (string p in paramDCR)
                    {
                        Definition definition = group.Definitions.get_Item(p);
                        ConfigurationManager.doc.ParameterBindings.Insert(definition, ConfigurationManager.uiApp.Application.Create.NewInstanceBinding(categories), GroupTypeId.Text);
                    }
                    transaction.Commit();
                }

                // Each row's name is set before the choice lists are refreshed; the names become
                // valid choices once UpdateConfigurationParameters runs below.
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName = "FM Room GUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName = "FM Zone Name";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName = "FM Zone Area";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomATemp").ParameterName = "FM ATemp";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName = "FM NTA Area";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName = "FM BRA Area";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName = "FM BTA Area";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName = "FM Area Class";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName = "FM Building GUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName = "FM Building Designation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName = "FM Building Name";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName = "FM Property GUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName = "FM Property Designation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName = "FM Property Name";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName = "FM Level GUID";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName = "FM Level Designation";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName = "FM Level Name";
                ConfigurationParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName = "FM Level ATemp";
                
                // Re-adding the same objects raises collection notifications so views redraw the
                // renamed rows.
                IList<ConfigurationParameter> parameterslist = new List<ConfigurationParameter>();
                foreach (ConfigurationParameter configurationParameter in ConfigurationParameters)
                {
                    parameterslist.Add(configurationParameter);
                }
                ConfigurationParameters.Clear();
                foreach (ConfigurationParameter p in parameterslist)
                {
                    ConfigurationParameters.Add(p);
                }

                // The same order as in the CQ button applies: refresh the definition lists,
                // rebuild the choices, then copy the names to the manager.
                GetModelParameters();
                UpdateConfigurationParameters();
                MatchConfigurationManager(ConfigurationParameters.ToList());
                ConfigurationManager.RefreshCustomParameters();
                RaisePropertyChanged("CustomConfigurationParameters");
            }
            else
            {
                // Nothing is bound or renamed when the FM file is missing.
                TaskDialog.Show("Fi2NG", "Could not find Parameter file!");
            }
        }

        /// <summary>
        /// Copies the current choices to the manager before the window is asked to close.
        /// OnRequestClose is invoked without a null check, so a handler must be attached.
        /// </summary>
        public void ButtonClose()
        {
            // Whatever each row holds is copied, including the "<Not Selected>" placeholder text,
            // which is written to the manager unchanged.
            MatchConfigurationManager(ConfigurationParameters.ToList());
            // The sender is this model and the arguments carry no data.
            OnRequestClose(this, new EventArgs());
        }

        /// <summary>
        /// Copies each row's ParameterName into the manager's standard parameter with the same tag.
        /// Both lists must contain all 18 tags, since a missing one makes FirstOrDefault return
        /// null and throw.
        /// </summary>
        private void MatchConfigurationManager(IList<IParameter> parameters)
        {
            // Each line copies one tag's name from the given list to the manager's entry with the
            // same tag. For example, a row tagged RoomNTA holding "CQ_NTA" makes the manager's
            // RoomNTA entry "CQ_NTA". When a tag occurs more than once, only the first match on
            // each side is used.
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomATemp").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomATemp").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName = parameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName = parameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName = parameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName = parameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName = parameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName = parameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName = parameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName = parameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName;
            // Every assignment stands alone, so the order of these 18 lines does not affect the
            // result.
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName = parameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName = parameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName;
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName = parameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName;
            // Entries in the given list with tags outside these 18 are ignored.
            ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName = parameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName;
        }
    }
}
