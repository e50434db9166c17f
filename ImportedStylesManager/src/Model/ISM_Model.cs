/*
 * Builds the data behind a Revit dialog that edits how the layers of imported CAD files are drawn,
 * either as object styles of the import's subcategories or as category overrides in the active
 * view or its template. The constructor fills the combo lists and merges the subcategories of the
 * loaded CAD link types into one CADStyle per layer name. Each style has two GfxSetting stores,
 * one per mode, plus flat display values. refresh_ui filters the master list into cadstyles and
 * copies the current mode's store into those display values. Applying writes the store back inside
 * a Revit transaction, then rebuilds everything from the model.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text.Json;
using System.Text.Json.Serialization;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Media;

namespace Imported_Styles_Manager.Model
{
    /// <summary>
    /// Raises PropertyChanged with names such as "CADStyles", "ApplyColor" and "RegExFilter" rather
    /// than its own field names, so listeners receive those exact strings; renaming either side
    /// alone stops that notification from matching.
    /// </summary>
    public class ISM_Model : INotifyPropertyChanged
    {
        // Controls - what is enabled or not...
        public bool align_enabled = false;

        /// <summary>
        /// No code shown here reads or writes this flag after it is set to false.
        /// </summary>
        public bool nothing_selected = false;
        public bool button_apply_enabled = false;
        /// <summary>
        /// The constructor sets these two so that exactly one is true: the active-view button when
        /// the view has no template, otherwise the template button.
        /// </summary>
        public bool button_apply_view_template_enabled = false;
        public bool button_apply_active_view_enabled = false;
        /// <summary>
        /// Index 0 means object styles (ObjectStyle store) and 1 means view overrides
        /// (ActiveViewStyle store), in the same order as operationmodes. copy_styles_to_UIcurrent
        /// treats every value other than 1 as object styles, while the save, bulk, import and apply
        /// methods act only on 0 or 1.
        /// </summary>
        public int selectedmodeindex = 0;
        public int selectedweightindex = 0; // Selected weight from the apply user control combo box
        public int selectedpatternindex = 0; // Selected pattern from the apply user control combo box
        public int selectedmaterialindex = 0; // Selected material from the apply user control combo box
        /// <summary>
        /// Decoded the same way in fill_all_cad_styles, button_apply_object_styles and
        /// apply_to_view: 0 means every import, 1 means only link types whose name matches an entry
        /// whose Selected flag is set, and 2 onward means the single link type at that index. For
        /// example, with types "Arch" and "Site", index 3 selects "Site".
        /// </summary>
        public int selectedlinktypeindex = 0; // Selected link type from the link type combo box

        // CONTROLS
        private Autodesk.Revit.DB.Document doc;

        private Autodesk.Revit.UI.UIDocument uidoc;
        private Autodesk.Revit.ApplicationServices.Application app;
        /// <summary>
        /// Captured once in the constructor and never reassigned, so every read of view overrides
        /// and every active-view apply targets the view that was active when the model was built.
        /// </summary>
        private Autodesk.Revit.DB.View active_view;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised by button_close without a null check, so a handler must be attached before that
        /// method is called.
        /// </summary>
        public event EventHandler OnRequestClose;

        /// <summary>
        /// The colour used by the bulk colour button. It starts as light blue, is replaced by
        /// button_select_color and is read by button_apply_color.
        /// </summary>
        public SolidColorBrush apply_color { get; set; }

        public void RaisePropertyChanged(string propertyName)
        {
            // Does nothing when no handler is attached, so the constructor's early calls run
            // before any listener exists.
            if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        // Collections
        public System.Collections.ObjectModel.ObservableCollection<CADStyle> cadstyles = new System.Collections.ObjectModel.ObservableCollection<CADStyle>();

        /// <summary>
        /// These lists back the combo boxes, and the selected*index fields index into them
        /// directly. An index past the end of a list throws in the bulk apply methods.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<ComboItem> lineweights = new System.Collections.ObjectModel.ObservableCollection<ComboItem>();
        public System.Collections.ObjectModel.ObservableCollection<ComboItem> linepatterns = new System.Collections.ObjectModel.ObservableCollection<ComboItem>();
        public System.Collections.ObjectModel.ObservableCollection<ComboItem> materials = new System.Collections.ObjectModel.ObservableCollection<ComboItem>();
        /// <summary>
        /// Entry names are compared with link type names in the filters, so a name acts as the key.
        /// When selectedlinktypeindex is 1, the Selected flags of these entries decide which
        /// imports take part.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<ComboItem> combolinktypes = new System.Collections.ObjectModel.ObservableCollection<ComboItem>();
        /// <summary>
        /// Filled with exactly two entries whose positions give the meaning of selectedmodeindex.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<ComboItem> operationmodes = new System.Collections.ObjectModel.ObservableCollection<ComboItem>();

        // Filter
        public string regexfilter = "";

        /// <summary>
        /// The exclusion counterpart of regexfilter. A layer name matching it is left out of
        /// cadstyles, and an empty value excludes nothing.
        /// </summary>
        public string regexminusfilter = "";
        /// <summary>
        /// The master list, holding one CADStyle per distinct layer name across the processed
        /// imports. cadstyles is rebuilt from it by refresh_ui and holds only the styles that pass
        /// both filters. Export, import matching and copy_styles_to_UIcurrent use this full list,
        /// while saving, bulk edits and applying use cadstyles.
        /// </summary>
        private IList<CADStyle> all_cad_styles = new List<CADStyle>();

        public ISM_Model(ExternalCommandData commandData)
        {
            // The document, application and active view are taken from the command data once.
            // Every later read and transaction uses these references.
            doc = commandData.Application.ActiveUIDocument.Document;
            app = commandData.Application.Application;
            uidoc = commandData.Application.ActiveUIDocument;
            active_view = uidoc.ActiveGraphicalView;

            // The pattern and material lists are filled before any apply can run, because apply
            // resolves pattern and material names through these lists to element ids.
            fill_operation_modes();
            fill_weights();
            fill_materials();
            fill_patterns();

            set_initial_color();

            // This runs before fill_combo_linktypes, so combolinktypes is still empty on this
            // first pass. The link-type filter branch is therefore skipped, and every CAD link
            // type with a category is collected.
            fill_all_cad_styles();

            fill_combo_linktypes();

            // Check if we are using template or not to flip some buttons..
            if (active_view.ViewTemplateId.Equals(ElementId.InvalidElementId))
            {
                // Without a template the view's own overrides are the target. With a template,
                // button_apply_active_view writes to the template instead, and these flags mirror
                // that choice.
                button_apply_active_view_enabled = true;
                button_apply_view_template_enabled = false;
            }
            else
            {
                button_apply_active_view_enabled = false;
                button_apply_view_template_enabled = true;
            }
        }

        /// <summary>
        /// Set an initial color fro some UI btn controls
        /// </summary>
        private void set_initial_color()
        {
            // A new brush is built from the colour rather than using Brushes.LightBlue itself. The
            // shared WPF brushes are frozen and their Opacity cannot be set, and
            // button_apply_color sets Opacity on apply_color.
            SolidColorBrush brush = new SolidColorBrush();
            brush.Color = Brushes.LightBlue.Color;
            brush.Opacity = 1;

            apply_color = brush;
            this.RaisePropertyChanged("ApplyColor");
        }

        /// <summary>
        /// Fill the link types combo box
        /// </summary>
        private void fill_combo_linktypes()
        {
            // Link types are sorted by name, so entries from index 2 onward follow alphabetical
            // order. When no link type is loaded the list stays empty and selectedlinktypeindex
            // stays 0.
            var link_types = Utilities.get_elementTypes_of_class(typeof(CADLinkType), doc);

            link_types = link_types.OrderBy(e => e.Name).ToList();

            if (link_types.Count > 0)
            {
                // The two fixed entries carry InvalidElementId, and their Visibility text is
                // "Collapsed", while each real link type gets its own id and "Visible".
                ComboItem ci = new ComboItem();
                ci.Id = ElementId.InvalidElementId;
                ci.Name = "< All Loaded Imports >";
                ci.Visibility = "Collapsed";
                combolinktypes.Add(ci);

                ci = new ComboItem();
                ci.Id = ElementId.InvalidElementId;
                ci.Name = "< Selected Imports >";
                ci.Visibility = "Collapsed";
                combolinktypes.Add(ci);

                foreach (var link_type in link_types)
                {
                    ci = new ComboItem();
                    ci.Id = link_type.Id;
                    ci.Name = link_type.Name;
                    ci.Visibility = "Visible";
                    combolinktypes.Add(ci);
                }

                this.selectedlinktypeindex = 0; // Default to all loaded imports
            }
        }

        /// <summary>
        /// Fill the project operation modes combo box
        /// </summary>
        private void fill_operation_modes()
        {
            // The list is cleared first, so a repeated call still leaves exactly the two mode
            // entries at indexes 0 and 1.
            operationmodes.Clear();

            ComboItem ci = new ComboItem();
            ci.Name = "< Global Object Styles >";
            operationmodes.Add(ci);
            ci = new ComboItem();
            ci.Name = "< Active View / View Template >";
            operationmodes.Add(ci);

            this.RaisePropertyChanged("OperationModes");
        }

        /// <summary>
        /// Fill the line weights combo box
        /// </summary>
        private void fill_weights()
        {
            // Pen numbers 1 to 16 are added in order, so list index i holds weight i+1. For
            // example, selectedweightindex 4 yields "5". Only Weight is set, so Name and ToString
            // are null for these items.
            for (int weight = 1; weight <= 16; weight++)
            {
                ComboItem ci = new ComboItem();

                ci.Weight = weight.ToString();
                lineweights.Add(ci);
            }
        }

        /// <summary>
        /// Fill the patterns combo box
        /// </summary>
        private void fill_patterns()
        {
            var patterns = Utilities.get_elements_of_class(typeof(LinePatternElement), doc);

            ComboItem ci = new ComboItem();
            ci.Name = "Solid";
            // Solid is added first by hand with the id from GetSolidPatternId. Its name "Solid" is
            // the same text that get_object_styles_for_category writes, so apply can resolve that
            // text back to the solid id.
            ci.Id = LinePatternElement.GetSolidPatternId();
            linepatterns.Add(ci);

            // The remaining patterns follow in the order the helper returns them, with no sorting.
            foreach (var p in patterns)
            {
                ci = new ComboItem();
                ci.Name = p.Name;
                ci.Id = p.Id;
                linepatterns.Add(ci);
            }
        }

        /// <summary>
        /// Fill the materials combo box
        /// </summary>
        private void fill_materials()
        {
            var mats = Utilities.getElements_of_category(BuiltInCategory.OST_Materials, doc);

            // Sorting descending and then reversing yields ascending name order. For example,
            // "Concrete", "Alum", "Brick" become Concrete, Brick, Alum, then Alum, Brick,
            // Concrete.
            foreach (var m in mats.OrderByDescending(m => m.Name).Reverse())
            {
                ComboItem ci = new ComboItem();
                ci.Name = m.Name;
                ci.Id = m.Id;

                materials.Add(ci);
            }
        }

        /// <summary>
        /// Compose a list of all imported styles through all imports in the current model.
        /// </summary>
        private void fill_all_cad_styles()
        {
            // Get all CAD types

            foreach (var link_type in Utilities.get_elementTypes_of_class(typeof(CADLinkType), doc))
            {
                var cad_type = link_type as CADLinkType;

                // Link types without a category are skipped, since their layers are read from
                // Category.SubCategories.
                if (cad_type.Category != null)
                {
                    if (combolinktypes.Count > 0)
                    {
                        // Selection filter for later rebuilds. With index 1, a link type is kept
                        // only when some Selected entry has its name. With index 2 or more, only
                        // the link type whose name equals that entry's name is kept.
                        IList<ComboItem> selected_link_type = combolinktypes.Where(c => c.Selected).ToList();

                        // If not selected we won't process...
                        if (selectedlinktypeindex == 1 && selected_link_type.Any(s => s.Name == cad_type.Name) == false)
                        {
                            continue;
                        }
                        else if (selectedlinktypeindex > 1 && combolinktypes[selectedlinktypeindex].Name != cad_type.Name)
                        {
                            continue;
                        }
                    }

                    // Each subcategory of the import's category is one layer. The first import
                    // with a given layer name creates its CADStyle, and later imports with the
                    // same name are merged into it, so one style can list several link type ids.
                    foreach (Category category in cad_type.Category.SubCategories)
                    {
                        if (all_cad_styles.Any(c => c.LayerName == category.Name) == false)
                        {
                            var cad_style = create_new_cadstyle(cad_type, category);
                            all_cad_styles.Add(cad_style);
                        }
                        else
                        {
                            CADStyle cad_style = all_cad_styles.FirstOrDefault(c => c.LayerName == category.Name);

                            if (cad_style != null)
                            {
                                // Compare and mark as varying where they differ.
                                compare_update_existing_style(cad_type, category, cad_style);
                            }
                        }
                    }
                }
            }

            // Rebuilds the filtered cadstyles collection and its display values from the freshly
            // built master list.
            refresh_ui();
        }

        /// <summary>
        /// Create a new CAD Style object.
        /// </summary>
        /// <param name="cadlinktype"></param>
        /// <param name="category"></param>
        /// <returns></returns>
        private ISM_Model.CADStyle create_new_cadstyle(CADLinkType cadlinktype, Category category)
        {
            CADStyle cs = new CADStyle();

            // LinkTypes starts with this import's id; compare_update_existing_style appends the
            // ids of later imports that share the layer name.
            cs.LinkTypes = new List<ElementId>();

            cs.LinkTypes.Add(cadlinktype.Id);
            cs.ImportName = cadlinktype.Category.Name;
            cs.LayerName = category.Name;

            // Both stores are read now, so switching selectedmodeindex later needs no further
            // reads from Revit until reset_refresh_ui.
            cs.ObjectStyle = get_object_styles_for_category(category);
            cs.ActiveViewStyle = get_active_view_overrides(category);

            return cs;
        }

        /// <summary>
        /// Create a new CADStyle from the object style settings
        /// </summary>
        /// <param name="category"></param>
        /// <returns></returns>
        private GfxSetting get_object_styles_for_category(Category category)
        {
            GfxSetting gfx = new GfxSetting();

            // No hidden state is read for object styles, so this store is always visible.
            gfx.Visible = true;

            // The weight is kept as text, so comparisons and "<Varies>" marking work on strings.
            // Apply parses this text back with int.Parse.
            gfx.LineWeight = category.GetLineWeight(GraphicsStyleType.Projection).ToString();

            // An invalid or unset colour becomes the text "<By Category>" with an AntiqueWhite
            // swatch. Apply skips that text, so such a layer's colour is never written.
            if (category.LineColor.Equals(Autodesk.Revit.DB.Color.InvalidColorValue) || !category.LineColor.IsValid)
            {
                // Nothing to do here really as Revit won't display Invalid Colors

                var color = Autodesk.Revit.DB.Color.InvalidColorValue;
                gfx.RevitLineColor = color;
                gfx.LineColor = "<By Category>";
                gfx.Color = new SolidColorBrush(Brushes.AntiqueWhite.Color);
            }
            else
            {
                var color = category.LineColor;
                gfx.RevitLineColor = color;
                // The text is "R,G,B" in decimal; for example, pure red gives "255,0,0". This is
                // the same format that button_import_styles splits and parses.
                gfx.LineColor = color.Red.ToString() + "," + color.Green.ToString() + "," + color.Blue.ToString();

                // Brushes.Red.Color serves only as an opaque template. Its alpha is 255, and R, G
                // and B are overwritten, so the swatch shows the Revit colour at full opacity.
                var winmed_color = System.Windows.Media.Brushes.Red.Color;
                winmed_color.R = color.Red;
                winmed_color.G = color.Green;
                winmed_color.B = color.Blue;
                var Brush = new System.Windows.Media.SolidColorBrush(winmed_color);
                Brush.Opacity = 1;

                gfx.Color = Brush;
            }

            var pattern = category.GetLinePatternId(GraphicsStyleType.Projection);

            // A non-solid id is turned into its element's name. An id that no longer resolves to a
            // LinePatternElement becomes "<Unknown>", and apply, finding no combo entry with that
            // name, writes Solid instead.
            if (pattern != LinePatternElement.GetSolidPatternId()) // Ie a pattern not solid
            {
                var full_pattern = (doc.GetElement(pattern) as LinePatternElement);

                if (full_pattern != null)
                {
                    gfx.LinePattern = full_pattern.Name;
                }
                else
                {
                    gfx.LinePattern = "<Unknown>";
                }
            }
            else
            {
                gfx.LinePattern = "Solid";
            }

            // A missing material is stored as the text "None", which compare_update_existing_style
            // uses too when it compares imports.
            if (category.Material == null)
            {
                gfx.Material = "None";
            }
            else
            {
                gfx.Material = category.Material.Name.ToString();
            }
            return gfx;
        }

        /// <summary>
        /// Get Active View Styles
        /// </summary>
        /// <param name="category"></param>
        /// <returns></returns>
        private GfxSetting get_active_view_overrides(Category category)
        {
            GfxSetting gfx = new GfxSetting();

            // Reads the active view's override for this subcategory rather than the category's own
            // settings, so this store reflects view overrides only.
            OverrideGraphicSettings ogs = active_view.GetCategoryOverrides(category.Id);

            gfx.LineWeight = ogs.ProjectionLineWeight.ToString();
            // Visible is the inverse of the view's hidden flag for this subcategory.
            gfx.Visible = active_view.GetCategoryHidden(category.Id) == false;

            if (ogs.ProjectionLineColor.Equals(Autodesk.Revit.DB.Color.InvalidColorValue) || !ogs.ProjectionLineColor.IsValid)
            {
                // Nothing to do here really as Revit won't display Invalid Colors

                var color = Autodesk.Revit.DB.Color.InvalidColorValue;
                // With no colour override, only RevitLineColor is set. LineColor and Color stay
                // null, which apply_to_view reads as "no colour override".
                gfx.RevitLineColor = color;
            }
            else
            {
                var color = ogs.ProjectionLineColor;
                gfx.RevitLineColor = color;
                gfx.LineColor = color.Red.ToString() + "," + color.Green.ToString() + "," + color.Blue.ToString();

                var winmed_color = System.Windows.Media.Brushes.Red.Color;
                winmed_color.R = color.Red;
                winmed_color.G = color.Green;
                winmed_color.B = color.Blue;
                var Brush = new System.Windows.Media.SolidColorBrush(winmed_color);
                Brush.Opacity = 1;

                gfx.Color = Brush;
            }

            var pattern = ogs.ProjectionLinePatternId;

            // InvalidElementId means the view sets no pattern override. LinePattern then stays
            // null, and apply_to_view sets no pattern. Material is never set in this store.
            if (pattern != ElementId.InvalidElementId)
            {
                if (pattern != LinePatternElement.GetSolidPatternId()) // Ie a pattern not solid
                {
                    var full_pattern = (doc.GetElement(pattern) as LinePatternElement);

                    if (full_pattern != null)
                    {
                        gfx.LinePattern = full_pattern.Name;
                    }
                    else
                    {
                        gfx.LinePattern = "<Unknown>";
                    }
                }
                else
                {
                    gfx.LinePattern = "Solid";
                }
            }

            return gfx;
        }

        /// <summary>
        /// Compare and Update an existing CADStyle and Update It
        /// </summary>
        /// <param name="cadLinkType"></param>
        /// <param name="category"></param>
        /// <param name="cadstyle"></param>
        private void compare_update_existing_style(CADLinkType cadLinkType, Category category, CADStyle cadstyle)
        {
            // Only ObjectStyle is merged here, and ActiveViewStyle keeps the first import's
            // values. Each field, once "<Varies>", stays so for later imports. Otherwise the field
            // is recomputed with the same text rules as get_object_styles_for_category, so
            // identical settings produce identical strings.
            cadstyle.LinkTypes.Add(cadLinkType.Id);
            // Import names are joined with newlines, one line per further import that shares the
            // layer.
            cadstyle.ImportName = cadstyle.ImportName + "\n" + cadLinkType.Name;

            GfxSetting gfx = cadstyle.ObjectStyle;

            if (gfx.LineWeight != "<Varies>")
            {
                // For example, if the first import has weight "1" and this one has "3", the field
                // becomes "<Varies>" and apply leaves both imports' weights as they are.
                if (gfx.LineWeight != category.GetLineWeight(GraphicsStyleType.Projection).ToString())
                {
                    gfx.LineWeight = "<Varies>";
                }
            }

            if (gfx.LinePattern != "<Varies>")
            {
                string pattern_name = "";

                var pattern = category.GetLinePatternId(GraphicsStyleType.Projection);

                if (pattern != LinePatternElement.GetSolidPatternId()) // Ie a pattern not solid
                {
                    var full_pattern = (doc.GetElement(pattern) as LinePatternElement);

                    if (full_pattern != null)
                    {
                        pattern_name = full_pattern.Name;
                    }
                    else
                    {
                        pattern_name = "<Unknown>";
                    }
                }
                else
                {
                    pattern_name = "Solid";
                }

                // Names are compared as text, so two different pattern ids that both fail to
                // resolve both read "<Unknown>" and count as equal.
                if (pattern_name != gfx.LinePattern)
                {
                    gfx.LinePattern = "<Varies>";
                }
            }

            if (gfx.LineColor != "<Varies>")
            {
                string color_rgb = "";

                if (category.LineColor.Equals(Autodesk.Revit.DB.Color.InvalidColorValue) || !category.LineColor.IsValid)
                {
                    // Nothing to do here really as Revit won't display Invalid Colors

                    color_rgb = "<By Category>";
                }
                else
                {
                    color_rgb = category.LineColor.Red.ToString() + "," + category.LineColor.Green.ToString() + "," + category.LineColor.Blue.ToString();
                }

                if (color_rgb != gfx.LineColor)
                {
                    // A varying colour also gets the neutral AntiqueWhite swatch. Apply skips
                    // "<Varies>", so each import keeps its own colour.
                    gfx.LineColor = "<Varies>";
                    gfx.Color = new SolidColorBrush(Brushes.AntiqueWhite.Color);
                }
            }

            if (gfx.Material != "<Varies>")
            {
                // No material on both imports stays "None", as get_object_styles_for_category names it.
                if (gfx.Material == (category.Material == null ? "None" : category.Material.Name.ToString()))
                {
                }
                else
                {
                    // When the materials differ, or one import has a material and the other has
                    // none, the field becomes "<Varies>", which apply skips.
                    gfx.Material = "<Varies>";
                }
            }
        }

        /// <summary>
        /// Refreh
        /// </summary>
        public void reset_refresh_ui()
        {
            // Discards every merged style, including store edits not yet applied, and re-reads the
            // model. The apply buttons call this so the grid shows what Revit now holds.
            all_cad_styles.Clear();
            fill_all_cad_styles();

            refresh_ui();
        }

        /// <summary>
        /// Save the UI Values to the backing sets and then refresh.
        /// </summary>
        public void save_then_refresh()
        {
            // Copies the flat display values, which the grid edits, into the store of the current
            // mode, but only for styles in cadstyles. Any refresh_ui call overwrites the display
            // values from the store, so this must run before anything else refreshes, or grid
            // edits are lost.
            foreach (CADStyle cad_style in cadstyles)
            {
                if (selectedmodeindex == 0)
                {
                    cad_style.ObjectStyle.Visible = cad_style.Visible;
                    cad_style.ObjectStyle.LineWeight = cad_style.LineWeight;
                    cad_style.ObjectStyle.LineColor = cad_style.LineColor;
                    cad_style.ObjectStyle.Color = cad_style.Color;
                    cad_style.ObjectStyle.RevitLineColor = cad_style.RevitLineColor;
                    cad_style.ObjectStyle.LinePattern = cad_style.LinePattern;
                    cad_style.ObjectStyle.Material = cad_style.Material;
                }

                if (selectedmodeindex == 1)
                {
                    cad_style.ActiveViewStyle.Visible = cad_style.Visible;
                    cad_style.ActiveViewStyle.LineWeight = cad_style.LineWeight;
                    cad_style.ActiveViewStyle.LineColor = cad_style.LineColor;
                    cad_style.ActiveViewStyle.Color = cad_style.Color;
                    cad_style.ActiveViewStyle.RevitLineColor = cad_style.RevitLineColor;
                    cad_style.ActiveViewStyle.LinePattern = cad_style.LinePattern;
                    cad_style.ActiveViewStyle.Material = cad_style.Material;
                }
            }

            // Copies the saved store back into the display values, which now match what was just
            // saved.
            refresh_ui();
        }

        /// <summary>
        /// Refreh the CADStyles Colleciton based on the UI Settings
        /// Used by Optiopns min and the reset button as those
        /// prevent a recollection of all imports
        /// </summary>
        public void refresh_ui()
        {
            // The same ObservableCollection instance is cleared and refilled rather than replaced,
            // so anything holding a reference to cadstyles keeps seeing the current contents.
            cadstyles.Clear();

            foreach (CADStyle style in all_cad_styles)
            {
                // A layer is shown only when it matches the include filter and does not match the
                // exclude filter; an empty filter does not restrict.
                if (this.check_filter(style.LayerName) && this.check_minus_filter(style.LayerName))
                {
                    cadstyles.Add(style);
                }
            }

            // The display values are refreshed for every style in the master list, including those
            // now hidden by the filters, so export sees current-mode values for all layers.
            copy_styles_to_UIcurrent();

            this.RaisePropertyChanged("CADStyles");
        }

        /// <summary>
        /// Copy Base Data to UI Current.
        /// </summary>
        private void copy_styles_to_UIcurrent()
        {
            foreach (CADStyle cad_style in all_cad_styles)
            {
                GfxSetting gfx = cad_style.ObjectStyle;

                if (this.selectedmodeindex == 1)
                {
                    // Any mode other than 1 reads ObjectStyle, so the display always reflects one
                    // of the two stores.
                    gfx = cad_style.ActiveViewStyle;
                }

                cad_style.Visible = gfx.Visible;
                cad_style.LineWeight = gfx.LineWeight;
                cad_style.LineColor = gfx.LineColor;
                cad_style.Color = gfx.Color;
                cad_style.RevitLineColor = gfx.RevitLineColor;
                cad_style.LinePattern = gfx.LinePattern;
                cad_style.Material = gfx.Material;
            }
        }

        /// <summary>
        /// Apply user filter
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        private bool check_filter(string name)
        {
            // The pattern is wrapped in parentheses before it is checked. For example, "WALL|DOOR"
            // becomes "(WALL|DOOR)" and matches any layer name containing either word, ignoring
            // case. An empty filter, or one that fails to parse such as "[", lets every layer
            // through.
            string filter = "(" + this.regexfilter + ")";

            if (IsValidRegex(filter) && this.regexfilter.Length > 0)
            {
                Regex re = new Regex(filter, RegexOptions.IgnoreCase);

                // Match searches anywhere in the name, so anchors such as ^ and $ are needed to
                // match the whole layer name.
                if (!re.Match(name).Success)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Apply user minus filter
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        private bool check_minus_filter(string name)
        {
            // For example, "^0$" becomes "(^0$)" and hides only a layer named exactly "0". A
            // malformed or empty pattern hides nothing.
            string filter = "(" + this.regexminusfilter + ")";

            if (IsValidRegex(filter) && this.regexminusfilter.Length > 0)
            {
                Regex re = new Regex(filter, RegexOptions.IgnoreCase);

                if (re.Match(name).Success)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Some help for regex function above.
        /// </summary>
        /// <param name="pattern"></param>
        /// <returns></returns>
        private static bool IsValidRegex(string pattern)
        {
            if (string.IsNullOrEmpty(pattern)) return false;

            try
            {
                // The pattern is tested by running it against an empty input, because Regex throws
                // ArgumentException when a pattern cannot be parsed.
                Regex.Match("", pattern);
            }
            catch (ArgumentException)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Apply Object Styles
        /// </summary>
        public void button_apply_object_styles()
        {
            // Nothing happens, not even a refresh, when the filtered list is empty. Only styles
            // passing the regex filters are written.
            if (this.cadstyles.Count > 0)
            {
                using (Transaction subt = new Transaction(doc))
                {
                    var subt_start_status = subt.Start("ISM - Apply Object Styles");
                    // Changes are made only when the transaction actually started, and the dialog
                    // is shown only when Commit does not report Committed.
                    if (subt_start_status == TransactionStatus.Started)
                    {
                        // The Selected entries are gathered once per run and then reused for every
                        // style and link type in the loops below.
                        var selected_link_types = combolinktypes.Where(c => c.Selected).ToList();

                        foreach (CADStyle cad_style in this.cadstyles)
                        {
                            // Placeholder ids are skipped, and each remaining link type that
                            // shares the layer gets the same settings written.
                            foreach (ElementId link_id in cad_style.LinkTypes.Where(i => i.Equals(ElementId.InvalidElementId) == false))
                            {
                                var cad_link_type = (doc.GetElement(link_id) as CADLinkType);

                                // If not selected we won't process...
                                if (selectedlinktypeindex == 1 && selected_link_types.Any(s => s.Name == cad_link_type.Name) == false)
                                {
                                    // Uses the same link-type filtering as fill_all_cad_styles, so
                                    // only imports from the chosen link type or types are changed.
                                    continue;
                                }
                                if (selectedlinktypeindex > 1 && combolinktypes[selectedlinktypeindex].Name != cad_link_type.Name)
                                {
                                    continue;
                                }

                                // The subcategory is found by layer name. This resolves for ids
                                // added during fill_all_cad_styles, because each id was recorded
                                // from a subcategory with exactly this name.
                                Category category = cad_link_type.Category.SubCategories[cad_style.LayerName];

                                GfxSetting object_style_settings = cad_style.ObjectStyle;

                                // "<Varies>", null and empty leave the weight untouched. Any other
                                // text must be an integer such as "3", because non-numeric text
                                // makes int.Parse throw while the transaction is open.
                                if (object_style_settings.LineWeight != null && object_style_settings.LineWeight != "<Varies>" && object_style_settings.LineWeight != "")
                                {
                                    category.SetLineWeight(int.Parse(object_style_settings.LineWeight), GraphicsStyleType.Projection);
                                }
                                if (object_style_settings.LineColor != null && object_style_settings.LineColor != "<Varies>" && object_style_settings.LineColor != "<By Category>" && object_style_settings.LineColor != "")
                                {
                                    // The text only decides whether to write. The value written is
                                    // RevitLineColor, which import, the colour buttons and the
                                    // Revit read keep in step with the text.
                                    category.LineColor = object_style_settings.RevitLineColor;
                                }
                                if (object_style_settings.LinePattern != null && object_style_settings.LinePattern != "<Varies>" && object_style_settings.LinePattern != "")
                                {
                                    // Pattern names are resolved through the combo list, whose
                                    // first entry is the solid pattern.
                                    var pattern = linepatterns.FirstOrDefault(x => x.Name == object_style_settings.LinePattern)?.Id ?? ElementId.InvalidElementId;

                                    // The name is resolved through the combo list. A name with no
                                    // entry, such as "<Unknown>", falls back to the solid pattern
                                    // instead of being skipped.
                                    if (pattern != ElementId.InvalidElementId)
                                    {
                                        category.SetLinePatternId(pattern, GraphicsStyleType.Projection);
                                    }
                                    else
                                    {
                                        category.SetLinePatternId(Autodesk.Revit.DB.LinePatternElement.GetSolidPatternId(), GraphicsStyleType.Projection);
                                    }
                                }
                                if (object_style_settings.Material != null && object_style_settings.Material != "<Varies>" && object_style_settings.Material != "")
                                {
                                    // The material name is looked up in the combo list. "None", or
                                    // any other name not in the list, is resolved through
                                    // InvalidElementId before being assigned.
                                    var material = (doc.GetElement(materials.FirstOrDefault(x => x.Name == object_style_settings.Material)?.Id ?? ElementId.InvalidElementId) as Autodesk.Revit.DB.Material);
                                    category.Material = material;
                                }
                            }
                        }

                        if (TransactionStatus.Committed != subt.Commit())
                        {
                            TaskDialog.Show("Failure", "Could Not Apply Object Styles!");
                        }
                    }
                }

                // The master list is rebuilt from the model once the transaction has ended,
                // whether or not Commit succeeded.
                reset_refresh_ui();
            }
        }

        /// <summary>
        /// Apply Active View Styles Styles
        /// </summary>
        public void button_apply_active_view()
        {
            if (this.cadstyles.Count > 0)
            {
                // When the active view uses a template, the template's overrides are edited
                // instead of the view's, matching the button flags set in the constructor.
                if (!active_view.ViewTemplateId.Equals(ElementId.InvalidElementId))
                {
                    var view_template = (doc.GetElement(active_view.ViewTemplateId) as Autodesk.Revit.DB.View);

                    apply_to_view(view_template, "ISM - Apply to View Template");
                }
                else
                {
                    apply_to_view(this.active_view, "ISM - Apply to Active View");
                }

                // Rebuilds from Revit so the view store shows the overrides as now stored in the
                // target view or template.
                reset_refresh_ui();
            }
        }

        /// <summary>
        /// Dispatches on selectedmodeindex after saving; modes other than 0 and 1 save the display
        /// values and apply nothing.
        /// </summary>
        public void button_apply()
        {
            // Edits made in the grid reach the current mode's store, which apply reads.
            save_then_refresh();

            if (this.selectedmodeindex == 0)
            {
                button_apply_object_styles();
            }

            if (this.selectedmodeindex == 1)
            {
                button_apply_active_view();
            }
        }

        /// <summary>
        /// Writes the view store of each displayed style as category overrides on the given view,
        /// with the same link-type filtering as the object-style path. Material is not part of view
        /// overrides and is ignored here.
        /// </summary>
        public void apply_to_view(Autodesk.Revit.DB.View view, string transaction_name)
        {
            using (Transaction subt = new Transaction(doc))
            {
                var subt_start_status = subt.Start(transaction_name);
                if (subt_start_status == TransactionStatus.Started)
                {
                    var selected_link_types = combolinktypes.Where(c => c.Selected).ToList();

                    foreach (CADStyle cad_style in this.cadstyles)
                    {
                        foreach (ElementId link_id in cad_style.LinkTypes.Where(i => i.Equals(ElementId.InvalidElementId) == false))
                        {
                            var cad_link_type = (doc.GetElement(link_id) as CADLinkType);

                            // If not selected we won't process...
                            if (selectedlinktypeindex == 1 && selected_link_types.Any(s => s.Name == cad_link_type.Name) == false)
                            {
                                continue;
                            }

                            if (selectedlinktypeindex > 1 && combolinktypes[selectedlinktypeindex].Name != cad_link_type.Name)
                            {
                                continue;
                            }

                            Category category = cad_link_type.Category.SubCategories[cad_style.LayerName];

                            // A fresh OverrideGraphicSettings is built for each subcategory and
                            // then passed to SetCategoryOverrides, which replaces the
                            // subcategory's overrides. Overrides not set on this object are
                            // therefore not kept.
                            OverrideGraphicSettings ogs = new OverrideGraphicSettings();

                            if (cad_style.ActiveViewStyle.LineWeight != null && cad_style.ActiveViewStyle.LineWeight != "<Varies>" && cad_style.ActiveViewStyle.LineWeight != "")
                            {
                                // As in the object-style path, any weight text other than
                                // "<Varies>" or empty must parse as an integer.
                                ogs.SetProjectionLineWeight(int.Parse(cad_style.ActiveViewStyle.LineWeight));
                            }
                            if (cad_style.ActiveViewStyle.LineColor != null && cad_style.ActiveViewStyle.LineColor != "<Varies>" && cad_style.ActiveViewStyle.LineColor != "<By Category>" && cad_style.ActiveViewStyle.LineColor != "")
                            {
                                ogs.SetProjectionLineColor(cad_style.ActiveViewStyle.RevitLineColor);
                            }
                            if (cad_style.ActiveViewStyle.LinePattern != null && cad_style.ActiveViewStyle.LinePattern != "<Varies>" && cad_style.ActiveViewStyle.LinePattern != "")
                            {
                                // An unknown pattern name falls back to solid, while a null or
                                // empty LinePattern sets no pattern override at all.
                                var pattern = linepatterns.FirstOrDefault(x => x.Name == cad_style.ActiveViewStyle.LinePattern)?.Id ?? ElementId.InvalidElementId;

                                if (pattern != ElementId.InvalidElementId)
                                {
                                    ogs.SetProjectionLinePatternId(pattern);
                                }
                                else
                                {
                                    ogs.SetProjectionLinePatternId(Autodesk.Revit.DB.LinePatternElement.GetSolidPatternId());
                                }
                            }

                            // Force to True or False - not all will return True for validation if
                            // visible setting is real or not for all cases - but we can assign it..
                            if (view.CanCategoryBeHidden(category.Id))
                            {
                                // Overrides and visibility are written only for subcategories the
                                // view reports it can hide; others are left unchanged.
                                view.SetCategoryOverrides(category.Id, ogs);
                                if (cad_style.ActiveViewStyle.Visible == true)
                                {
                                    // The hidden flag is always written for such subcategories, so
                                    // a visible store actively un-hides a layer that was hidden.
                                    view.SetCategoryHidden(category.Id, false);
                                }
                                else
                                {
                                    view.SetCategoryHidden(category.Id, true);
                                }
                            }
                        }
                    }

                    if (TransactionStatus.Committed != subt.Commit())
                    {
                        TaskDialog.Show("Failure", "Could Not Apply Object Styles!");
                    }
                }
            }
        }

        /// <summary>
        /// Import Styles
        /// </summary>
        public void button_import_styles()
        {
            // The dialog opens next to the model file, and falls back to the desktop when that
            // directory does not exist.
            string path = System.IO.Path.GetDirectoryName(doc.PathName);

            IList<CADStyle> imported_styles = new List<CADStyle>();

            OpenFileDialog lOpenFileDialog = new OpenFileDialog();
            if (System.IO.Directory.Exists(path))
            {
                lOpenFileDialog.InitialDirectory = path;
            }
            else
            {
                lOpenFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
            }

            lOpenFileDialog.Title = "Please Locate a Settings File";
            lOpenFileDialog.DefaultExt = ".json";
            lOpenFileDialog.Filter = "JSON documents (.json)|*.json";

            if (lOpenFileDialog.ShowDialog() == true)
            {
                var file_name = lOpenFileDialog.FileName;

                if (File.Exists(file_name))
                {
                    JsonSerializerOptions options = new JsonSerializerOptions { WriteIndented = true };

                    string json = File.ReadAllText(file_name);

                    try
                    {
                        // Only LayerName, Visible, LineWeight, LineColor, LinePattern and Material
                        // are read from the file, because the other CADStyle properties are marked
                        // JsonIgnore.
                        imported_styles = JsonSerializer.Deserialize<IList<ISM_Model.CADStyle>>(json, options);
                    }
                    catch (Exception exc)
                    {
                        // After a parse failure imported_styles stays the empty list, so the loop
                        // below does nothing.
                        TaskDialog.Show("R", "Custom Parameter File Read but not Understood.\nPlease Verify or Delete!\n\n" + exc.Message);
                    }
                }
            }

            if (imported_styles.Count > 0)
            {
                foreach (var imported_style in imported_styles)
                {
                    // Entries are matched to the master list by layer name, and names not present
                    // in the current model are ignored.
                    var cs = all_cad_styles.FirstOrDefault(i => i.LayerName == imported_style.LayerName);

                    if (cs != null)
                    {
                        GfxSetting updatedstyle = new GfxSetting();

                        // Make the Color Conversions and Setup the Render Settings for Revit
                        var colors = imported_style.LineColor?.Split(',');
                        // Only text with exactly three comma-separated parts sets the colours; for
                        // example, "128,64,0" gives that Revit colour and swatch. A part outside 0
                        // to 255, or a non-numeric part, makes byte.Parse throw, and that
                        // exception is not caught here.
                        if (colors?.Length == 3)
                        {
                            updatedstyle.RevitLineColor = new Autodesk.Revit.DB.Color(byte.Parse(colors[0]), byte.Parse(colors[1]), byte.Parse(colors[2]));

                            var winmed_color = System.Windows.Media.Brushes.Red.Color;
                            winmed_color.R = updatedstyle.RevitLineColor.Red;
                            winmed_color.G = updatedstyle.RevitLineColor.Green;
                            winmed_color.B = updatedstyle.RevitLineColor.Blue;
                            var Brush = new System.Windows.Media.SolidColorBrush(winmed_color);
                            Brush.Opacity = 1;

                            updatedstyle.Color = Brush;
                        }

                        // LineColor text is copied even when it did not parse, so "<By Category>"
                        // or "<Varies>" travels through and apply later skips it.
                        updatedstyle.LineColor = imported_style.LineColor;
                        updatedstyle.LineWeight = imported_style.LineWeight;
                        updatedstyle.LinePattern = imported_style.LinePattern;
                        updatedstyle.Material = imported_style.Material;
                        updatedstyle.Visible = imported_style.Visible;

                        // The current mode's store is replaced as a whole, and the other store is
                        // left unchanged. JsonSetting keeps a reference to the same imported
                        // settings.
                        cs.JsonSetting = updatedstyle;
                        if (selectedmodeindex == 0) cs.ObjectStyle = updatedstyle;
                        if (selectedmodeindex == 1) cs.ActiveViewStyle = updatedstyle;
                    }
                }

                // Copies the imported values into the display fields of the styles that pass the
                // filters.
                refresh_ui();
            }
        }

        /// <summary>
        /// Export Style
        /// </summary>
        public void button_export_styles()
        {
            // The default folder follows the same rule as import: the model's folder if it exists,
            // else the desktop.
            string path = System.IO.Path.GetDirectoryName(doc.PathName);

            var save_name = "Imported Styles Manager Setttings.json";

            SaveFileDialog lSaveFileDialog = new SaveFileDialog();

            if (System.IO.Directory.Exists(path))
            {
                lSaveFileDialog.InitialDirectory = path;
            }
            else
            {
                lSaveFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
            }

            lSaveFileDialog.Title = "Please Locate Where to Save the Settings File";
            lSaveFileDialog.FileName = save_name;
            lSaveFileDialog.DefaultExt = ".json";
            lSaveFileDialog.Filter = "JSON documents (.json)|*.json";

            if (lSaveFileDialog.ShowDialog() == true)
            {
                try
                {
                    JsonSerializerOptions options = new JsonSerializerOptions { WriteIndented = true };

                    // The whole master list is written, including layers hidden by the filters.
                    // Each entry has only its display values, which refresh_ui last copied from
                    // the current mode's store.
                    var json = JsonSerializer.Serialize(all_cad_styles, options);
                    File.WriteAllText(lSaveFileDialog.FileName, json);
                }
                catch (Exception exc)
                {
                    // A path that is not rooted gets a separate message; any other failure shows
                    // the exception text.
                    if (!System.IO.Path.IsPathRooted(lSaveFileDialog.FileName))
                    {
                        TaskDialog.Show("Failure", "Unable to save Settings!\nPath might not be suitable - Are you using ACC?\n");
                    }
                    else
                    {
                        TaskDialog.Show("Failure", "Failed to Save Parameter Configuration. Sorry about that.\n" + exc.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Apply Line Weight
        /// </summary>
        public void button_apply_weight()
        {
            foreach (var cadstyle in cadstyles)
            {
                // Only displayed styles change, and only the current mode's store. refresh_ui then
                // copies the store into the display values.
                if (selectedmodeindex == 0) cadstyle.ObjectStyle.LineWeight = this.lineweights[selectedweightindex].Weight;
                if (selectedmodeindex == 1) cadstyle.ActiveViewStyle.LineWeight = this.lineweights[selectedweightindex].Weight;
            }
            refresh_ui();
        }

        /// <summary>
        /// Select Color from Dialog
        /// </summary>
        public void button_select_color()
        {
            Autodesk.Revit.UI.ColorSelectionDialog cpick = new Autodesk.Revit.UI.ColorSelectionDialog();
            var selected = cpick.Show();

            // Only a confirmed choice replaces apply_color; cancelling keeps the previous colour.
            if (selected.Equals(Autodesk.Revit.UI.ItemSelectionDialogResult.Confirmed))
            {
                // Make the Color Conversions and Setup the Render Settings for Revit

                var winmed_color = System.Windows.Media.Brushes.Red.Color;
                winmed_color.R = cpick.SelectedColor.Red;
                winmed_color.G = cpick.SelectedColor.Green;
                winmed_color.B = cpick.SelectedColor.Blue;
                // A new SolidColorBrush defaults to opacity 1, and the colour struct keeps Red's
                // alpha of 255, so the swatch is opaque.
                var Brush = new System.Windows.Media.SolidColorBrush(winmed_color);

                apply_color = Brush;
                this.RaisePropertyChanged("ApplyColor");
            }
        }

        /// <summary>
        /// Override all with same color
        /// </summary>
        public void button_apply_color()
        {
            foreach (var cadstyle in cadstyles)
            {
                if (selectedmodeindex == 0)
                {
                    // The Revit colour, the "R,G,B" text and the swatch are set together, so apply
                    // and the grid agree. For example, light blue writes "173,216,230".
                    cadstyle.ObjectStyle.RevitLineColor = new Autodesk.Revit.DB.Color(apply_color.Color.R, apply_color.Color.G, apply_color.Color.B);
                    cadstyle.ObjectStyle.LineColor = apply_color.Color.R.ToString() + "," + apply_color.Color.G.ToString() + "," + apply_color.Color.B.ToString();
                    // Brush refers to apply_color itself, not a copy, so every changed style
                    // shares that one brush instance.
                    SolidColorBrush Brush = apply_color;
                    Brush.Opacity = 1;
                    cadstyle.ObjectStyle.Color = Brush;
                }

                if (selectedmodeindex == 1)
                {
                    cadstyle.ActiveViewStyle.RevitLineColor = new Autodesk.Revit.DB.Color(apply_color.Color.R, apply_color.Color.G, apply_color.Color.B);
                    cadstyle.ActiveViewStyle.LineColor = apply_color.Color.R.ToString() + "," + apply_color.Color.G.ToString() + "," + apply_color.Color.B.ToString();
                    SolidColorBrush Brush = apply_color;
                    Brush.Opacity = 1;
                    cadstyle.ActiveViewStyle.Color = Brush;
                }
            }
            refresh_ui();
        }

        /// <summary>
        /// Override all with same pattern
        /// </summary>
        public void button_apply_pattern()
        {
            foreach (var cadstyle in cadstyles)
            {
                // The pattern's name is stored, not its id; apply later resolves it through
                // linepatterns, and Solid is at index 0.
                if (selectedmodeindex == 0) cadstyle.ObjectStyle.LinePattern = this.linepatterns[selectedpatternindex].Name;
                if (selectedmodeindex == 1) cadstyle.ActiveViewStyle.LinePattern = this.linepatterns[selectedpatternindex].Name;
            }
            refresh_ui();
        }

        /// <summary>
        /// Override all with same material
        /// </summary>
        public void button_apply_material()
        {
            foreach (var cadstyle in cadstyles)
            {
                // The material name is stored; apply resolves it back to an element through the
                // materials list.
                if (selectedmodeindex == 0) cadstyle.ObjectStyle.Material = this.materials[selectedmaterialindex].Name;
                if (selectedmodeindex == 1) cadstyle.ActiveViewStyle.Material = this.materials[selectedmaterialindex].Name;
            }
            refresh_ui();
        }

        /// <summary>
        /// User selected color from fill button
        /// </summary>
        public void button_click_layer(object o)
        {
            // The layer is looked up by the text of the argument among the displayed styles only.
            // If a CADStyle is passed, its ToString supplies the layer name.
            var layername = o.ToString();
            var cs = cadstyles.FirstOrDefault(x => x.LayerName == layername);

            if (cs != null)
            {
                Autodesk.Revit.UI.ColorSelectionDialog cpick = new Autodesk.Revit.UI.ColorSelectionDialog();
                var selected = cpick.Show();

                if (selected.Equals(Autodesk.Revit.UI.ItemSelectionDialogResult.Confirmed))
                {
                    // Make the Color Conversions and Setup the Render Settings for Revit
                    var winmed_color = System.Windows.Media.Brushes.Red.Color;
                    winmed_color.R = cpick.SelectedColor.Red;
                    winmed_color.G = cpick.SelectedColor.Green;
                    winmed_color.B = cpick.SelectedColor.Blue;
                    var Brush = new System.Windows.Media.SolidColorBrush(winmed_color);

                    // The picked colour goes into the current mode's store with matching text and
                    // swatch, then refresh_ui shows it.
                    if (selectedmodeindex == 0)
                    {
                        cs.ObjectStyle.Color = Brush;

                        cs.ObjectStyle.RevitLineColor = cpick.SelectedColor;
                        cs.ObjectStyle.LineColor = cpick.SelectedColor.Red.ToString() + "," + cpick.SelectedColor.Green.ToString() + "," + cpick.SelectedColor.Blue.ToString();
                    }

                    if (selectedmodeindex == 1)
                    {
                        cs.ActiveViewStyle.Color = Brush;

                        cs.ActiveViewStyle.RevitLineColor = cpick.SelectedColor;
                        cs.ActiveViewStyle.LineColor = cpick.SelectedColor.Red.ToString() + "," + cpick.SelectedColor.Green.ToString() + "," + cpick.SelectedColor.Blue.ToString();
                    }

                    refresh_ui();
                }
            }
        }

        /// <summary>
        /// Clear the regex filter
        /// </summary>
        public void button_clearregexfilter()
        {
            // Refreshes only when the filter actually changes, so clearing an empty filter keeps
            // the current display values.
            if (this.regexfilter != "")
            {
                this.regexfilter = "";
                this.RaisePropertyChanged("RegExFilter");
                this.refresh_ui();
            }
        }

        /// <summary>
        /// Clear the regex minus filter
        /// </summary>
        public void button_clearregexminusfilter()
        {
            if (this.regexminusfilter != "")
            {
                this.regexminusfilter = "";
                this.RaisePropertyChanged("RegExMinusFilter");
                this.refresh_ui();
            }
        }

        /// <summary>
        /// Handle Close.
        /// </summary>
        public void button_close()
        {
            // Builds the EventArgs and raises the close request to whatever handler is attached to
            // OnRequestClose.
            this.OnRequestClose(this, new EventArgs());
        }

/////////////////// END MODEL CLASS
/////////////////// CAD STYLE

        public class CADStyle
        {
            /// <summary>
            /// The layer name is the key used to merge imports, to find subcategories on apply, and
            /// to match entries during JSON import.
            /// </summary>
            public string LayerName { get; set; }

            [JsonIgnore]
            public string ImportName { get; set; } // NOT perfect, but simplified for now.

            /// <summary>
            /// The ids of every link type sharing this layer; apply writes to each of them.
            /// </summary>
            [JsonIgnore]
            public IList<ElementId> LinkTypes { get; set; }

            [JsonIgnore]
            public int LinkCount
            {
                get
                {
                    // Styles deserialized from JSON have no LinkTypes, since it is JsonIgnore, so
                    // the count is 0 for them.
                    if (LinkTypes != null)
                    {
                        return LinkTypes.Count;
                    }
                    return 0;
                }
            }

            [JsonIgnore]
            public GfxSetting ObjectStyle { get; set; }

            [JsonIgnore]
            public GfxSetting ActiveViewStyle { get; set; }

            /// <summary>
            /// Set only by button_import_styles, to the settings taken from the file.
            /// </summary>
            [JsonIgnore]
            public GfxSetting JsonSetting { get; set; }

            [JsonIgnore]
            public string Status { get; set; }

            /// <summary>
            /// Display values of the current mode. The grid edits these, save_then_refresh copies
            /// them into a store, and JSON export and import use them.
            /// </summary>
            public bool Visible { get; set; }
            public string LineWeight { get; set; }

            public string LineColor { get; set; } // Text Display only - no UX control

            [JsonIgnore]
            public SolidColorBrush Color { get; set; } // Text Display only - no UX control

            [JsonIgnore]
            public Autodesk.Revit.DB.Color RevitLineColor { get; set; } // Text Display only - no UX control

            public string LinePattern { get; set; }
            public string Material { get; set; }

            /// <summary>
            /// Returns the layer name, so displaying a style or calling ToString on it yields its
            /// key.
            /// </summary>
            public override string ToString()
            {
                return this.LayerName;
            }
        } // cadstyle

/////////////////// GFX Setting

        public class GfxSetting
        {
            /// <summary>
            /// One set of draw settings for a layer. Text fields may hold "&lt;Varies&gt;", "&lt;By
            /// Category&gt;", "&lt;Unknown&gt;" or "None", and apply skips the first two when
            /// writing.
            /// </summary>
            public bool Visible { get; set; }
            public string LineWeight { get; set; }

            public string LineColor { get; set; } // Text Display only - no UX control

            [JsonIgnore]
            public SolidColorBrush Color { get; set; } // Text Display only - no UX control

            [JsonIgnore]
            public Autodesk.Revit.DB.Color RevitLineColor { get; set; } // Text Display only - no UX control

            public string LinePattern { get; set; }
            public string Material { get; set; }
        }

/////////////////// COMBO ITEM

        public class ComboItem : System.Object
        {
            /// <summary>
            /// Items shared by every combo box: patterns, materials and link types use Name and Id,
            /// and weights use only Weight.
            /// </summary>
            public string Name { get; set; }
            public Autodesk.Revit.DB.ElementId Id { get; set; }

            /// <summary>
            /// Read only by the link-type filters when selectedlinktypeindex is 1; matching is by
            /// Name.
            /// </summary>
            public bool Selected { get; set; }

            public string Weight { get; set; }

            /// <summary>
            /// Returns Name, which is null for the weight items built in fill_weights.
            /// </summary>
            public override string ToString()
            {
                return Name;
            }

            public string Visibility { get; set; }
        }
    }
}
