/*
 * View model for the main rooms window. Most properties forward to fields of a Fi2NG_Model, and
 * the filter and hide settings live in statics on ConfigurationManager. Changing the level or
 * phase index, or HideNotVisible, refreshes the view through RefreshUI. Changing the property or
 * building index rebuilds the dependent combos through UpdateXmlCombos. The two regex filters
 * refresh only after a 500 ms delay. Model_PropertyChanged turns the model's "Combos" notification
 * into six view-model notifications and forwards four other names. Every other name is dropped.
 */
using Fi2NG.Model;
using Fi2NG.Model.Classes;
using Fi2NG.ViewModel.Classes;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows.Input;

namespace Fi2NG.ViewModel
{
    public class Fi2NG_ViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Public field that starts false. Because select_toggle branches on it, the first toggle
        /// calls selectnone and sets the field to true; the next call calls selectall and sets it
        /// back to false.
        /// </summary>
        public bool SelectToggleChecked;
        private Fi2NG_Model _Fi2NG_Model;

        public event PropertyChangedEventHandler? PropertyChanged;

        /// <summary>
        /// async void: each call waits 500 ms on its own and then calls RefreshUI. Earlier pending
        /// calls are not cancelled, so typing three characters quickly leads to three refreshes.
        /// The await resumes on the captured synchronization context, which puts RefreshUI back on
        /// the UI thread when the setter ran there.
        /// </summary>
        private async void check_filter()
        {
            await Task.Delay(500);
            Fi2NG_Model.RefreshUI();
        }

        /// <summary>
        /// Each command getter creates a new RelayCommand, with null as the second argument.
        /// </summary>
        public ICommand ButtonClose
        {
            get { return new RelayCommand(o => Fi2NG_Model.CloseApplication(), null); }
        }

        public ICommand ButtonSelectAll
        {
            get { return new RelayCommand(o => Fi2NG_Model.selectall(), null); }
        }

        public ICommand ButtonSelectNone
        {
            get { return new RelayCommand(o => Fi2NG_Model.selectnone(), null); }
        }

        public ICommand ButtonConfigure
        {
            get { return new RelayCommand(o => Fi2NG_Model.Configure(), null); }
        }

        public ICommand ButtonAddGUIDS
        {
            get { return new RelayCommand(o => Fi2NG_Model.AddGuidsToRooms(), null); }
        }

        public ICommand ButtonAddXML
        {
            get { return new RelayCommand(o => Fi2NG_Model.AddXmlToRooms(), null); }
        }

        public ICommand ButtonCreatePreviews
        {
            get { return new RelayCommand(o => Fi2NG_Model.CreatePreviews(), null); }
        }

        public ICommand ButtonDeletePreviews
        {
            get { return new RelayCommand(o => Fi2NG_Model.DeletePreviews(), null); }
        }

        public ICommand ButtonUpdateAreas
        {
            get { return new RelayCommand(o => Fi2NG_Model.update_areas_in_model(), null); }
        }

        /// <summary>
        /// Calls LoadXml with the argument true.
        /// </summary>
        public ICommand ButtonLoadXML
        {
            get { return new RelayCommand(o => Fi2NG_Model.LoadXml(true), null); }
        }

        public ICommand ButtonExport2Fi2XML
        {
            get { return new RelayCommand(o => Fi2NG_Model.ExportToFi2Xml(), null); }
        }

        public ICommand ButtonClearRegExFilter
        {
            get { return new RelayCommand(o => Fi2NG_Model.button_clearregexfilter(), null); }
        }

        public ICommand ButtonClearRegExMinusFilter
        {
            get { return new RelayCommand(o => Fi2NG_Model.button_clearregexminusfilter(), null); }
        }

        /// <summary>
        /// hide_not_visible_toggle copies HideNotVisible into the static that HideNotVisible itself
        /// reads, so the value stays the same and RefreshUI is not called. Only the property setter
        /// refreshes.
        /// </summary>
        public ICommand HideNotVisibleToggle
        {
            get { return new RelayCommand(o => hide_not_visible_toggle(), null); }
        }

        public ICommand ButtonSelectToggle
        {
            get { return new RelayCommand(o => select_toggle(), null); }
        }

        public string ApplicationTitle
        {
            get
            {
                Assembly assy = Assembly.GetExecutingAssembly();
                FileVersionInfo info = System.Diagnostics.FileVersionInfo.GetVersionInfo(assy.Location);
                string prodName = info.ProductName;
                System.Version ver = assy.GetName().Version;

                string titleString = prodName + string.Format(" v{0}.{1}.{2}", ver.Major, ver.Minor, ver.Build);
                return titleString;
            }
        }

        public ObservableCollection<Fi2Room> Fi2Rooms
        {
            get
            {
                return Fi2NG_Model.fi2rooms;
            }

            set
            {
                Fi2NG_Model.fi2rooms = value;
            }
        }

        public ObservableCollection<ComboItem> ComboLevels
        {
            get
            {
                return Fi2NG_Model.combolevels;
            }

            set
            {
                Fi2NG_Model.combolevels = value;
            }
        }

        public ObservableCollection<ComboItem> ComboAreaTypes
        {
            get
            {
                return Fi2NG_Model.comboareatypes;
            }

            set
            {
                Fi2NG_Model.comboareatypes = value;
            }
        }

        public ObservableCollection<ComboItem> ComboCloseOptions
        {
            get
            {
                return Fi2NG_Model.combocloseoptions;
            }

            set
            {
                Fi2NG_Model.combocloseoptions = value;
            }
        }

        public ObservableCollection<ComboItem> ComboPhases
        {
            get
            {
                return Fi2NG_Model.combophases;
            }

            set
            {
                Fi2NG_Model.combophases = value;
            }
        }

        /// <summary>
        /// The private setter means only the model changes progress, and the view hears of it
        /// through the forwarded "CurrentProgress" notification.
        /// </summary>
        public double CurrentProgress
        {
            get
            {
                return Fi2NG_Model.currentprogress;
            }

            private set
            {
                Fi2NG_Model.currentprogress = value;
            }
        }

        /// <summary>
        /// Always reads true, and any value written is discarded.
        /// </summary>
        public bool AllChecked
        {
            get { return true; }

            set
            {
            }
        }

        public bool ExportEnabled
        {
            get
            {
                return Fi2NG_Model.export_enabled;
            }

            set
            {
                Fi2NG_Model.export_enabled = value;
            }
        }

        /// <summary>
        /// Stores the value in the shared static and then refreshes at once, without raising
        /// PropertyChanged here.
        /// </summary>
        public bool HideNotVisible
        {
            get { return ConfigurationManager.hideNotVisible; }
            set
            {
                ConfigurationManager.hideNotVisible = value; Fi2NG_Model.RefreshUI();
            }
        }

        private void hide_not_visible_toggle()
        {
            if (HideNotVisible) ConfigurationManager.hideNotVisible = true;
            else ConfigurationManager.hideNotVisible = false;
        }

        private void select_toggle()
        {
            if (SelectToggleChecked)
            {
                Fi2NG_Model.selectall();
                SelectToggleChecked = false;
            }
            else
            {
                Fi2NG_Model.selectnone();
                SelectToggleChecked = true;
            }
        }

        /// <summary>
        /// The index is stored before RefreshUI so that the refresh uses the newly selected level;
        /// SelectedPhaseIndex follows the same order.
        /// </summary>
        public int SelectedLevelIndex
        {
            get
            {
                return Fi2NG_Model.selectedlevelindex;
            }

            set
            {
                Fi2NG_Model.selectedlevelindex = value;
                Fi2NG_Model.RefreshUI();
            }
        }

        public int SelectedPhaseIndex
        {
            get
            {
                return Fi2NG_Model.selectedphaseindex;
            }

            set
            {
                Fi2NG_Model.selectedphaseindex = value;
                Fi2NG_Model.RefreshUI();
            }
        }

        public ObservableCollection<ComboItem> ComboProperties
        {
            get
            {
                return Fi2NG_Model.comboproperties;
            }

            set
            {
                Fi2NG_Model.comboproperties = value;
            }
        }

        /// <summary>
        /// The arguments narrow as the selection moves down. A property change passes (false, true,
        /// true), a building change passes (false, false, true), and a plane change makes no call.
        /// </summary>
        public int SelectedPropertyIndex
        {
            get
            {
                return Fi2NG_Model.selectedpropertyindex;
            }

            set
            {
                Fi2NG_Model.selectedpropertyindex = value;
                Fi2NG_Model.UpdateXmlCombos(false, true, true);
            }
        }

        public ObservableCollection<ComboItem> ComboBuildings
        {
            get
            {
                return Fi2NG_Model.combobuildings;
            }

            set
            {
                Fi2NG_Model.combobuildings = value;
            }
        }

        public int SelectedBuildingIndex
        {
            get
            {
                return Fi2NG_Model.selectedbuildingindex;
            }

            set
            {
                Fi2NG_Model.selectedbuildingindex = value;
                Fi2NG_Model.UpdateXmlCombos(false, false, true);
            }
        }

        public ObservableCollection<ComboItem> ComboPlanes
        {
            get
            {
                return Fi2NG_Model.comboplanes;
            }

            set
            {
                Fi2NG_Model.comboplanes = value;
            }
        }

        public int SelectedPlaneIndex
        {
            get
            {
                return Fi2NG_Model.selectedplaneindex;
            }

            set
            {
                Fi2NG_Model.selectedplaneindex = value;
            }
        }

        /// <summary>
        /// The text goes to a static on ConfigurationManager and the refresh is deferred through
        /// check_filter. The binding learns of changes made by the model through its forwarded
        /// "RegExFilter" notification.
        /// </summary>
        public string RegExFilter
        {
            get { return ConfigurationManager.regExFilter; }
            set
            {
                ConfigurationManager.regExFilter = value;
                check_filter();
            }
        }

        public string RegExMinusFilter
        {
            get { return ConfigurationManager.regExMinusFilter; }
            set
            {
                ConfigurationManager.regExMinusFilter = value;
                check_filter();
            }
        }


        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        public void Model_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // "Combos" stands for a whole set of combo changes.
            if (e.PropertyName == "Combos")
            {
                RaisePropertyChanged("ComboProperties");
                RaisePropertyChanged("ComboBuildings");
                RaisePropertyChanged("ComboPlanes");
                RaisePropertyChanged("SelectedPropertyIndex");
                RaisePropertyChanged("SelectedBuildingIndex");
                RaisePropertyChanged("SelectedPlaneIndex");
            }

            // The view hears only these four names and "Combos"; other names raised by the model
            // produce no notification here.
            if (e.PropertyName == "RegExFilter") RaisePropertyChanged("RegExFilter");
            if (e.PropertyName == "RegExMinusFilter") RaisePropertyChanged("RegExMinusFilter");
            if (e.PropertyName == "ExportEnabled") RaisePropertyChanged("ExportEnabled");
            if (e.PropertyName == "CurrentProgress") RaisePropertyChanged("CurrentProgress");
        }



        /// <summary>
        /// Null until assigned; every forwarding property and command throws NullReferenceException
        /// if used before then.
        /// </summary>
        internal Fi2NG_Model Fi2NG_Model { get => _Fi2NG_Model; set => _Fi2NG_Model = value; }

    }//class
}
