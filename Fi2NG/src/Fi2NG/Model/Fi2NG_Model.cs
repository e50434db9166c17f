/*
 * Drives a room-area dialog for a Revit document. It reads every room with positive area into
 * Fi2Room wrappers, fills them from the configured shared parameters, and filters them into the
 * list the UI binds to. It loads a location XML of property, building and plan entries into three
 * cascading combo lists. Commands create plan view types and per-level plans, draw filled-region
 * previews for BTA, BRA and NTA outlines, delete those previews, write GUIDs and location data to
 * rooms, export per phase, and on close copy region areas into room and level parameters. State is
 * shared through the static ConfigurationManager (document, parameter map, filters) and the
 * all_fi2rooms, previewRegions and xml_plans lists. Most commands end by rereading regions, then
 * calling RefreshAllFi2Rooms and RefreshUI so the bound list matches the model.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Collections.ObjectModel; 
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

//ViewModels
using Fi2NG.Model.Classes;
using Fi2NG.ViewModel;
using Fi2NG.Model.Data;
using Fi2NG.View;
using Fi2NG.Model.Parameters;

using System.Text.RegularExpressions;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Security.Cryptography.X509Certificates;
using System.Linq.Expressions;
using System.Reflection;
using System.Security.Policy;
using System.Windows.Media;
using Microsoft.Win32;
using System.Xml.Linq;

namespace Fi2NG.Model
{
    /// <summary>
    /// Model behind the main window. It raises PropertyChanged with names such as "Fi2Rooms",
    /// "ExportEnabled", "Combos", "RegExFilter" and "RegExMinusFilter", and raises OnRequestClose
    /// from CloseApplication.
    /// </summary>
    public class Fi2NG_Model : INotifyPropertyChanged
    {
        //UI PROPERTIES

        #region UI PROPERTIES

        #region COMBO DATA

        public ObservableCollection<ComboItem> combolevels;
        /// <summary>
        /// Phase list built without checkboxes: index 0 is the "&lt; All &gt;" row, which RefreshUI
        /// treats as no phase filter, and real phases start at index 1.
        /// </summary>
        public ObservableCollection<ComboItem> combophases;
        /// <summary>
        /// Always three rows in the fixed order BTA, BRA, NTA; CreatePreviews and DeletePreviews
        /// address them by index 0, 1 and 2, so reordering this list changes which area class each
        /// index means.
        /// </summary>
        public ObservableCollection<ComboItem> comboareatypes;
        /// <summary>
        /// Holds a single "Save To Rooms" row; CloseApplication reads only its first item to decide
        /// whether areas are written back to the model.
        /// </summary>
        public ObservableCollection<ComboItem> combocloseoptions;

        #endregion

        /// <summary>
        /// Level filter mode: 0 means all levels, 1 means only the ticked rows in combolevels, and
        /// any higher value picks that one level. check_level_filter and CreateFloorPlanByAreaTypes
        /// both read it this way.
        /// </summary>
        public int selectedlevelindex = 0;
        /// <summary>
        /// Index into combophases; 0 lets every phase through, any other value is compared by phase
        /// name in RefreshUI.
        /// </summary>
        public int selectedphaseindex = 0;

        #region SPECIFIC XML SELECTION

        /// <summary>
        /// Indexes the sorted comboproperties list. UpdateXmlCombos filters buildings by the entry
        /// at this index and planes by this and selectedbuildingindex, so both must point at
        /// existing rows before lower lists are rebuilt.
        /// </summary>
        public int selectedpropertyindex = 0;
        public int selectedbuildingindex = 0;
        public int selectedplaneindex = 0;

        #endregion : SPECIFIC XML SELECTION

        /// <summary>
        /// Set by RefreshUI: true only when preview regions exist in the project and every listed
        /// room carries all three location GUIDs.
        /// </summary>
        public bool export_enabled = false;
        /// <summary>
        /// Once true, RefreshUI stops resetting each room's Selected flag from the pre-selection,
        /// so manual choices survive later refreshes.
        /// </summary>
        public bool selectionDone = false;
        public double currentprogress = 0;
       

        public event PropertyChangedEventHandler PropertyChanged;
        public event EventHandler OnRequestClose;
        /// <summary>
        /// Notifies bound views by property name; the names used here do not have to match fields
        /// of this class.
        /// </summary>
        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        /// <summary>
        /// The filtered subset of all_fi2rooms shown in the UI. RefreshUI clears and refills this
        /// same instance, so bindings keep one collection.
        /// </summary>
        public ObservableCollection<Fi2Room> fi2rooms = new ObservableCollection<Fi2Room>();

        /// <summary>
        /// Every room with area above zero, regardless of UI filters. Zone sums, level sums, area
        /// write-back and BRA clipping all work on this full list, not on the filtered one.
        /// </summary>
        private IList<Fi2Room> all_fi2rooms = new List<Fi2Room>();

        //Check for Preview regions that might already exist in the project
        private IList<PreviewRegion> previewRegions = new List<PreviewRegion>();

        //Stash the Xml of Fi2 Location File
        private IList<XMLPlan> xml_plans =new List<XMLPlan>();

        #region UI PROPERTIES - AREA COMBOS
        /// <summary>
        /// UpdateXmlCombos replaces this instance with a sorted copy instead of reordering it, so
        /// any holder of the earlier reference keeps the unsorted items.
        /// </summary>
        public ObservableCollection<ComboItem> comboproperties = new ObservableCollection<ComboItem>();
        public ObservableCollection<ComboItem> combobuildings = new ObservableCollection<ComboItem>();
        public ObservableCollection<ComboItem> comboplanes = new ObservableCollection<ComboItem>();
        #endregion

        /// <summary>
        /// Remembered between export dialogs: GetExportConfiguration passes the current value in
        /// and stores the user's choice back.
        /// </summary>
        private ExportOptions.ExportOrientation exportOrientation = ExportOptions.ExportOrientation.Internal;

        /// <summary>
        /// Like exportOrientation, this carries the last chosen export format into the next export
        /// dialog.
        /// </summary>
        private ExportOptions.ExportFormat exportFormat = ExportOptions.ExportFormat.Fi2XMLv131Telsatra;


        #endregion




        /// <summary>
        /// The order of steps matters. Every helper reads the document and parameter map from
        /// ConfigurationManager, so it is initialised first. Rooms are read before preview regions,
        /// and both exist before RefreshAllFi2Rooms links regions to rooms and sums zones.
        /// </summary>
        public Fi2NG_Model(ExternalCommandData commandData)
        {
            ConfigurationManager.Initialize(commandData);


            #region Combo Lists

            //LEVELS
            FillComboList(BuiltInCategory.OST_Levels, combolevels = new ObservableCollection<ComboItem>(), true);
            // Phases get no checkbox column and no "< Selected >" row, unlike levels. That is why
            // selectedphaseindex 0 means all phases and real phases start at 1.
            FillComboList(BuiltInCategory.OST_Phases, combophases = new ObservableCollection<ComboItem>(), false);
            FillAreaTypesCombo(comboareatypes = new ObservableCollection<ComboItem>());
            FillCloseOptionsCombo(combocloseoptions = new ObservableCollection<ComboItem>());


            #endregion

            #region XML DATA

            // The location combos are only filled when the remembered file still exists; otherwise
            // they stay empty until LoadXml is used.
            if (File.Exists(ConfigurationManager.fi2XmlLocationFilePath))
            {
                FillXmlPlans(ConfigurationManager.fi2XmlLocationFilePath);
                // FillXmlPlans already rebuilds the combos when the file yields plans; this call
                // runs the same rebuild again, and does nothing when xml_plans is empty.
                UpdateXmlCombos(true, true, true);
            }

            #endregion

            #region INITIALIZE FI2 ROOM LIST
            // Wrappers must exist before GetPreviewRegions and RefreshAllFi2Rooms, because regions
            // are attached to the rooms in all_fi2rooms by GUID and phase.
            GetAllFi2Rooms();



            GetPreviewRegions();



            RefreshAllFi2Rooms();

            RefreshUI();
            #endregion
        }

        /// <summary>
        /// Replaces all_fi2rooms with new wrappers, so any preview links or selection held on the
        /// old wrappers are dropped. Rooms whose Area is zero never get a wrapper and so never
        /// appear in any list, total or write-back.
        /// </summary>
        private void GetAllFi2Rooms() 
        {
            all_fi2rooms = new List<Fi2Room>();
            foreach (var v in Utilities.getElements_of_category(BuiltInCategory.OST_Rooms, ConfigurationManager.doc).Where(r => (r as global::Autodesk.Revit.DB.Architecture.Room).Area > 0).ToList())
            {
                // Each wrapper is filled from the configured parameters right away, so GUID, Zone
                // and the location designations are ready before filters or region matching use
                // them.
                Fi2Room newItem = new Fi2Room(ConfigurationManager.doc,v);
                UpdateFi2RoomXMLParameters(newItem);

                all_fi2rooms.Add(newItem);
            }
        }
        /// <summary>
        /// Rereads parameter values into the existing wrappers without rebuilding them, and marks
        /// each as Selectable; used after GUIDs or location data have been written to the rooms.
        /// </summary>
        private void UpdateAllFi2RoomsXMLParameters()
        {
            foreach (var room in all_fi2rooms)
            {
                UpdateFi2RoomXMLParameters(room);
                room.Selectable = true;
            }
        }
        /// <summary>
        /// Copies six configured values from the element into the wrapper, then builds an XMLPlan.
        /// Designations come from the wrapper values just set; names and GUIDs are read directly
        /// from the element. RefreshUI later checks that plan's three GUIDs to decide whether
        /// export is enabled.
        /// </summary>
        private void UpdateFi2RoomXMLParameters(Fi2Room fi2Room) 
        {
            var eRoom = ConfigurationManager.doc.GetElement(fi2Room.Id);

            set_string_xml_parameter<Fi2Room>("RoomGUID", eRoom, fi2Room, x => x.GUID);
            set_string_xml_parameter<Fi2Room>("RoomZone", eRoom, fi2Room, x => x.Zone);
            set_string_xml_parameter<Fi2Room>("PropertyDesignation", eRoom, fi2Room, x => x.Property);
            set_string_xml_parameter<Fi2Room>("BuildingDesignation", eRoom, fi2Room, x => x.Building);
            set_string_xml_parameter<Fi2Room>("LevelDesignation", eRoom, fi2Room, x => x.Plane);
            set_bool_xml_parameter<Fi2Room>("RoomATemp", eRoom, fi2Room, x => x.ATemp);

            var xmlRoom = new XMLPlan();

            // Because the designation is taken from the wrapper, an unconfigured tag shows the
            // placeholder error text here, whereas the names and GUIDs below become null in the
            // same situation.
            xmlRoom.Fastighetsbeteckning = fi2Room.Property;
            xmlRoom.Fastighetsbeskrivning = get_string_xml_parameter("PropertyName", eRoom);
            xmlRoom.Fastighets_GUID = get_string_xml_parameter("PropertyGUID", eRoom);

            xmlRoom.Byggnadsbeteckning = fi2Room.Building;
            xmlRoom.Byggnadsbeskrivning = get_string_xml_parameter("BuildingName", eRoom);
            xmlRoom.Byggnads_GUID = get_string_xml_parameter("BuildingGUID", eRoom);

            xmlRoom.Planbeteckning = fi2Room.Plane;
            xmlRoom.Planbenämning = get_string_xml_parameter("LevelName", eRoom);
            xmlRoom.Plan_GUID = get_string_xml_parameter("LevelGUID", eRoom);

            fi2Room.XMLPlan = xmlRoom;
        }
        /// <summary>
        /// Returns null when the tag is missing from the configuration, its parameter name is
        /// empty, or the element has no such parameter; otherwise it returns the parameter's
        /// AsString value.
        /// </summary>
        private string get_string_xml_parameter(string parameterTag, Element room) 
        {
            var confParam = ConfigurationManager.standardParameters.FirstOrDefault(p=>p.Tag == parameterTag);
            if (confParam != null && !String.IsNullOrEmpty(confParam.ParameterName))
            {
                var param = room.LookupParameter(confParam.ParameterName);
                if (param != null) 
                {
                    return param.AsString();
                } else
                {
                    return null;
                }
                
            } else
            {
                return null;
            }
        }
        /// <summary>
        /// The selector must be a plain property access such as x =&gt; x.GUID. The body is cast to
        /// MemberExpression and the member to PropertyInfo, so a field or computed lambda throws
        /// InvalidCastException. A string-storage parameter value is written through reflection;
        /// every other outcome writes the placeholder text.
        /// </summary>
        private void set_string_xml_parameter<TTarget>(string parameterTag, Element element, TTarget target, Expression<Func<TTarget, string>> outExpr)
        {
            var confParam = ConfigurationManager.standardParameters.FirstOrDefault(p => p.Tag == parameterTag);
            var memberExpression = (MemberExpression)outExpr.Body;
            var prop = (PropertyInfo)memberExpression.Member;
            if (confParam != null && !String.IsNullOrEmpty(confParam.ParameterName))
            {
                var param = element.LookupParameter(confParam.ParameterName);
                if (param != null)
                {
                    // A parameter that exists but stores an integer or double falls through to the
                    // placeholder. For example, an integer RoomZone parameter makes Zone read
                    // "<Parameter Error - Please Configure!>".
                    if (param.StorageType.Equals(StorageType.String)) //Only String parameters are Xml String SHARED Parameters
                    {
                        prop.SetValue(target, param.AsString());
                        return;
                    } 
                } 
                // Reached when the configured parameter is missing on the element or is not string
                // storage.
                prop.SetValue(target, "<Parameter Error - Please Configure!>");
                return;
            }
            else
            {
                prop.SetValue(target, "<Parameter Error - Please Configure!>");
                return;
            }
        }
        /// <summary>
        /// Gives true only when the parameter's integer value is exactly 1, as a ticked Yes/No
        /// parameter stores. Any other value, a missing parameter, or an unconfigured tag all give
        /// false, so a bad configuration silently counts rooms as outside ATemp.
        /// </summary>
        private void set_bool_xml_parameter<TTarget>(string parameterTag, Element element, TTarget target, Expression<Func<TTarget, bool>> outExpr)
        {
            var confParam = ConfigurationManager.standardParameters.FirstOrDefault(p => p.Tag == parameterTag);
            var memberExpression = (MemberExpression)outExpr.Body;
            var prop = (PropertyInfo)memberExpression.Member;

            if (confParam != null && !String.IsNullOrEmpty(confParam.ParameterName))
            {
                var param = element.LookupParameter(confParam.ParameterName);
                if (param != null)
                {
                    if (param.AsInteger() == 1)
                    {
                        prop.SetValue(target, true); //Set to true
                        return;
                    }
                    else 
                    {
                        prop.SetValue(target, false);
                        return;
                    }
                }
                else 
                {
                    prop.SetValue(target, false);
                    return;
                }
            }
            else
            {
                prop.SetValue(target, false);
                return;
            }
        }
        /// <summary>
        /// Sums BRA over all rooms that share a Zone value and stores the sum on each of them. For
        /// example, rooms of BRA 12 and 8 in zone "Z1" both get ZoneArea 20. It only runs when both
        /// the RoomZone and RoomZoneArea tags are configured.
        /// </summary>
        private void update_zone_areas() 
        {
            if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone")!=null)
            {
                if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea") != null)
                {
                    // Grouping uses the full room list, so rooms hidden by filters still count
                    // toward their zone. Rooms with a null zone, or with the placeholder error
                    // text, form one shared group.
                    var zone_groups = all_fi2rooms.GroupBy(r => r.Zone).ToList();
                    foreach(var zone_group in zone_groups)
                    {
                        var zarea = zone_group.Sum(r => r.BRA);
                        foreach (var zitem in zone_group)
                        {
                            zitem.ZoneArea = zarea;
                            // _ZoneArea holds the same sum after conversion by
                            // Utilities.convert_area, while ZoneArea keeps the raw value that
                            // update_areas_in_model writes.
                            zitem._ZoneArea = Utilities.convert_area(ConfigurationManager.doc, zarea);
                        }
                    }
                    
                }
                
            }
        }

        //PREVIEW REGIONS
        private void update_preview_regions()
        {
            // When no regions exist at all, rooms keep whatever PreviewRegions list they already
            // held. Callers that deleted regions rebuild the wrappers first, which gives empty
            // lists.
            if (previewRegions.Count > 0)
            {
                foreach (var fi2Room in all_fi2rooms)
                {
                    // Rooms without a GUID cannot be matched, because regions are tied to rooms
                    // only through the GUID parameter.
                    if (fi2Room.GUID != null && fi2Room.GUID != "")
                    {
                        // A region belongs to a room only if both the GUID and the phase of its
                        // owning plan match. The same room can therefore have separate regions in
                        // each phase.
                        fi2Room.PreviewRegions = previewRegions.Where(x => x.GUID == fi2Room.GUID && x.PhaseId.Equals(fi2Room.PhaseId)).ToList();
                        fi2Room.UpdatePreviewRegions();
                    }
                }
            }
        }
        /// <summary>
        /// Rebuilds previewRegions from every FilledRegion whose owner view is a plan and that has
        /// both a non-empty GUID and a non-empty area class. Regions in other view kinds are
        /// ignored. Nothing is read unless both the PreviewAreaClass and RoomGUID tags are
        /// configured.
        /// </summary>
        private void GetPreviewRegions()
        {
            previewRegions = new List<PreviewRegion>();


            if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass") != null)
            {
                if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID") != null)
                { // Don't bother checking for preview regions if there isn't the needed preview region parameters nor the Fi2 room guid parameters.

                    var collector = new FilteredElementCollector(ConfigurationManager.doc);
                    foreach (Element e in collector.OfClass(typeof(FilledRegion)).ToElements())
                    {
                        // A filled region is view-specific, and its phase is taken from this owner
                        // view, not from the region itself.
                        Autodesk.Revit.DB.View view = ConfigurationManager.doc.GetElement(e.OwnerViewId) as Autodesk.Revit.DB.View;

                        if (view is ViewPlan)
                        {
                            var parameter_areaclass = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName);

                            var parameter_guid = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName);

                            if (parameter_areaclass != null && parameter_guid != null)
                            {

                                string space_guid = parameter_guid.AsString();
                                string preview_areaclass = parameter_areaclass.AsString();

                                if ((space_guid != null && space_guid.Length > 0) && (preview_areaclass != null && preview_areaclass.Length > 0))
                                {
                                    
                                    // The plan's VIEW_PHASE value becomes the region's PhaseId;
                                    // regions whose view has no phase parameter are skipped.
                                    var param_phase = view.get_Parameter(BuiltInParameter.VIEW_PHASE);

                                    if (param_phase != null)
                                    {
                                        var newPreview = new PreviewRegion();
                                        newPreview.Id = e.Id;
                                        // HOST_AREA_COMPUTED is in Revit internal area units;
                                        // update_areas_in_model later writes this number directly
                                        // into the room area parameters.
                                        newPreview.Area = e.get_Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble();
                                        newPreview.AreaClass = parameter_areaclass.AsString();
                                        newPreview.GUID = parameter_guid.AsString();
                                        newPreview.PhaseId = param_phase.AsElementId();
                                        previewRegions.Add(newPreview);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return;
        }

        //COMBO LISTS
        private void FillComboList(BuiltInCategory builtInCategory, ObservableCollection<ComboItem> combos, bool checkboxes)
        {
            // Elements are sorted by name, then preceded by an "< All >" row and, for the level
            // list, a "< Selected >" row, both with an invalid id. When the category holds no
            // elements the list stays completely empty.
            IList<Element> eList = Utilities.getElements_of_category(builtInCategory, ConfigurationManager.doc);

            eList = eList.OrderBy(e => e.Name).ToList();

            if (eList.Count > 0)
            {

                ComboItem firstItem = new ComboItem();
                firstItem.Id = ElementId.InvalidElementId;
                firstItem.Text = "< All >";
                firstItem.Name = "< All >";
                // Placeholder rows hide their checkbox. Real rows show one only when checkboxes is
                // true, and check_level_filter reads Selected on those rows in "< Selected >"
                // mode.
                firstItem.Visibility = "Collapsed";
                combos.Add(firstItem);

                if (checkboxes)
                {
                    firstItem = new ComboItem();
                    firstItem.Id = ElementId.InvalidElementId;
                    firstItem.Text = "< Selected >";
                    firstItem.Name = "< Selected >";
                    firstItem.Visibility = "Collapsed";
                    combos.Add(firstItem);
                }

                foreach (var item in eList)
                {
                    var newItem = new ComboItem();
                    newItem.Id = item.Id; //Saving the item Id
                    newItem.Text = item.Name;
                    newItem.Name = item.Name;
                    if (checkboxes)
                    {
                        newItem.Visibility = "Visible";
                    }
                    else
                    {
                        newItem.Visibility = "Collapsed";
                    }

                    combos.Add(newItem);
                }


            }

        }

        /// <summary>
        /// All three area types start ticked, so a new session creates and deletes previews for
        /// BTA, BRA and NTA unless the user unticks some.
        /// </summary>
        private void FillAreaTypesCombo(ObservableCollection<ComboItem> combos)
        {

            var area_types = new List<string>();

            area_types.Add("BTA");
            area_types.Add("BRA");
            area_types.Add("NTA");


            foreach (var area_type in area_types)
            {
                var newType = new ComboItem();
                newType.Id = ElementId.InvalidElementId;
                newType.Text = area_type;
                newType.Name = area_type;
                newType.Selected = true;

                combos.Add(newType);
            }
        }
        /// <summary>
        /// The single option starts ticked, so closing writes areas to rooms and levels unless the
        /// user unticks it.
        /// </summary>
        private void FillCloseOptionsCombo(ObservableCollection<ComboItem> combos) 
        {
         
            var close_options = new List<string>();
            close_options.Add("Save To Rooms");

            foreach (var option in close_options)
            {
                var newOption = new ComboItem();
                newOption.Id = ElementId.InvalidElementId;
                newOption.Text = option;
                newOption.Name = option;
                newOption.Selected = true;

                combos.Add(newOption);
            }
        }
        /// <summary>
        /// Reads each direct child element named "plan" of the file's root. A missing child element
        /// yields null through the explicit string conversion. The list is cleared first, so a file
        /// without plans leaves xml_plans empty, while the combos keep their old rows because
        /// UpdateXmlCombos returns early on an empty list.
        /// </summary>
        public void FillXmlPlans(string filename)
        {
            xml_plans.Clear();

            foreach (var e in XElement.Load(filename).Elements("plan").ToList())
            {

                var xml_plan = new XMLPlan();

                xml_plan.Fastighetsbeteckning = (string)e.Element("Fastighetsbeteckning");
                xml_plan.Fastighetsbeskrivning = (string)e.Element("Fastighetsbeskrivning");
                xml_plan.Fastighets_GUID = (string)e.Element("Fastighets_GUID");

                xml_plan.Byggnadsbeteckning = (string)e.Element("Byggnadsbeteckning");
                xml_plan.Byggnadsbeskrivning = (string)e.Element("Byggnadsbeskrivning");
                xml_plan.Byggnads_GUID = (string)e.Element("Byggnads_GUID");

                xml_plan.Planbeteckning = (string)e.Element("Planbeteckning");
                xml_plan.Planbenämning = (string)e.Element("Planbenämning");
                xml_plan.Plan_GUID = (string)e.Element("Plan_GUID");

                this.xml_plans.Add(xml_plan);
            }

            if (xml_plans.Count > 0)
            {

                // Indices are reset before the rebuild so the building and plane filters start
                // from the first rows of the new lists, not from positions in a previous file.
                selectedpropertyindex = 0;
                selectedbuildingindex = 0;
                selectedplaneindex = 0;

                UpdateXmlCombos(true, true, true); //Update all Combo Boxes

            }
        }
        /// <summary>
        /// Rebuilds the cascading combos; the flags choose which levels are rebuilt. The building
        /// rebuild reads comboproperties at selectedpropertyindex, and the plane rebuild reads both
        /// upper selections, so a lower list may only be rebuilt alone when the upper lists already
        /// hold the intended choice. Entries are grouped by GUID, and the first entry supplies the
        /// shown text and name.
        /// </summary>
        public void UpdateXmlCombos(bool fastighet, bool byggnad, bool planer)
        {
            if (xml_plans.Count > 0)
            {


                if (fastighet)
                {


                    comboproperties.Clear();

                    // Entries sharing a property GUID collapse into one row, even when their
                    // designations differ, and entries with a null GUID form one row together.
                    foreach (var properties in xml_plans.GroupBy(x => x.Fastighets_GUID).ToList())
                    {
                        var newProp = new ComboItem();
                        newProp.Text = properties.First().Fastighetsbeteckning;
                        newProp.Name = properties.First().Fastighetsbeskrivning;

                        newProp.GUID = properties.First().Fastighets_GUID;

                        comboproperties.Add(newProp);
                    }

                    //SORT THE COMBOLIST
                    comboproperties = new ObservableCollection<ComboItem>(comboproperties.OrderBy(o => o.Text));


                    //SET THE SELECTED INDEX
                    int index = 0;
                    // Looks for the row whose Text equals the property remembered from the last
                    // session. When nothing matches and the list is not empty, the loop ends with
                    // index equal to the row count and selectedpropertyindex keeps its earlier
                    // value, for example 1 stays 1.
                    foreach (var item in comboproperties)
                    {
                        if (ConfigurationManager.previous_property == item.Text)
                        {
                            selectedpropertyindex = index;
                            break;
                        }
                        index += 1;
                    }
                    // index is 0 only when the first row matched or the list is empty; both cases
                    // resolve to 0.
                    if (index == 0 || selectedpropertyindex == -1)
                    {
                        selectedpropertyindex = 0;
                    }


                }

                if (byggnad)
                {


                    combobuildings.Clear();

                    // Only buildings under the currently selected property GUID are listed, so
                    // this needs comboproperties to hold a row at selectedpropertyindex.
                    foreach (var buildings in xml_plans.Where(p => p.Fastighets_GUID == comboproperties[selectedpropertyindex].GUID).GroupBy(x => x.Byggnads_GUID).ToList())
                    {
                        var newBuild = new ComboItem();
                        newBuild.Text = buildings.First().Byggnadsbeteckning;
                        newBuild.Name = buildings.First().Byggnadsbeskrivning;

                        newBuild.GUID = buildings.First().Byggnads_GUID;

                        combobuildings.Add(newBuild);
                    }

                    //SORT THE COMBOLIST
                    combobuildings = new ObservableCollection<ComboItem>(combobuildings.OrderBy(o => o.Text));


                    // Unlike the property list, the building index is reset here, so a remembered
                    // building that is no longer present falls back to the first row.
                    selectedbuildingindex = 0;
                    {
                        int index = 0;
                        foreach (var item in combobuildings)
                        {
                            if (ConfigurationManager.previous_building == item.Text)
                            {
                                selectedbuildingindex = index;
                                break;
                            }
                            index += 1;
                        }
                        if (index == 0 || selectedbuildingindex == -1)
                        {
                            selectedbuildingindex = 0;
                        }
                    }

                }
                if (planer)
                {
                    comboplanes.Clear();

                    // Plans are filtered by both the property GUID and the building GUID, so a
                    // plan GUID reused under another building is listed separately.
                    foreach (var plans in xml_plans.Where(p => p.Fastighets_GUID == comboproperties[selectedpropertyindex].GUID && p.Byggnads_GUID == combobuildings[selectedbuildingindex].GUID).GroupBy(x => x.Plan_GUID).ToList())
                    {
                        var newPlane = new ComboItem();
                        newPlane.Text = plans.First().Planbeteckning;
                        newPlane.Name = plans.First().Planbenämning;

                        newPlane.GUID = plans.First().Plan_GUID;

                        comboplanes.Add(newPlane);
                    }

                    //SORT THE COMBOLIST
                    comboplanes = new ObservableCollection<ComboItem>(comboplanes.OrderBy(o => o.Text));


                    // As with buildings, a remembered plan name that is not found falls back to
                    // the first row.
                    selectedplaneindex = 0;
                    {
                        int index = 0;
                        foreach (var item in comboplanes)
                        {
                            if (ConfigurationManager.previous_plane == item.Text)
                            {
                                selectedplaneindex = index;
                                break;
                            }
                            index += 1;
                        }
                        if (index == 0 || selectedplaneindex == -1)
                        {
                            selectedplaneindex = 0;
                        }
                    }


                }

                // A single "Combos" notification covers all three lists and their indices after
                // whichever rebuilds ran.
                RaisePropertyChanged("Combos");
            }
        }

        //FUNCTIONS
        private void check_room_params()
        {
            // Inspects only the first room of the filtered list, selected or not, and every tag
            // here must be configured for the lookups to succeed. Missing parameters are reported
            // in a dialog, but the caller carries on.
            var e = ConfigurationManager.doc.GetElement(fi2rooms.First().Id);

            var param_guid = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName);
            var param_zone = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName);
            var param_bta = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName);
            var param_bra = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName);
            var param_nta = e.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName);
            var msg = "";
            if (param_guid == null) { msg += "Room GUID Parameter" + "\n"; }
            if (param_zone == null) { msg += "Room Zone Parameter" + "\n"; }
            if (param_bra == null) { msg += "Room BRA Parameter" + "\n"; }
            if (param_bta == null) { msg += "Room BTA Parameter" + "\n"; }
            if (param_nta == null) { msg += "Room NTA Parameter" + "\n"; }
            if (msg.Length > 0)
            {
                TaskDialog.Show("Failure", "Parameters are missing on Rooms:" + "\n" + msg);
            }

        }
        /// <summary>
        /// Calls RefreshUI first, then writes everything in one transaction. For every room in
        /// all_fi2rooms with a GUID, regardless of filters or selection, it stores the linked BTA,
        /// BRA and NTA region areas, or 0.0 when a region is missing. It then writes zone sums to
        /// rooms and ATemp sums to levels.
        /// </summary>
        public void update_areas_in_model()
        {
         
            RefreshUI();

            using (Transaction transaction = new Transaction(ConfigurationManager.doc))
            {
                if (transaction.Start("Fi2NG - Update Area Information") == TransactionStatus.Started)
                {
                    #region UPDATE ROOM
                    foreach (var fi2Room in all_fi2rooms)
                    {

                        if (fi2Room.GUID != null && fi2Room.GUID != string.Empty)
                        {
                            var room = ConfigurationManager.doc.GetElement(fi2Room.Id);

                            // Each lookup needs its tag configured; a configured name that the
                            // room lacks gives a null parameter and that area is skipped.
                            var param_bta = room.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName);
                            var param_bra = room.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName);
                            var param_nta = room.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName);
                            if (param_bta != null)
                            {
                                if (fi2Room.bta_region != null)
                                {
                                    // The region's computed area goes straight in as a double, so
                                    // the room parameter must be an area-type parameter for the
                                    // value to make sense.
                                    param_bta.Set(fi2Room.bta_region.Area);
                                }
                                else
                                {
                                    // A missing region writes zero rather than leaving the old
                                    // value, so deleting a preview clears that area on the next
                                    // close.
                                    param_bta.Set(0.0);
                                }
                            }
                            if (param_bra != null)
                            {
                                if (fi2Room.bra_region != null)
                                {
                                    param_bra.Set(fi2Room.bra_region.Area);
                                }
                                else
                                {
                                    param_bra.Set(0.0);
                                }
                            }
                            if (param_nta != null)
                            {
                                if (fi2Room.nta_region != null)
                                {
                                    param_nta.Set(fi2Room.nta_region.Area);
                                }
                                else
                                {
                                    param_nta.Set(0.0);
                                }
                            }

                        }

                    }
                    #endregion

                    #region UPDATE ZONE


                    if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone") != null)
                    {
                        if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea") != null)
                        {
                            // This repeats the grouping of update_zone_areas but writes to the
                            // model: every room in a zone gets the same total of the wrappers' BRA
                            // values.
                            var zone_groups = all_fi2rooms.GroupBy(r => r.Zone).ToList();
                            foreach (var zone_group in zone_groups)
                            {
                                var zarea = zone_group.Sum(r => r.BRA);
                                foreach (var zitem in zone_group)
                                {
                                    var room = ConfigurationManager.doc.GetElement(zitem.Id);
                                    var param_zonearea = room.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZoneArea").ParameterName);
                                    if (param_zonearea != null)
                                    {
                                        param_zonearea.Set(zarea);
                                    }
                                }
                            }
                        }

                    }
                    #endregion

                    #region UPDATE LEVEL
                    if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomATemp") != null)
                    {
                        if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp") != null)
                        {
                            // Groups by the level name but writes to the element of the first
                            // room's LevelId. For example, ATemp rooms of BRA 30 and 20 plus a
                            // non-ATemp room of 15 on one level give that level 50.
                            var level_groups = all_fi2rooms.GroupBy(r => r.Level).ToList();
                            foreach (var level_group in level_groups)
                            {
                                // Only rooms whose ATemp flag read as true count; a level with no
                                // ATemp rooms still gets 0 written.
                                var level_a = level_group.Where(r => r.ATemp).Sum(r => r.BRA);
                                var level = ConfigurationManager.doc.GetElement(level_group.First().LevelId);
                                var param_levela = level.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName);
                                if (param_levela != null)
                                {
                                    param_levela.Set(level_a);
                                }
                            }
                        }

                    }


                    #endregion
                    // A failed commit only shows a dialog; the wrappers still hold the values that
                    // were meant to be written.
                    if (TransactionStatus.Committed != transaction.Commit())
                    {
                        TaskDialog.Show("Failure", "Could Not Copy Area Information!");
                    }
                }
            }
        }

        //VIEW AND REGIONS
        private ViewFamilyType GetViewFamilyTypeByAreaName(string areaname)
        {
            // Finds a floor-plan view family type by exact name. First throws when none matches,
            // so callers rely on CreateFloorPlanByAreaTypeTypes having created Fi2BTA, Fi2BRA and
            // Fi2NTA.
            FilteredElementCollector col = new FilteredElementCollector(ConfigurationManager.doc);
            var viewFamilyTypes = col.OfClass(typeof(ViewFamilyType)).ToElements();
            IList<ViewFamilyType> vftlist = new List<ViewFamilyType>();
            foreach (var vft in viewFamilyTypes)
            {
                if ((vft as ViewFamilyType).ViewFamily.Equals(ViewFamily.FloorPlan))
                {
                    vftlist.Add(vft as ViewFamilyType);
                }
            }
            var availableTypes = vftlist.Where(x => x.Name == areaname);

            return availableTypes.First();
        }
        private FilledRegion CreatePreview(Fi2Room fi2Room, ViewFamilyType view_family_type, Albenix_Utilities.XmlAreaType areaclass)
        {
            // A region can only be drawn in an existing plan of the given type for the room's
            // level and phase; with none, the method returns null and no parameters are set.
            IList<ViewPlan> viewplans = GetFloorPlansByAreaType(view_family_type, fi2Room.LevelId, fi2Room.PhaseId);

            if (viewplans.Count() > 0)
            {
                //CONTINUE WITH PREVIEW FOR BTA, BRA AND NTA
                var revit_room = ConfigurationManager.doc.GetElement(fi2Room.Id) as global::Autodesk.Revit.DB.Architecture.Room;

                List<CurveLoop> curveLoopList = new List<CurveLoop>();

                // The outline comes back as WPF path geometry in millimetres, which is why the
                // coordinates are converted around 304.8 below.
                PathGeometry room_pg = Albenix_Utilities.GetRoomSolids(ConfigurationManager.doc, fi2Room, areaclass);

                if (room_pg != null)
                {
                    if (areaclass == Albenix_Utilities.XmlAreaType.BRA)
                    { //ONLY APPLY ON LEVEL - BRA
                        // Only BRA outlines are clipped: thick wall cores and other zones on the
                        // same level are cut away, using walls visible in the first matching plan.
                        room_pg = cut_away_BRA(room_pg, fi2Room, viewplans.First());
                    }

                    foreach (PathFigure item in room_pg.Figures)
                    {
                        // The room's Z in feet is scaled by 304.8 so the helper works in
                        // millimetres; figures that give fewer than three points cannot form an
                        // area and are skipped.
                        List<XYZ> roomlinepts = Albenix_Utilities.CreatePointList(item, fi2Room.Location.Z * 304.8);
                        if (roomlinepts.Count > 2)
                        {
                            //Convert back to feet
                            for (int i = 0; i < roomlinepts.Count; i += 1)
                            {
                                // 304.8 millimetres per foot turns each point back into Revit
                                // internal units before curves are built.
                                roomlinepts[i] = roomlinepts[i] / 304.8;
                            }

                            CurveLoop loop = new CurveLoop();
                            foreach (Curve c in Albenix_Utilities.CreateCurveListClosed(roomlinepts))
                            {
                                loop.Append(c);
                            }
                            curveLoopList.Add(loop);
                        }
                    }
                }

                FilledRegion oFRegion = null;
                // When the outline yields no usable loops, or FilledRegion.Create rejects them,
                // the region is rebuilt from the room's finish boundary in the same plan.
                if (curveLoopList.Count > 0)
                {
                    try
                    {
                        oFRegion = FilledRegion.Create(ConfigurationManager.doc, get_hatch_type().Id, viewplans.First().Id, curveLoopList);

                    }
                    catch 
                    {
                        oFRegion = try_with_NTA_instead(revit_room, viewplans.First(), areaclass);
                    }
                }
                else
                {

                    oFRegion = try_with_NTA_instead(revit_room, viewplans.First(), areaclass);
                }
                return oFRegion;
            }
            return null;

        }

        /// <summary>
        /// Builds a region from the room's finish boundary and marks it, when it stands in for a
        /// non-NTA area, with a comment and an orange outline. Only the first boundary loop is used, so inner loops such
        /// as holes are dropped.
        /// </summary>
        private FilledRegion try_with_NTA_instead(Autodesk.Revit.DB.Architecture.Room revit_room, Autodesk.Revit.DB.View view, Albenix_Utilities.XmlAreaType areaclass) 
        {
            
           FilledRegion oFRegion = null;
            // WE TRY WITH NTA RATHER
            {
                List<CurveLoop> curveLoopList = new List<CurveLoop>();
                CurveLoop curveLoop = new CurveLoop();

                SpatialElementBoundaryOptions spatialElementBoundaryOptions = new SpatialElementBoundaryOptions();
                // Finish measures the boundary at wall faces, matching the NTA outline this
                // fallback stands in for.
                spatialElementBoundaryOptions.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

                IList<IList<BoundarySegment>> segments = revit_room.GetBoundarySegments(spatialElementBoundaryOptions);

                IList<Curve> cvSorted = SDK_CurveUtils.GetContiguousCurvesFromSelectedCurveElements(ConfigurationManager.doc, segments[0], false);


                // Append throws when a curve does not continue from the previous one; the empty
                // catch keeps the curves appended so far, leaving an open loop that is handled
                // below.
                try
                {
                    foreach (var item in cvSorted)
                    {
                        curveLoop.Append(item);
                    }
                }
                catch { }


                curveLoopList.Add(curveLoop);

                // A closed loop is tried directly; if the region still cannot be created, a small
                // circle marks the room instead.
                if (!curveLoopList.First().IsOpen()) //VALIDATE
                {
                    try 
                    {
                        oFRegion = FilledRegion.Create(ConfigurationManager.doc, get_hatch_type().Id, view.Id, curveLoopList);
                    } 
                    catch 
                    {
                        // The circle keeps its own red marking.
                        return create_circle_instead(revit_room, view);
                    }

                    if (areaclass != Albenix_Utilities.XmlAreaType.NTA)
                    {
                        oFRegion.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set("Failed - Replaced with NTA");
                        var otgs = new OverrideGraphicSettings();
                        otgs.SetProjectionLineColor(new global::Autodesk.Revit.DB.Color(255, 125, 0));
                        view.SetElementOverrides(oFRegion.Id, otgs);
                    }

                }
                else 
                {
                    var loop = curveLoopList.First();

                    // An open loop with a gap longer than the short-curve tolerance is closed with
                    // a straight line from its last end to its first start. Gaps at or below the
                    // tolerance are left as they are, and the loop then fails the IsOpen check.
                    if (loop.Last().GetEndPoint(1).DistanceTo(loop.First().GetEndPoint(0)) > ConfigurationManager.uiApp.Application.ShortCurveTolerance) 
                    {
                        var new_line = Autodesk.Revit.DB.Line.CreateBound(loop.Last().GetEndPoint(1), loop.First().GetEndPoint(0));
                        loop.Append(new_line);
                    }

                    if (!loop.IsOpen())
                    {
                        try
                        {
                            oFRegion = FilledRegion.Create(ConfigurationManager.doc, get_hatch_type().Id, view.Id, curveLoopList);

                        }
                        catch
                        {
                            return create_circle_instead(revit_room, view);
                        }
                        if (areaclass != Albenix_Utilities.XmlAreaType.NTA)
                        {
                            oFRegion.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set("Failed - Replaced with NTA");
                            var otgs = new OverrideGraphicSettings();
                            otgs.SetProjectionLineColor(new global::Autodesk.Revit.DB.Color(255, 125, 0));
                            view.SetElementOverrides(oFRegion.Id, otgs);
                        }
                    } 
                    else 
                    {
                        // With the loop still open, the room is marked with a circle so it keeps a
                        // visible, commented region.
                        oFRegion = create_circle_instead(revit_room, view);
                    }

                    
                }

                return oFRegion;
            }
        }

        /// <summary>
        /// Draws a circle from two half arcs of radius 2 internal units (609.6 mm) around the
        /// room's location point, with a red outline and a comment. Nothing here catches
        /// exceptions, so a failure leaves this method and the surrounding call.
        /// </summary>
        private FilledRegion create_circle_instead(Autodesk.Revit.DB.Architecture.Room revit_room, Autodesk.Revit.DB.View view) 
        {
            List<CurveLoop> curveLoopList = new List<CurveLoop>();
            CurveLoop curveLoop = new CurveLoop();

            Arc arc = Arc.Create((revit_room.Location as LocationPoint).Point, 2, 0, Math.PI, XYZ.BasisX, XYZ.BasisY);
            Arc arc2 = Arc.Create((revit_room.Location as LocationPoint).Point, 2, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY);

            curveLoop.Append(arc);
            curveLoop.Append(arc2);
            curveLoopList.Add(curveLoop);

            FilledRegion oFRegion = FilledRegion.Create(ConfigurationManager.doc, get_hatch_type().Id, view.Id, curveLoopList);
            oFRegion.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).Set("Failed - Replaced with Circle!");
            var otgs = new OverrideGraphicSettings();
            otgs.SetProjectionLineColor(new global::Autodesk.Revit.DB.Color(255, 0, 0));
            view.SetElementOverrides(oFRegion.Id, otgs);
            return oFRegion;
        }

        private PathGeometry cut_away_BRA(PathGeometry room_pg, Fi2Room fi2Room, ViewPlan viewplan)
        {
            
            // Starts empty, collects the union of other zones' outlines, and is subtracted from
            // the BRA outline last.
            PathGeometry other_zones_pg = new PathGeometry();


            // This reads all_fi2rooms, so rooms hidden by the current filters are subtracted as
            // well. XLA geometry is cached on each room after it is first computed.
            foreach (var fi2r in all_fi2rooms.Where(r => r.Zone!=fi2Room.Zone && r.LevelId == fi2Room.LevelId))
            {
                if (fi2r.XLAPathGeometry == null) 
                {
                    fi2r.XLAPathGeometry = Albenix_Utilities.GetRoomSolids(ConfigurationManager.doc, fi2r, Albenix_Utilities.XmlAreaType.XLA);
                }

                // Each union adds one room's XLA outline, so a room touching several other zones
                // loses all of their areas.
                other_zones_pg = Geometry.Combine(other_zones_pg, fi2r.XLAPathGeometry, GeometryCombineMode.Union, null);
            }


            // Only walls thicker than 300 mm (about 0.984 ft) are cut, and only walls collected in
            // the BRA plan count.
            foreach (var wall in Utilities.get_elements_of_category_in_view(BuiltInCategory.OST_Walls, viewplan, ConfigurationManager.doc).Where(e => e is global::Autodesk.Revit.DB.Wall).Cast<global::Autodesk.Revit.DB.Wall>().ToList().Where(w=>w.Width > 300 * (1.0 / 304.8)).ToList())
            {
                
                IList<XYZ> wall_polygon = new List<XYZ>(); //MM-MODE

                //WALL CUT POLYGON
                double cutdistance = (wall.Width / 2) - (150 * (1.0 / 304.8));
                // cutdistance is half the wall width minus 150 mm. For a 400 mm wall it is 50 mm,
                // so the strip removed is 100 mm wide around the location line, and 150 mm of each
                // wall face stays in the BRA outline.
                var curve = (wall.Location as LocationCurve).Curve;
                var origpoint1 = curve.GetEndPoint(0);
                var origpoint2 = curve.GetEndPoint(1);

                if ((wall.Location as LocationCurve).Curve is Autodesk.Revit.DB.Line)
                {
                    var line = curve as global::Autodesk.Revit.DB.Line;
                    // Direction crossed with Z gives the horizontal normal. The corners run
                    // start+n, start−n, end−n, end+n, so the four points go around a rectangle
                    // instead of crossing it; each is scaled to millimetres with Z dropped.
                    var offsetpoint1 = Autodesk.Revit.DB.Transform.CreateTranslation(line.Direction.CrossProduct(XYZ.BasisZ) * cutdistance).OfPoint(origpoint1);
                    var offsetpoint2 = Autodesk.Revit.DB.Transform.CreateTranslation(line.Direction.CrossProduct(XYZ.BasisZ).Negate() * cutdistance).OfPoint(origpoint1);

                    var offsetpoint3 = Autodesk.Revit.DB.Transform.CreateTranslation(line.Direction.CrossProduct(XYZ.BasisZ).Negate() * cutdistance).OfPoint(origpoint2);
                    var offsetpoint4 = Autodesk.Revit.DB.Transform.CreateTranslation(line.Direction.CrossProduct(XYZ.BasisZ) * cutdistance).OfPoint(origpoint2);

                    
                    wall_polygon.Add(new XYZ(offsetpoint1.X * 304.8, offsetpoint1.Y * 304.8, 0));
                    wall_polygon.Add(new XYZ(offsetpoint2.X * 304.8, offsetpoint2.Y * 304.8, 0));
                    wall_polygon.Add(new XYZ(offsetpoint3.X * 304.8, offsetpoint3.Y * 304.8, 0));
                    wall_polygon.Add(new XYZ(offsetpoint4.X * 304.8, offsetpoint4.Y * 304.8, 0));
                }
                else if ((wall.Location as LocationCurve).Curve is Autodesk.Revit.DB.Arc)
                {
                    var arc = curve as Arc;
                    // For arc walls the two offsets are tessellated. The inner points are added in
                    // reverse so the polygon runs out along one side and back along the other.
                    var offsetcurveExt = arc.CreateOffset(cutdistance, XYZ.BasisZ);
                    var offsetcurveInt = arc.CreateOffset(-cutdistance, XYZ.BasisZ);

                    IList<XYZ> exterior_points = offsetcurveExt.Tessellate();
                    IList<XYZ> interior_points = offsetcurveInt.Tessellate();

                    foreach (var p in exterior_points)
                    {
                        wall_polygon.Add(new XYZ(p.X * 304.8, p.Y * 304.8, 0));
                    }
                    foreach (var p in interior_points.Reverse())
                    {
                        wall_polygon.Add(new XYZ(p.X* 304.8, p.Y * 304.8, 0));
                    }

                }

                // Walls whose location curve is neither a line nor an arc leave the polygon empty
                // and are not cut.
                if (wall_polygon.Count > 2)
                {
                    var wall_pg = Albenix_Utilities.CreateGeometry(wall_polygon, new List<IList<XYZ>>());
                    room_pg = Geometry.Combine(room_pg, wall_pg, GeometryCombineMode.Exclude, null);

              
                }


            }

            // Other zones are removed after the walls, so overlaps between zones and wall cores
            // are subtracted only once.
            room_pg = Geometry.Combine(room_pg, other_zones_pg, GeometryCombineMode.Exclude, null);

            return room_pg; //clipped
        }
        private void set_region_parameters(FilledRegion filledRegion, Fi2Room fi2Room, string areaclass)
        {
            // Writes the room GUID and the area class onto the region so GetPreviewRegions can
            // find and classify it later. It relies on both parameters existing, which
            // CreatePreviews tests before drawing.
            filledRegion.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName).Set(fi2Room.GUID);
            filledRegion.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName).Set(areaclass);
        }

        //HELPER FUNCTIONSS
        private FilledRegionType get_hatch_type()
        {
            // Returns the filled region type named "FI2 Preview Region", creating it by
            // duplicating the first filled region type found, with a green foreground and masking
            // off. Creating it needs an open transaction, and it is looked up again on each call.
            FilteredElementCollector col = new FilteredElementCollector(ConfigurationManager.doc);

            var items = col.OfClass(typeof(FilledRegionType)).ToElements();

            var hatchType = items.FirstOrDefault(e => e.Name == "FI2 Preview Region") as FilledRegionType;

            if (hatchType == null)
            {
                hatchType = (items.First() as FilledRegionType).Duplicate("FI2 Preview Region") as FilledRegionType;
                hatchType.ForegroundPatternColor = new global::Autodesk.Revit.DB.Color(0, 255, 0);
                hatchType.IsMasking = false;

            }
            return hatchType;
        }
        private TextNoteType get_text_type()
        {
            // Returns the first text note type in the document, or null when there is none.
            FilteredElementCollector col = new FilteredElementCollector(ConfigurationManager.doc);

            var items = col.OfClass(typeof(TextNoteType)).ToElements();

            return items.FirstOrDefault() as TextNoteType;
        }

        //VIEWS
        private void CreateFloorPlanByAreaTypeTypes()
        {
            // Makes sure three floor-plan view family types named Fi2BTA, Fi2BRA and Fi2NTA exist.
            // Missing ones are duplicated from the first floor-plan type found, and their default
            // view template is cleared so new plans start without one. A transaction is opened
            // only when at least one is missing.
            FilteredElementCollector col = new FilteredElementCollector(ConfigurationManager.doc);
            var viewFamilyTypes = col.OfClass(typeof(ViewFamilyType)).ToElements();
            IList <ViewFamilyType> vftlist = new List<ViewFamilyType>();
            foreach (var vft in viewFamilyTypes)
            {
                if ((vft as ViewFamilyType).ViewFamily.Equals(ViewFamily.FloorPlan))
                {
                    vftlist.Add(vft as ViewFamilyType);
                }
            }

            if ((vftlist.Where(x => x.Name == "Fi2BTA")).Count() == 0 || (vftlist.Where(x => x.Name == "Fi2BRA")).Count() == 0 || (vftlist.Where(x => x.Name == "Fi2NTA")).Count() == 0)
            {
                using (Transaction t = new Transaction(ConfigurationManager.doc))
                {
                    if (t.Start("Fi2NG - Create Plan Types") == TransactionStatus.Started)
                    {
                        if (vftlist.Where(x => x.Name == "Fi2BTA").Count() == 0)
                        {
                            var item = vftlist[0].Duplicate("Fi2BTA");
                            var param_viewtemplate = item.get_Parameter(BuiltInParameter.DEFAULT_VIEW_TEMPLATE);
                            // An invalid id as the default template means plans created from this
                            // type get no template applied.
                            param_viewtemplate.Set(ElementId.InvalidElementId);
                        }
                        if (vftlist.Where(x => x.Name == "Fi2BRA").Count() == 0)
                        {
                            var item = vftlist[0].Duplicate("Fi2BRA");
                            var param_viewtemplate = item.get_Parameter(BuiltInParameter.DEFAULT_VIEW_TEMPLATE);
                            param_viewtemplate.Set(ElementId.InvalidElementId);
                        }
                        if (vftlist.Where(x => x.Name == "Fi2NTA").Count() == 0)
                        {
                            var item = vftlist[0].Duplicate("Fi2NTA");
                            var param_viewtemplate = item.get_Parameter(BuiltInParameter.DEFAULT_VIEW_TEMPLATE);
                            param_viewtemplate.Set(ElementId.InvalidElementId);
                        }

                        if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Create Plan Views!"); }
                    }
                }
            }
           
        }
        private IList<ViewPlan> GetFloorPlansByAreaType(ViewFamilyType area_type, ElementId levelid, ElementId phaseid)
        {
          
            // Returns plans whose generating level, VIEW_PHASE and type id all match. Plans
            // without a GenLevel are dropped before the level comparison, so it never dereferences
            // a null level.
            FilteredElementCollector collector = new FilteredElementCollector(ConfigurationManager.doc);
            ElementClassFilter filter = new ElementClassFilter(typeof(ViewPlan));
            IEnumerable<Element> elements = collector.WherePasses(filter);

            return elements.Cast<ViewPlan>().Where(x => x.GenLevel != null).Where(y => y.GenLevel.Id == levelid).Where(p => p.get_Parameter(BuiltInParameter.VIEW_PHASE).AsElementId() == phaseid).Where(z => z.GetTypeId() == area_type.Id).ToList();

        }
        private ElementId GetCreatePhaseFilter()
        {
            // Finds the phase filter named "Fi2" or creates it. Creation must happen inside an
            // open transaction, which CreateFloorPlanByAreaTypes provides.
            PhaseFilter phaseFilter = Utilities.get_elements_of_class(typeof(PhaseFilter), ConfigurationManager.doc).Where(p => p.Name == "Fi2").FirstOrDefault() as PhaseFilter;

            if (phaseFilter == null)
            {
                phaseFilter = PhaseFilter.Create(ConfigurationManager.doc, "Fi2");

                // New and existing elements show by category, while demolished and temporary ones
                // are hidden, so the plans only show what is present in the chosen phase.
                phaseFilter.SetPhaseStatusPresentation(ElementOnPhaseStatus.New, PhaseStatusPresentation.ShowByCategory); // SHOW BY CATEGORY
                phaseFilter.SetPhaseStatusPresentation(ElementOnPhaseStatus.Existing, PhaseStatusPresentation.ShowByCategory); // SHOW BY CATEGORY
                phaseFilter.SetPhaseStatusPresentation(ElementOnPhaseStatus.Demolished, PhaseStatusPresentation.NotDisplayed); // DON'T SHOW
                phaseFilter.SetPhaseStatusPresentation(ElementOnPhaseStatus.Temporary, PhaseStatusPresentation.NotDisplayed); // DON'T SHOW
            }

            return phaseFilter.Id;

        }
      
        private void CreateFloorPlanByAreaType(ElementId viewFamilyTypeId, ElementId levelId, ElementId phaseId, ElementId phaseFilterId)
        {
            // Creates the plan for the level, then names it "<type name> <level name>", made
            // unique by Utilities.GetUniqueViewName, for example "Fi2BRA Level 1".
            ViewPlan viewPlan = ViewPlan.Create(ConfigurationManager.doc, viewFamilyTypeId, levelId);

            var ViewType = ConfigurationManager.doc.GetElement(viewFamilyTypeId);
            var Level = ConfigurationManager.doc.GetElement(levelId);

     
            viewPlan.Name = Utilities.GetUniqueViewName(ConfigurationManager.doc, (ViewType.Name + " " + Level.Name));

            // The phase set here is what GetFloorPlansByAreaType and GetPreviewRegions later match
            // on, so it must equal the room's phase.
            viewPlan.get_Parameter(BuiltInParameter.VIEW_PHASE).Set(phaseId);
            viewPlan.get_Parameter(BuiltInParameter.VIEW_PHASE_FILTER).Set(phaseFilterId);

            var ids = new List<ElementId>();
            ids.Add(ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_Sections).Id);
            ids.Add(ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_VolumeOfInterest).Id);
            ids.Add(ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_CLines).Id);
            ids.Add(ConfigurationManager.doc.Settings.Categories.get_Item(BuiltInCategory.OST_ElevationMarks).Id);

            foreach (ElementId id in ids)
            {
                // Each of the four categories is hidden only where the view allows it to be
                // hidden.
                if (viewPlan.CanCategoryBeHidden(id))
                {
                    viewPlan.SetCategoryHidden(id, true);
                }

            }
        }

        //MAIN COMMANDS
        private void CreateFloorPlanByAreaTypes()
        {

            // Creates the missing BTA, BRA and NTA plans in one transaction. First throws unless
            // CreateFloorPlanByAreaTypeTypes has made the three types.
            FilteredElementCollector col = new FilteredElementCollector(ConfigurationManager.doc);
            var viewFamilyTypes = col.OfClass(typeof(ViewFamilyType)).ToElements();
            IList<ViewFamilyType> vftlist = new List<ViewFamilyType>();
            foreach(var vft in viewFamilyTypes)
            {
                if ((vft as ViewFamilyType).ViewFamily.Equals(ViewFamily.FloorPlan))
                {
                    vftlist.Add(vft as ViewFamilyType);
                }
            }
            

            using (Transaction t = new Transaction(ConfigurationManager.doc))
            {
                if (t.Start("Fi2NG - Create Plan Views") == TransactionStatus.Started)
                {
                    #region CREATE PLANS PER AREA TYPE 
                    #region SETUP DATABASE OF POSSIBLE VIEWS + BUILD A LIST OF NEEDED PLANS

                    var vft_bta = vftlist.Where(x => x.Name == "Fi2BTA").First();
                    var vft_bra = vftlist.Where(x => x.Name == "Fi2BRA").First();
                    var vft_nta = vftlist.Where(x => x.Name == "Fi2NTA").First();

                    // Levels and phases come only from selected rooms in the filtered list, and
                    // hash sets drop duplicates.
                    HashSet <ElementId> selectedLevelIds = new HashSet<ElementId>();
                    foreach(var fi2Room in fi2rooms.Where(r=>r.Selected))
                    {
                        selectedLevelIds.Add(fi2Room.LevelId);
                    }

                    HashSet<ElementId> selectedPhaseIds = new HashSet<ElementId>();
                    foreach (var fi2Room in fi2rooms.Where(r => r.Selected))
                    {
                        selectedPhaseIds.Add(fi2Room.PhaseId);
                    }

                    var phaseFilterId = GetCreatePhaseFilter();

               


                    // In "all" or "selected" mode, plans are made for every combination of the
                    // collected phases and levels. Rooms on L1 in phase A and on L2 in phase B
                    // give four combinations, so up to twelve plans.
                    if (selectedlevelindex == 0 || selectedlevelindex == 1)
                    {
                        foreach (var phaseid in selectedPhaseIds)
                        {
                            foreach (var levelid in selectedLevelIds)
                            {
                                
                                // An invalid level id cannot host a plan and is skipped.
                                if (levelid != ElementId.InvalidElementId)
                                {

                                    // Only missing plans are created, so repeated runs do not
                                    // duplicate views.
                                    if (GetFloorPlansByAreaType(vft_bta, levelid, phaseid).Count() == 0)
                                    {
                                        CreateFloorPlanByAreaType(vft_bta.Id, levelid, phaseid, phaseFilterId);
                                    }
                                    if (GetFloorPlansByAreaType(vft_bra, levelid, phaseid).Count() == 0)
                                    {
                                        CreateFloorPlanByAreaType(vft_bra.Id, levelid, phaseid, phaseFilterId);
                                    }
                                    if (GetFloorPlansByAreaType(vft_nta, levelid, phaseid).Count() == 0)
                                    {
                                        CreateFloorPlanByAreaType(vft_nta.Id, levelid, phaseid, phaseFilterId);
                                    }

                                    ConfigurationManager.doc.Regenerate();
                                }


                            }
                        }


                    }
                    else
                    {
                        // With one level picked in the combo, plans are made only for that level,
                        // once for each phase of the selected rooms, even when those rooms sit on
                        // other levels.
                        foreach (var phaseid in selectedPhaseIds)
                        {
                            var levelid = combolevels[selectedlevelindex].Id;
                           
                            {

                                if (GetFloorPlansByAreaType(vft_bta, combolevels[selectedlevelindex].Id, phaseid).Count() == 0)
                                {
                                    CreateFloorPlanByAreaType(vft_bta.Id, levelid, phaseid, phaseFilterId);
                                }
                                if (GetFloorPlansByAreaType(vft_bra, combolevels[selectedlevelindex].Id, phaseid).Count() == 0)
                                {
                                    CreateFloorPlanByAreaType(vft_bra.Id, levelid, phaseid, phaseFilterId);
                                }
                                if (GetFloorPlansByAreaType(vft_nta, combolevels[selectedlevelindex].Id, phaseid).Count() == 0)
                                {
                                    CreateFloorPlanByAreaType(vft_nta.Id, levelid, phaseid, phaseFilterId);
                                }

                                ConfigurationManager.doc.Regenerate();
                            }


                        }
                    }
                    #endregion
                    #endregion

                    if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Create Plan Views!"); }
                }
            }

            

        }
        /// <summary>
        /// A null value is turned into an empty string, so the parameter is cleared instead of
        /// skipped. Parameters that are missing or not string storage are left untouched without
        /// any message.
        /// </summary>
        public void SetStringParameter(Element element, string parametername, string value)
        {
            if (value == null)
            {
                value = "";
            }

            var targetparameter = element.LookupParameter(parametername);
            if (targetparameter != null)
            {
                if (targetparameter.StorageType.Equals(StorageType.String))
                {
                    targetparameter.Set(value);
                }
            }
        }

        //UI INTERACTION
       
        public void selectall()
        {
            // Set before changing flags so later RefreshUI calls do not reapply the pre-selection;
            // rooms hidden by filters keep their previous flag.
            selectionDone = true;
            if (fi2rooms != null)
            {
                foreach (var item in fi2rooms)
                {
                    item.Selected= true;
                }
                RefreshUI();
            }
        }
        public void selectnone()
        {
            // Like selectall, this only changes rooms currently in the filtered list.
            selectionDone = true;

            if (fi2rooms != null)
            {
                foreach (var item in fi2rooms)
                {
                    item.Selected= false;
                }
                RefreshUI();
            }
        }

       

        public void RefreshAllFi2Rooms() 
        {
           
            // Links regions to rooms and then recomputes zone sums; it reads the model only
            // through the lists already gathered.
            update_preview_regions();
             
            update_zone_areas();
            
        }

        public void RefreshUI()
        {
            // Refilled from all_fi2rooms by the include pattern, the exclude pattern, the level
            // filter, the phase, and optionally visibility in the active view.
            fi2rooms.Clear();
            IList<ElementId> visibleFi2RoomIds = new List<ElementId>();
            // Visible room ids are read once per refresh from the active view, and only when
            // hiding invisible rooms is switched on.
            if (ConfigurationManager.hideNotVisible) { visibleFi2RoomIds = Utilities.getElement_ids_in_view(BuiltInCategory.OST_Rooms, ConfigurationManager.doc, ConfigurationManager.activeView); } //Must be redone if Fi2 Room List is limited..

            foreach (Fi2Room item in all_fi2rooms)
            {

                #region DEFAULT SELECTION STATUS
                if (!selectionDone)
                {
                    // Before any manual selection, a room starts selected if it was pre-selected,
                    // or every room does when nothing was pre-selected.
                    if (ConfigurationManager.preSelectedRoomIds.Contains(item.Id) || ConfigurationManager.preSelectedRoomIds.Count == 0)
                    {
                        item.Selected = true;
                    }
                    else
                    {
                        item.Selected = false;
                    }
                }
                #endregion

                if (check_filter(item.Name) && check_minus_filter(item.Name) && check_level_filter(item)) 
                { //REGEX FILTERS

                    // Phases are compared by name against the chosen row, with index 0 letting
                    // every phase through.
                    if (item.Phase == combophases[selectedphaseindex].Text || selectedphaseindex == 0)
                    {
                        if (ConfigurationManager.hideNotVisible)
                        {
                            if (visibleFi2RoomIds.Contains(item.Id))
                            {
                                fi2rooms.Add(item);
                            }
                        } 
                        else
                        {
                            fi2rooms.Add(item);
                        }
                    }
                }

                
            }

          
            if (previewRegions.Count > 0)
            {
                // All returns true on an empty list, so with previews present and every room
                // filtered out export_enabled becomes true.
                if (fi2rooms.All(r => (r.XMLPlan.Byggnads_GUID != null && r.XMLPlan.Fastighets_GUID != null && r.XMLPlan.Plan_GUID != null)))
                {
                    export_enabled = true;
                }
                else
                {
                    export_enabled = false;
                }
            }
            else
            {
                export_enabled = false;
            }
            RaisePropertyChanged("Fi2Rooms");
            RaisePropertyChanged("ExportEnabled");
        }

        /// <summary>
        /// Mode 0 accepts every room. Mode 1 accepts a room whose level name matches a ticked row.
        /// Any higher index accepts only rooms on that row's level, compared by name.
        /// </summary>
        private bool check_level_filter(Fi2Room fi2Room)
        {
            if (selectedlevelindex == 0)
            { //ALL
                return true;
            }
            else if (selectedlevelindex == 1)
            { //SELECTED
                foreach (var item in combolevels)
                {
                    if (fi2Room.Level == item.Text && item.Selected)
                    {
                        return true;
                    }
                }
                return false;
            }
            else
            {
                if (fi2Room.Level == combolevels[selectedlevelindex].Text)
                {
                    return true;
                }
                return false;
            }
        }

        private bool check_filter(string name) //List Filter, not the GUID filter necessary for export
        {
            // The user's pattern is wrapped in parentheses and matched case-insensitively anywhere
            // in the name, so "WC|Hall" keeps "Hall 2". An invalid or empty pattern lets every
            // name through.
            string regexfilter = "(" + ConfigurationManager.regExFilter + ")";
            // The wrapped pattern is never empty, so the length check on the raw filter is what
            // treats an empty filter as no filter.
            if (IsValidRegex(regexfilter) && ConfigurationManager.regExFilter.Length > 0)
            {
                Regex regex = new Regex(regexfilter, RegexOptions.IgnoreCase);
                if (regex.Match(name).Success)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return true;
            }
        }
        private bool check_minus_filter(string name) //List Filter, not the GUID filter necessary for export
        {
            // The exclude pattern works the other way round: a match removes the room, and an
            // invalid or empty pattern removes nothing.
            string regexfilter = "(" + ConfigurationManager.regExMinusFilter + ")";
            if (IsValidRegex(regexfilter) && ConfigurationManager.regExMinusFilter.Length > 0)
            {
                Regex regex = new Regex(regexfilter, RegexOptions.IgnoreCase);
                if (regex.Match(name).Success)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
            else
            {
                return true;
            }
        }
        /// <summary>
        /// A pattern counts as valid when matching it against empty input does not throw
        /// ArgumentException; null or empty patterns are rejected first.
        /// </summary>
        static bool IsValidRegex(string pattern)
        {
            if (string.IsNullOrEmpty(pattern)) return false;

            try
            {
                Regex.Match("", pattern);
            }
            catch (ArgumentException)
            {
                return false;
            }

            return true;
        }

        private IList<global::Autodesk.Revit.DB.Level> GetExportConfiguration(IList<global::Autodesk.Revit.DB.Level> levels, string phasename, IList<int> roomCounts, string path)
        {
            // Shows the modal export dialog with the levels, room counts per level, folder, phase
            // name and the remembered orientation and format. After it closes, the chosen levels
            // are returned and the choices are kept for the next call.
            var viewModel = new Fi2NG_ExportSelection_ViewModel();

            viewModel.Fi2NG_ExportSelection_Model = new Fi2NG_ExportSelection_Model(roomCounts, path, levels, phasename, exportOrientation, exportFormat);
            viewModel.Fi2NG_ExportSelection_Model.PropertyChanged += viewModel.Model_PropertyChanged;

            using (Fi2NG_ExportSelection_View exportselection_wpf_window = new Fi2NG_ExportSelection_View())
            {
                var helper = new System.Windows.Interop.WindowInteropHelper(exportselection_wpf_window);
                helper.Owner = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;


                exportselection_wpf_window.DataContext = viewModel;
                // The close box does what the Close button does. Once either side has started
                // closing, the other is not called again, so the two don't call each other.
                var closing = false;
                viewModel.Fi2NG_ExportSelection_Model.OnRequestClose += (s, e) => { if (!closing) { closing = true; exportselection_wpf_window.Dispose(); } };
                exportselection_wpf_window.Closing += (s, e) => { if (!closing) { closing = true; viewModel.Fi2NG_ExportSelection_Model.button_close(); } };
                exportselection_wpf_window.ShowDialog();

            }

            var selectedLevels = viewModel.SelectedLevels;
            

            // Project north takes precedence over the region-view option; with neither ticked the
            // orientation is internal.
            if (viewModel.OrientationProjectNorth)
            {
                exportOrientation = ExportOptions.ExportOrientation.ProjectNorth;
            } else if (viewModel.OrientationByRegionView) { exportOrientation = ExportOptions.ExportOrientation.ByRegionView; } else { exportOrientation = ExportOptions.ExportOrientation.Internal; }

            // Version 1.2.2 wins over 1.3.1, and the Telsatra variant is used when neither box is
            // ticked.
            if (viewModel.Export122)
            {
                exportFormat = ExportOptions.ExportFormat.Fi2XMLv122;
            }
            else if (viewModel.Export131)
            {
                exportFormat = ExportOptions.ExportFormat.Fi2XMLv131;
            }
            else 
            {
                exportFormat = ExportOptions.ExportFormat.Fi2XMLv131Telsatra;
            }


            return selectedLevels;
        }

        //MAIN COMMANDS

        //Create Previews
        public void CreatePreviews()
        {
            // Nothing is created unless at least one listed room is selected; the region and room
            // refresh below runs either way.
            if (fi2rooms.Where(r => r.Selected).Any()) 
            {
                
                // Both calls open and commit their own transactions, so the types and plans exist
                // before the test transaction looks for an NTA plan.
                CreateFloorPlanByAreaTypeTypes(); //Create the Fi2BTA, Fi2BRA, Fi2NTA ViewFamilyTypes - clone
                CreateFloorPlanByAreaTypes(); // Create the per used level floorplans

                // This looks at the first listed room, not necessarily a selected one, and its
                // dialog does not stop the steps below.
                check_room_params(); //Check if the required parameters exist on Rooms

                var success = false;
                var parameter_problems = "";
                // A throwaway transaction that creates a test region to confirm the GUID and
                // area-class parameters are bound to filled regions, then always rolls back. It
                // also checks room parameters on the first selected room.
                using (Transaction t = new Transaction(ConfigurationManager.doc, "Fi2NG - Temporary Transaction"))
                {
                    t.Start(); //ABORTED

                    try
                    {
                        List<CurveLoop> curveLoopList = new List<CurveLoop>();
                        CurveLoop curveLoop = new CurveLoop();

                        // A circle of radius 5 internal units at the origin serves only as a test
                        // shape for the rolled-back region.
                        Arc arc = Arc.Create(XYZ.Zero, 5, 0, Math.PI, XYZ.BasisX, XYZ.BasisY);
                        Arc arc2 = Arc.Create(XYZ.Zero, 5, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY);



                        curveLoop.Append(arc);
                        curveLoop.Append(arc2);
                        curveLoopList.Add(curveLoop);


                        // The test region goes into the NTA plan of the first selected room,
                        // which CreateFloorPlanByAreaTypes made for its level and phase.
                        var test_view = GetFloorPlansByAreaType(GetViewFamilyTypeByAreaName("Fi2NTA"),fi2rooms.First(r => r.Selected).LevelId, fi2rooms.First(r => r.Selected).PhaseId);
                        // When no NTA plan exists for that level and phase, First throws and the
                        // catch below records a general failure.
                        FilledRegion fRegionTest = FilledRegion.Create(ConfigurationManager.doc, get_hatch_type().Id, test_view.First().Id, curveLoopList);

                        var parameter_guid = fRegionTest.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName);
                        var parameter_areaclass = fRegionTest.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass").ParameterName);
                        
                        var testroom = ConfigurationManager.doc.GetElement(fi2rooms.First(r => r.Selected).Id);
                        var param_guid = testroom.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName);
                        var param_zone = testroom.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomZone").ParameterName);
                        var param_bta = testroom.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBTA").ParameterName);
                        var param_bra = testroom.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomBRA").ParameterName);
                        var param_nta = testroom.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomNTA").ParameterName);

                       

                        // Drawing only proceeds when the region has the GUID and area-class
                        // parameters and the room has all five room parameters.
                        if (parameter_guid != null && parameter_areaclass != null && param_guid != null && param_zone != null && param_bta != null && param_bra != null && param_nta != null) { success = true; } 
                        else {
                            parameter_problems += "\nMissing Required Parameters!\n\nParameter failures:\n";
                            if (parameter_guid == null) { parameter_problems += "Region GUID" + "\n"; }
                            if (parameter_areaclass == null) { parameter_problems += "Region Areaclass" + "\n"; }
                            if (param_guid == null) { parameter_problems += "Room GUID" + "\n"; }
                            if (param_zone == null) { parameter_problems += "Room Zone" + "\n"; }
                            if (param_bta == null) { parameter_problems += "Room BTA" + "\n"; }
                            if (param_bra == null) { parameter_problems += "Room BRA" + "\n"; }
                            if (param_nta == null) { parameter_problems += "Room NTA" + "\n"; }
                        }
                    

                    }
                    catch 
                    {
                        success = false;
                        parameter_problems += "\nGeneral Failure testing parameters..\n";
                    }

                    // Rolling back removes the test region and also any preview type
                    // get_hatch_type created inside this transaction; it is created again when
                    // drawing starts.
                    t.RollBack();


                }

                if (success)
                {
                    using (Transaction t = new Transaction(ConfigurationManager.doc))
                    {
                        if (t.Start("Fi2NG - Create Previews") == TransactionStatus.Started)
                        {
                            // Only listed rooms that are selected and have a GUID get previews,
                            // one per ticked area class.
                            foreach (Fi2Room fi2Room in fi2rooms)
                            {
                                if (fi2Room.GUID != null && fi2Room.GUID != string.Empty)
                                {
                                    if (fi2Room.Selected)
                                    {
                                        if (comboareatypes[0].Selected)
                                        {
                                            // A class is skipped when a region with this GUID,
                                            // area class and phase already exists, so running the
                                            // command again fills only the gaps.
                                            if (!previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BTA" && r.PhaseId == fi2Room.PhaseId).Any())
                                            {
                                                var BTARegion = CreatePreview(fi2Room, GetViewFamilyTypeByAreaName("Fi2BTA"), Albenix_Utilities.XmlAreaType.BTA);
                                                if (BTARegion != null)
                                                {
                                                    set_region_parameters(BTARegion, fi2Room, "BTA");
                                                }
                                            }
                                        }
                                        if (comboareatypes[1].Selected)
                                        {
                                            if (!previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BRA" && r.PhaseId == fi2Room.PhaseId).Any())
                                            {
                                                var BRARegion = CreatePreview(fi2Room, GetViewFamilyTypeByAreaName("Fi2BRA"), Albenix_Utilities.XmlAreaType.BRA);
                                                if (BRARegion != null)
                                                {
                                                    set_region_parameters(BRARegion, fi2Room, "BRA");
                                                }
                                            }
                                        }
                                        if (comboareatypes[2].Selected)
                                        {
                                            if (!previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "NTA" && r.PhaseId == fi2Room.PhaseId).Any())
                                            {
                                                var NTARegion = CreatePreview(fi2Room, GetViewFamilyTypeByAreaName("Fi2NTA"), Albenix_Utilities.XmlAreaType.NTA);
                                                if (NTARegion != null)
                                                {
                                                    set_region_parameters(NTARegion, fi2Room, "NTA");
                                                }
                                            }
                                        }



                                    }
                                    
                                }
                            }

                            if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Create Previews!"); }
                        }
                    }
                } else { TaskDialog.Show("Failure", "Failed to Create Regions!" + parameter_problems); }
            }

            // Regions are reread and relinked whether or not any were created, so the list
            // reflects the current model.
            GetPreviewRegions();
            RefreshAllFi2Rooms();
            RefreshUI();

        }

        //Export
        public void ExportToFi2Xml()
        {
            // Export needs the RoomGUID, PreviewAreaClass and LevelATemp tags configured, and a
            // project that has been saved, since its title names the output folder.
            if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID") != null)
            { //Fi2 Room GUIDs are Critical Data Points..
                if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PreviewAreaClass") != null)
                {
                    if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp") != null)
                    {
                        if (ConfigurationManager.doc.Title == "")
                        {
                            TaskDialog.Show("Error", "The active project has no Title - please Save the project and try again!");
                            return;
                        }


                        // Only listed rooms with at least one preview are exported, grouped by
                        // phase name, with one dialog loop per phase.
                        foreach (var phasegroup in fi2rooms.Where(y => y.Previews > 0).GroupBy(x => x.Phase).ToList())
                        { //EXPORT INDIVIDUAL PHASES

                            HashSet<ElementId> levelIds = new HashSet<ElementId>();

                            foreach (var fi2room in phasegroup)
                            {
                                levelIds.Add(fi2room.LevelId);

                                

                                // Selected custom parameters are read as strings from each room
                                // and attached to its wrapper; parameters the room lacks are left
                                // out of its list.
                                if (ConfigurationManager.customParameters.Where(p=>p.Selected).Count() > 0) 
                                {
                                    IList<StandardParameter> customparams = new List<StandardParameter>();
                                    var r = ConfigurationManager.doc.GetElement(fi2room.Id);
                                    foreach (var param in ConfigurationManager.customParameters.Where(p => p.Selected))
                                    {
                                        if (r.LookupParameter(param.ParameterName) != null)
                                        {
                                            var new_param = new StandardParameter("Custom", param.ParameterName);
                                            new_param.Value = r.LookupParameter(param.ParameterName).AsString();
                                            customparams.Add(new_param);
                                        }
                                    }
                                    fi2room.CustomParameters = customparams;
                                }

                            }



                            // The dialog is shown again after each export of this phase, so
                            // several level sets can be exported; an empty selection ends the
                            // loop.
                            while (true) {

                                #region Export Settings
                                // Files go under Desktop\Fi2NG\<project title>.
                                var folderPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\\Fi2NG\\" + ConfigurationManager.doc.Title;

                                IList<int> roomCounts = new List<int>();
                                IList<global::Autodesk.Revit.DB.Level> levels = new List<global::Autodesk.Revit.DB.Level>();
                                foreach (var lvlId in levelIds)
                                {
                                    levels.Add(ConfigurationManager.doc.GetElement(lvlId) as global::Autodesk.Revit.DB.Level);
                                    // Room counts are added in the same order as the levels, so
                                    // the dialog pairs them by position.
                                    roomCounts.Add(phasegroup.Where(r => r.LevelId == lvlId).Count());

                                }


                                var selectedLevels = GetExportConfiguration(levels, phasegroup.First().Phase, roomCounts, folderPath);
                                if (selectedLevels.Count > 0)
                                {
                                    Export2Fi2XML.ExportRooms2Fi2XML_NG(ConfigurationManager.doc, selectedLevels, folderPath, phasegroup.ToList(), phasegroup.First().Phase, exportFormat, ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelATemp").ParameterName, exportOrientation);
                                }
                                else
                                {
                                    break;
                                }
                                #endregion
                            }
                        }


                        

                    }
                }
            }


        }

        //Load File
        public void LoadXml(bool read_only)
        {
            // With no usable remembered file, the user is asked for one. A picked file is
            // remembered only if it yields plans, though FillXmlPlans has already cleared the old
            // plans either way.
            string file_path = ConfigurationManager.fi2XmlLocationFilePath;
            if (file_path == "" || file_path == null || !File.Exists(file_path))
            {
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Title = "Please Locate a Fi2 Location File";
                openFileDialog.DefaultExt = ".xml";
                openFileDialog.Filter = "XML documents (.xml)|*.xml";

                // Show open file dialog box
                Nullable<bool> result = openFileDialog.ShowDialog();

                // Process open file dialog box results
                if (result == true)
                {
                    // Open document
                    string filename = openFileDialog.FileName;
                    FillXmlPlans(filename);
                    if (xml_plans.Count > 0)
                    {
                        file_path = filename;
                        ConfigurationManager.fi2XmlLocationFilePath = filename;
                    }
                    
                    
                }


            }
            if (File.Exists(file_path))
            {
                var selected_prop = "";
                var selected_building = "";
                var selected_plane = "";


               

                // The location dialog starts from the current property and building indices, and
                // its chosen texts are read back after it closes.
                LocationData locationData = new LocationData(ConfigurationManager.doc,file_path,read_only, selectedpropertyindex, selectedbuildingindex);

                locationData.ShowDialog();
                selected_prop = locationData.selected_prop;
                selected_building = locationData.selected_building;
                selected_plane = locationData.selected_plane;

                // When CQDataStore points to an existing file after the dialog, that file is
                // loaded and, if it yields plans, remembered as the location file.
                if (CQDataStore.ConfigFilePath != null && File.Exists(CQDataStore.ConfigFilePath)) 
                {
                    file_path = CQDataStore.ConfigFilePath;
                    FillXmlPlans(file_path);

                    if (xml_plans.Count > 0)
                    {
                        ConfigurationManager.fi2XmlLocationFilePath = file_path;
                    }
                }


                //PROPERTY
                int index = 0;
                // Selects the property by its designation text; if none matches, the earlier index
                // is kept.
                foreach (var item in comboproperties)
                {
                    if (item.Text == selected_prop)
                    {
                        selectedpropertyindex = index;
                        break;
                    }
                    index += 1;
                }

                //BUILDING
                selectedbuildingindex = 0;
                selectedplaneindex = 0;
                // Buildings are rebuilt for the chosen property before searching them, and planes
                // only after a building is chosen, because each list is filtered by the index
                // above it.
                UpdateXmlCombos(false, true, true);

                index = 0;
                foreach (var item in combobuildings)
                {
                    if (item.Text == selected_building)
                    {
                        selectedbuildingindex = index;
                        break;
                    }
                    index += 1;
                }
                //PLANE
                UpdateXmlCombos(false, false, true);

                // The plane is picked by text from the list rebuilt for the chosen property and
                // building; with no match the first plane stays selected.
                index = 0;
                foreach (var item in comboplanes)
                {
                    if (item.Text == selected_plane)
                    {
                        selectedplaneindex = index;
                        break;
                    }
                    index += 1;
                }


                // A single notification updates the bound combos and their selected indices after
                // all three searches.
                RaisePropertyChanged("Combos"); //Update Selected Index

            }
        }

        //Delete
        public void DeletePreviews()
        {
            

            // Collects the ids of regions for selected listed rooms with a GUID, for each ticked
            // area class. Unlike creation, the phase is not checked, so a room's regions in every
            // phase are deleted.
            IList<ElementId> list = new List<ElementId>();
            foreach (Fi2Room fi2Room in fi2rooms)
            {
                if (fi2Room.GUID != null && fi2Room.GUID != string.Empty)
                {
                    if (fi2Room.Selected)
                    {
                        if (comboareatypes[0].Selected)
                        {
                            if (previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BTA").Any())
                            {
                                foreach (var prev in previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BTA").ToList())
                                {
                                    list.Add(prev.Id);
                                }

                            }
                        }
                        if (comboareatypes[1].Selected)
                        {
                            if (previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BRA").Any())
                            {
                                foreach (var prev in previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "BRA").ToList())
                                {
                                    list.Add(prev.Id);
                                }
                            }
                        }
                        if (comboareatypes[2].Selected)
                        {
                            if (previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "NTA").Any())
                            {
                                foreach (var prev in previewRegions.Where(r => r.GUID == fi2Room.GUID && r.AreaClass == "NTA").ToList())
                                {
                                    list.Add(prev.Id);
                                }
                            }
                        }

                    }

                }
            }

            // The transaction is only opened when there is something to delete.
            if (list.Count > 0)
            {
                using (Transaction t = new Transaction(ConfigurationManager.doc))
                {
                    if (t.Start("Fi2NG - Delete Preview Regions") == TransactionStatus.Started)
                    {
                        ConfigurationManager.doc.Delete(list);

                        if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Delete Preview Regions!"); }
                    }
                }
            }

            //Rebuild Everything
            GetAllFi2Rooms();
            // The wrappers were rebuilt just before, so links to deleted regions are gone before
            // regions are reread and attached.
            GetPreviewRegions();
            RefreshAllFi2Rooms();
            RefreshUI();
        }

        //Annotate
        public void AddGuidsToRooms()
        {
            #region GENERATE GUIDS IF MISSING
            // A new GUID is generated only for selected listed rooms that lack one, and it is
            // first stored on the wrapper only.
            foreach (var room in fi2rooms)
            {
                if (room.GUID == null || room.GUID == string.Empty)
                {
                    if (room.Selected) { room.GUID = System.Guid.NewGuid().ToString(); }
                }
            }
            #endregion

            // GUIDs are written only when the RoomGUID tag has a non-empty parameter name.
            // Otherwise the generated values stay on the wrappers until the reread below replaces
            // them with the placeholder text.
            if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID") != null)
            { //Fi2 Room GUIDs are Critical Data Points..
                if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName != null)
                {
                    if (ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName != "")
                    {
                        using (Transaction t = new Transaction(ConfigurationManager.doc))
                        {
                            if (t.Start("Fi2NG - Add GUIDs") == TransactionStatus.Started)
                            {
                                foreach (Fi2Room room in fi2rooms)
                                {
                                    if (room.Selected)
                                    {
                                        var actualElement = ConfigurationManager.doc.GetElement(room.Id);
                                        var param = actualElement.LookupParameter(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "RoomGUID").ParameterName);
                                        if (param != null)
                                        {
                                            // Only string-storage parameters receive the GUID;
                                            // other storage types are skipped without a message.
                                            if (param.StorageType.Equals(StorageType.String))
                                            {
                                                param.Set(room.GUID);
                                            }
                                        }
                                    }
                                }


                                if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Add GUIDs!"); }
                            }
                        }
                    }
                }
            }

            // Rereads the parameters, so the wrappers show what was actually saved rather than the
            // generated values.
            UpdateAllFi2RoomsXMLParameters();
            RefreshUI();

        }
        /// <summary>
        /// Writes the current property, building and plan selection into nine parameters on each
        /// selected listed room with a GUID. All nine tags must be configured, and every combo must
        /// hold a row at its selected index.
        /// </summary>
        public void AddXmlToRooms()
        {
            
            if (fi2rooms.Count > 0)
            {
                using (Transaction t = new Transaction(ConfigurationManager.doc))
                {
                    if (t.Start("Fi2NG - Add XML to Rooms") == TransactionStatus.Started)
                    {
                        foreach (var room in fi2rooms)
                        {
                            if (room.GUID == null || room.GUID == string.Empty || !room.Selected) { continue; }

                            var r = ConfigurationManager.doc.GetElement(room.Id);
                            var parameters = new List<string>();
                            // The order of these names must match the values list below: building
                            // GUID, designation, name, then the same for property and plan.
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingGUID").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingDesignation").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "BuildingName").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyGUID").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyDesignation").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "PropertyName").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelGUID").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelDesignation").ParameterName);
                            parameters.Add(ConfigurationManager.standardParameters.FirstOrDefault(x => x.Tag == "LevelName").ParameterName);

                            
                            // Text holds the designation and Name the description, as set when the
                            // combos were built from the location file.
                            var values= new List<string>{ combobuildings[selectedbuildingindex].GUID, combobuildings[selectedbuildingindex].Text, combobuildings[selectedbuildingindex].Name,
                                                          comboproperties[selectedpropertyindex].GUID, comboproperties[selectedpropertyindex].Text, comboproperties[selectedpropertyindex].Name,
                                                          comboplanes[selectedplaneindex].GUID, comboplanes[selectedplaneindex].Text, comboplanes[selectedplaneindex].Name};

                            int index = 0;
                            foreach (string p in parameters)
                            {
                                // Each value goes through SetStringParameter, so a null value
                                // clears the parameter and non-string parameters are left as they
                                // are.
                                SetStringParameter(r, p, values[index]);
                                index += 1;
                            }
                        }

                        if (TransactionStatus.Committed != t.Commit()) { TaskDialog.Show("Failure", "Could Not Add XML!"); }
                    }
                }
            }

            //Update Data
            UpdateAllFi2RoomsXMLParameters();
            RefreshUI();
        }

        //Advanced Settings
        public void Configure()
        {
            // Opens the configuration dialog modally. Afterwards regions and rooms are reread,
            // since the parameter mapping they depend on may have changed.
            Fi2NG_Configuration_ViewModel viewModel = new Fi2NG_Configuration_ViewModel();
            viewModel.Fi2NG_Configuration_Model = new Fi2NG_Configuration_Model();
            viewModel.Fi2NG_Configuration_Model.PropertyChanged += viewModel.Model_PropertyChanged;

            using (Fi2NG_Configuration_View configure_wpf_window = new Fi2NG_Configuration_View())
            {
                var helper = new System.Windows.Interop.WindowInteropHelper(configure_wpf_window);
                helper.Owner = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;

                configure_wpf_window.DataContext = viewModel;
                viewModel.Fi2NG_Configuration_Model.OnRequestClose += (s, e) => { configure_wpf_window.Dispose(); };
                configure_wpf_window.ShowDialog();

            }


            GetPreviewRegions();
            GetAllFi2Rooms();
            RefreshAllFi2Rooms();
            RefreshUI();

            //Model needs to be Reloaded so the configuration is fixed. 
        }

        /// <summary>
        /// Does nothing when the filter is already empty; otherwise it notifies the bound filter
        /// text and refilters the list.
        /// </summary>
        public void button_clearregexfilter()
        {
            if (ConfigurationManager.regExFilter != "")
            {
                ConfigurationManager.regExFilter = "";
                RaisePropertyChanged("RegExFilter");
                RefreshUI();
            }
        }
        public void button_clearregexminusfilter()
        {
            if (ConfigurationManager.regExMinusFilter != "")
            {
                ConfigurationManager.regExMinusFilter = "";
                RaisePropertyChanged("RegExMinusFilter");
                RefreshUI();
            }
        }

        #region CLOSE APP
        public void CloseApplication()
        {
            // Only the first close option is checked, and when it is ticked the areas are written
            // to rooms and levels before saving.
            if (combocloseoptions.First().Selected)
            {
                update_areas_in_model();
            }

            string selected_proptext = null;
            // Each remembered text stays null when its list is empty or its index is -1, and the
            // null is passed on to SaveAllConfigurations.
            if (comboproperties.Count > 0 && selectedpropertyindex != -1) { selected_proptext = comboproperties[selectedpropertyindex].Text; }

            string selected_buildingtext = null;
            if (combobuildings.Count > 0 && selectedbuildingindex != -1) { selected_buildingtext = combobuildings[selectedbuildingindex].Text; }
     

            string selected_planetext = null;
            if (comboplanes.Count > 0 && selectedplaneindex != -1) { selected_planetext= comboplanes[selectedplaneindex].Text; }



            // The saved texts are what UpdateXmlCombos compares against to restore these
            // selections in the next session.
            ConfigurationManager.SaveAllConfigurations(selected_proptext,selected_buildingtext, selected_planetext);

            OnRequestClose(this, new EventArgs());
        }


        #endregion
    }
}
