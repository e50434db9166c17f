/*
 * Backs a WPF dialog that lets the user pick which Revit levels to export as XML files. The
 * constructor reads the document from ConfigurationManager and builds one Level2Export row per
 * level, recording its room count and whether its output file already exists. It then turns the
 * chosen orientation and format enums into mutually exclusive bool flags and sets the rotation
 * label. check_export_enabled and update_rotation report their changes through PropertyChanged.
 * Both buttons clear selectedlevels and then raise OnRequestClose, so the caller reads
 * selectedlevels after the dialog closes to learn which levels to export.
 */
using System;
using MaterialDesignThemes.Wpf;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using Fi2NG.Model.Classes;
using System.IO;

namespace Fi2NG.Model
{
    partial class Fi2NG_ExportSelection_Model : INotifyPropertyChanged
    {
        private Autodesk.Revit.DB.Document doc;
        private Autodesk.Revit.UI.ExternalCommandData data;

        public event PropertyChangedEventHandler PropertyChanged;

        public event EventHandler OnRequestClose;


        public ObservableCollection<Level2Export> levels2export = new ObservableCollection<Level2Export>();

        /// <summary>
        /// Holds the result handed back to the caller; after button_close it is empty.
        /// </summary>
        public IList<Autodesk.Revit.DB.Level> selectedlevels = new List<Autodesk.Revit.DB.Level>();

        public string gridtitle = "";

        public string xmlrotation = "";

        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Each group (orientation, format) is kept with exactly one flag true by the constructor's
        /// switches.
        /// </summary>
        public bool orientation_internal = true,orientation_projectnorth, orientation_byregionview, export122, export131,export131enabled,export131symetri=true;

        public bool button_exportenabled = true;

        public Fi2NG_ExportSelection_Model(IList<int> roomCounts, string path, IList<Autodesk.Revit.DB.Level> _levels,string _phasename, Classes.ExportOptions.ExportOrientation exportOrientation, Classes.ExportOptions.ExportFormat exportFormat) { 
            doc = Classes.ConfigurationManager.doc;
            // For example, folder "out" and document "House.rvt" give the prefix "out\House", to
            // which each level's file name is appended.
            var filePrefix = path + "\\" + Path.GetFileNameWithoutExtension(doc.PathName);
            // The caller's list object is stored as is, so the Clear calls in the button methods
            // also empty the list the caller passed in.
            selectedlevels = _levels;
            fill_levels2export(_levels, roomCounts, filePrefix, _phasename);
            switch (exportOrientation)
            {
                case Classes.ExportOptions.ExportOrientation.ProjectNorth:
                    orientation_internal = false;
                    orientation_projectnorth = true;
                    orientation_byregionview = false;
                    break;
                case Classes.ExportOptions.ExportOrientation.ByRegionView:
                    orientation_internal = false;
                    orientation_projectnorth = false;
                    orientation_byregionview = true;
                    break;
                default:
                    orientation_internal = true;
                    orientation_projectnorth = false;
                    orientation_byregionview = false;
                    break;
            }
            switch (exportFormat)
            {
                case Classes.ExportOptions.ExportFormat.Fi2XMLv122:
                    export122 = true;
                    export131 = false;
                    export131symetri = false;
                    break;
                case Classes.ExportOptions.ExportFormat.Fi2XMLv131:
                    export122 = false;
                    export131 = true;
                    export131symetri = false;
                    break;
                default:
                    export122 = false;
                    export131 = false;
                    export131symetri = true;
                    break;
            }
            update_rotation();
            // Uses the phase name as given; the dash-substituted form exists only inside
            // fill_levels2export.
            gridtitle = "Select Levels to Export (Phase: " + _phasename + ")";
        }

        private void fill_levels2export(IList<Autodesk.Revit.DB.Level> levels, IList<int> roomCounts, string path, string _phasename)
        {
            levels2export.Clear();
            int index = 0;
            foreach (Autodesk.Revit.DB.Level level in levels) {
                Level2Export l2e = new Level2Export();
                l2e.Selected = true;
                string lname = level.Name;
                // Any character not allowed in a file name becomes '-', so "A/B" becomes "A-B" in
                // both the displayed name and the file path.
                foreach (char invalidChar in Path.GetInvalidFileNameChars())
                {
                    _phasename = _phasename.Replace(invalidChar, '-');
                    lname = lname.Replace(invalidChar, '-');
                }
                l2e.Name = lname;
                l2e.Level = level;
                // roomCounts must hold at least one entry per level, in the same order as levels.
                l2e.Count = roomCounts[index++].ToString() + " Rooms";
                // The name must match the exporter's naming, e.g. "out\House Level 1 Phase-1.xml",
                // or existing files will not be detected.
                string outfname = path + " " + lname + " " + _phasename + ".xml";
                // A level that already has an output file is marked done, left unselected and
                // shown with its file time; any other level stays selected.
                if (File.Exists(outfname))
                {
                    l2e.Status = PackIconKind.CheckBold;
                    l2e.Selected = false;
                    l2e.FileDate = File.GetLastWriteTime(outfname).ToString("yyyy-MM-dd HH:mm");
                }
                else {
                    l2e.Status = PackIconKind.FileCancelOutline;
                }
                levels2export.Add(l2e);
            }
            check_export_enabled();
        }

        /// <summary>
        /// Disables the button when there are no rows or no row is checked, so an export always has
        /// at least one level.
        /// </summary>
        public void check_export_enabled() {
            button_exportenabled = false;
            if (levels2export.Count > 0)
            {
                if (levels2export.Where(l => l.Selected == true).Count() > 0)
                {
                    button_exportenabled = true;
                }
            }
            RaisePropertyChanged("ButtonExportEnabled");
        }

        public void button_close() {
            selectedlevels.Clear();
            // A handler must already be subscribed, because the event is invoked directly.
            OnRequestClose(this, new EventArgs());
        }

        public void button_export() {
            // The list is rebuilt from the rows currently checked, in display order.
            selectedlevels.Clear();
            if (levels2export.Where(level => level.Selected == true).Any()) {
                foreach (var level in levels2export.Where(level => level.Selected == true))
                {
                    selectedlevels.Add(level.Level);
                }
            }
            OnRequestClose(this, new EventArgs());
        }

        /// <summary>
        /// Shows which orientation the export will use.
        /// </summary>
        public void update_rotation()
        {
            // When more than one flag is set, region view wins over project north, which wins over
            // internal.
            if (orientation_byregionview) { xmlrotation = "By Region View"; }
            else if (orientation_projectnorth) { xmlrotation = "Project North"; }
            else { xmlrotation = "Internal"; }
            RaisePropertyChanged("XMLRotation");
        }
    }
}
