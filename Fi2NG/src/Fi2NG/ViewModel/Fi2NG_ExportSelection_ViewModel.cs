/*
 * View model for the export-selection dialog. Almost every property reads or writes a field on a
 * Fi2NG_ExportSelection_Model, and the buttons map to its methods, so the model holds all the
 * state. The three orientation setters store their flag and then call update_rotation; XMLRotation
 * and the export flags are stored without any follow-up call. Model_PropertyChanged re-raises
 * model notifications under the same name, which is how changes made inside the model reach the
 * bindings.
 */
using Autodesk.Revit.DB;
using Fi2NG.Model;
using Fi2NG.Model.Classes;
using Fi2NG.Model.Parameters;
using Fi2NG.ViewModel.Classes;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;
using System.Windows;
using System.Windows.Input;

namespace Fi2NG.ViewModel
{
    public class Fi2NG_ExportSelection_ViewModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler? PropertyChanged;

        private Fi2NG_ExportSelection_Model _Fi2NG_ExportSelection_Model;



        /// <summary>
        /// The getter returns the model's collection itself, so items added through the binding
        /// land directly in the model.
        /// </summary>
        public ObservableCollection<Level2Export> Levels2Export
        {
            get {
                return Fi2NG_ExportSelection_Model.levels2export;
            }
            set { 
                Fi2NG_ExportSelection_Model.levels2export = value;
            }
        }

        public ICommand ButtonClose
        {
            get { return new RelayCommand(o => Fi2NG_ExportSelection_Model.button_close(), null); }
        }
        public ICommand ButtonExport
        {
            get { return new RelayCommand(o => Fi2NG_ExportSelection_Model.button_export(), null); }
        }
        /// <summary>
        /// Each click runs check_export_enabled in the model; no property change is raised here.
        /// </summary>
        public ICommand CheckCommand
        {
            get { return new RelayCommand(o => Fi2NG_ExportSelection_Model.check_export_enabled(), null); }
        }
        /// <summary>
        /// Exposes the model's selectedlevels list to the view.
        /// </summary>
        public IList<Level> SelectedLevels
        {
            get
            {
                return Fi2NG_ExportSelection_Model.selectedlevels;
            }
            set
            {
                Fi2NG_ExportSelection_Model.selectedlevels = value;
            }
        }
        /// <summary>
        /// Writing here changes only the model field; the button's state is refreshed only when the
        /// model raises "ButtonExportEnabled".
        /// </summary>
        public bool ButtonExportEnabled
        {
            get
            {
                return Fi2NG_ExportSelection_Model.button_exportenabled;
            }
            set
            {
                Fi2NG_ExportSelection_Model.button_exportenabled = value;
            }
        }
        /// <summary>
        /// Export122, Export131, Export131Symetri and Export131Enabled each pass straight through
        /// to the model field of the same name.
        /// </summary>
        public bool Export122
        {
            get
            {
                return Fi2NG_ExportSelection_Model.export122;
            }
            set
            {
                Fi2NG_ExportSelection_Model.export122 = value;
            }
        }

        public bool Export131
        {
            get
            {
                return Fi2NG_ExportSelection_Model.export131;
            }
            set
            {
                Fi2NG_ExportSelection_Model.export131 = value;
            }
        }

        public bool Export131Symetri
        {
            get
            {
                return Fi2NG_ExportSelection_Model.export131symetri;
            }
            set
            {
                Fi2NG_ExportSelection_Model.export131symetri = value;
            }
        }

        public bool Export131Enabled
        {
            get
            {
                return Fi2NG_ExportSelection_Model.export131enabled;
            }
            set
            {
                Fi2NG_ExportSelection_Model.export131enabled = value;
            }
        }
        
        /// <summary>
        /// The flag is written before update_rotation runs, so that call sees the new value;
        /// reversing the two lines would recompute with the old flag.
        /// </summary>
        public bool OrientationInternal
        {
            get
            {
                return Fi2NG_ExportSelection_Model.orientation_internal;
            }
            set
            {
                Fi2NG_ExportSelection_Model.orientation_internal = value;
                Fi2NG_ExportSelection_Model.update_rotation();
            }
        }
        
        public bool OrientationProjectNorth
        {
            get
            {
                return Fi2NG_ExportSelection_Model.orientation_projectnorth;
            }
            set
            {
                Fi2NG_ExportSelection_Model.orientation_projectnorth = value;
                Fi2NG_ExportSelection_Model.update_rotation();
            }
        }
        
        public bool OrientationByRegionView
        {
            get
            {
                return Fi2NG_ExportSelection_Model.orientation_byregionview;
            }
            set
            {
                Fi2NG_ExportSelection_Model.orientation_byregionview = value;
                Fi2NG_ExportSelection_Model.update_rotation();
            }
        }
        
        /// <summary>
        /// Setting the rotation text directly does not call update_rotation, so a value typed here
        /// is kept until an orientation flag changes.
        /// </summary>
        public string XMLRotation
        {
            get
            {
                return Fi2NG_ExportSelection_Model.xmlrotation;
            }
            set
            {
                Fi2NG_ExportSelection_Model.xmlrotation = value;
            }
        }

        /// <summary>
        /// Read-only, because the title comes entirely from the model.
        /// </summary>
        public string GridTitle {
            get { return Fi2NG_ExportSelection_Model.gridtitle; }
        }

        public string ApplicationTitle
        {
            get
            {
                Assembly assy = Assembly.GetExecutingAssembly();
                FileVersionInfo info = System.Diagnostics.FileVersionInfo.GetVersionInfo(assy.Location);
                string prodName = info.ProductName;
                Version ver = assy.GetName().Version;

                string titleString = "Export Selection" + string.Format(" v{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build);
                return titleString;
            }
        }

        /// <summary>
        /// Raises the event only when at least one handler is subscribed.
        /// </summary>
        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Forwards model notifications one-to-one, so model names must equal the property names
        /// bound in XAML.
        /// </summary>
        public void Model_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            RaisePropertyChanged(e.PropertyName);
        }



        /// <summary>
        /// Must be set before the window binds, because every property above dereferences it.
        /// </summary>
        internal Fi2NG_ExportSelection_Model Fi2NG_ExportSelection_Model { get => _Fi2NG_ExportSelection_Model; set => _Fi2NG_ExportSelection_Model = value; }

    }//class
}
