/*
 * Sits between the WPF window and ISM_Model and keeps no state of its own beyond the model
 * reference and its PropertyChanged subscribers. Nearly every property reads or writes a model
 * field directly, and every command forwards to a model method. The model must be assigned before
 * any binding reads a property, because every getter except ApplicationTitle dereferences
 * ISM_Model. Change notices go from the model through Model_PropertyChanged and
 * RaisePropertyChanged to the bindings; no setter here raises PropertyChanged itself. The filter,
 * mode and link-type setters also start model refreshes.
 */
using System.Reflection;
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;
using Autodesk.Revit.DB;
using System.Diagnostics;
using System.Threading.Tasks;

namespace Imported_Styles_Manager.ViewModel
{
    public class ISM_ViewModel : INotifyPropertyChanged
    {

        /// <summary>
        /// Each get returns a fresh RelayCommand; they all send the click straight on to the model.
        /// </summary>
        public ICommand ButtonClose
        {
            get
            {
                // Whether this closes the window is up to the model; ISM_Application closes the
                // window only when the model raises OnRequestClose.
                return new RelayCommand(o => { ISM_Model.button_close(); });
            }
        }
        public ICommand ButtonLayerClick
        {
            get
            {
                // This is the only command that hands its parameter on to the model; every other
                // command ignores o.
                return new RelayCommand(o => { ISM_Model.button_click_layer(o); });
            }
        }
        public ICommand ButtonApplyWeight
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_apply_weight(); });
            }
        }
        public ICommand ButtonSelectColor
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_select_color(); });
            }
        }
        public ICommand ButtonApplyColor
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_apply_color(); });
            }
        }
        public ICommand ButtonApplyPattern
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_apply_pattern(); });
            }
        }
        public ICommand ButtonApplyMaterial
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_apply_material(); });
            }
        }
        public ICommand ButtonClearRegExFilter
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_clearregexfilter(); });
            }
        }
        public ICommand ButtonClearRegExMinusFilter
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_clearregexminusfilter(); });
            }
        }

        public ICommand ButtonImportStyles
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_import_styles(); });
            }
        }
        public ICommand ButtonExportStyles
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_export_styles(); });
            }
        }
        public ICommand ButtonApply
        {
            get
            {
                return new RelayCommand(o => { ISM_Model.button_apply(); });
            }
        }

        // Command Class

        public class RelayCommand : ICommand
        {
            /// <summary>
            /// Set once in the constructor; the command never swaps its action or predicate
            /// afterwards.
            /// </summary>
            private readonly Action<object> _execute;
            private readonly Predicate<object> _canExecute;

            /// <summary>
            /// A null execute throws here, when the command is built, rather than later when the
            /// button is clicked.
            /// </summary>
            public RelayCommand(Action<object> execute, Predicate<object> canExecute = null)
            {
                if (execute == null)
                {
                    throw new ArgumentNullException("execute");
                }

                _execute = execute;
                _canExecute = canExecute;
            }

            public bool CanExecute(object parameter)
            {
                // With no predicate this is true for any parameter, and every command in this
                // class is built without one, so none of these buttons is ever disabled through
                // its command.
                return _canExecute == null || _canExecute(parameter);
            }

            public event EventHandler CanExecuteChanged
            {
                // The command never raises this event itself; WPF's CommandManager raises
                // RequerySuggested on its own input events, and bound controls then ask CanExecute
                // again.
                add { CommandManager.RequerySuggested += value; }
                remove { CommandManager.RequerySuggested -= value; }
            }

            public void Execute(object parameter)
            {
                // A null parameter is replaced by the string "<N/A>", so handlers never get null.
                _execute(parameter ?? "<N/A>");
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public void RaisePropertyChanged(string propertyName)
        {
            // Does nothing while no binding has subscribed.
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        public string ApplicationTitle
        {
            get
            {
                // The title is rebuilt on every read from the assembly's file-version product name
                // and its assembly version.
                var assembly = Assembly.GetExecutingAssembly();
                var name = FileVersionInfo.GetVersionInfo(assembly.Location).ProductName;
                var version = assembly.GetName().Version;
                return name + string.Format(" v{0}.{1}.{2}", version.Major, version.Minor, version.Build) + " * PREVIEW DEVELOPMENT VERSION *";
            }
        }
        /// <summary>
        /// A change to this flag made inside the model reaches the view only when the view reads it
        /// again, because this name is not among those Model_PropertyChanged forwards.
        /// </summary>
        public bool ButtonApplyEnabled
        {
            get
            {
                return ISM_Model.button_apply_enabled;
            }
            set
            {
                ISM_Model.button_apply_enabled = value;
            }
        }
        /// <summary>
        /// The collection properties return the model's own ObservableCollection instances, so
        /// items added or removed in the model show up at once. Replacing a whole collection
        /// reaches the view only for OperationModes, CADStyles and LineWeights, because
        /// ComboLinkTypes, LinePatterns and Materials are not forwarded.
        /// </summary>
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.ComboItem> OperationModes
        {
            get
            {
                return ISM_Model.operationmodes;
            }
            set
            {
                ISM_Model.operationmodes = value;
            }
        }
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.CADStyle> CADStyles
        {
            get
            {
                return ISM_Model.cadstyles;
            }
            set
            {
                ISM_Model.cadstyles = value;
            }
        }
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.ComboItem> ComboLinkTypes
        {
            get
            {
                return ISM_Model.combolinktypes;
            }
            set
            {
                ISM_Model.combolinktypes = value;
            }
        }
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.ComboItem> LineWeights
        {
            get
            {
                return ISM_Model.lineweights;
            }
            set
            {
                ISM_Model.lineweights = value;
            }
        }
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.ComboItem> LinePatterns
        {
            get
            {
                return ISM_Model.linepatterns;
            }
            set
            {
                ISM_Model.linepatterns = value;
            }
        }
        public ObservableCollection<Imported_Styles_Manager.Model.ISM_Model.ComboItem> Materials
        {
            get
            {
                return ISM_Model.materials;
            }
            set
            {
                ISM_Model.materials = value;
            }
        }

        /// <summary>
        /// Changing the mode saves the current state in the model and then refreshes it.
        /// </summary>
        public int SelectedModeIndex
        {
            get
            {
                return ISM_Model.selectedmodeindex;
            }
            set
            {
                // save_then_refresh runs before the index changes, so it still sees the previous
                // mode; swapping the first two lines would hand it the new mode instead.
                ISM_Model.save_then_refresh();
                ISM_Model.selectedmodeindex = value;
                // The refresh runs after the new index is stored, so it builds the view for the
                // mode just chosen.
                ISM_Model.refresh_ui();
            }
        }
        /// <summary>
        /// Changing the link type resets the refresh of the UI rather than only refreshing it.
        /// </summary>
        public int SelectedLinkTypeIndex
        {
            get
            {
                return ISM_Model.selectedlinktypeindex;
            }
            set
            {
                // The index is stored first, so reset_refresh_ui already works with the newly
                // chosen link type.
                ISM_Model.selectedlinktypeindex = value;
                ISM_Model.reset_refresh_ui();
            }
        }
        public int SelectedWeightIndex
        {
            get
            {
                return ISM_Model.selectedweightindex;
            }
            set
            {
                ISM_Model.selectedweightindex = value;
            }
        }
        public int SelectedPatternIndex
        {
            get
            {
                return ISM_Model.selectedpatternindex;
            }
            set
            {
                ISM_Model.selectedpatternindex = value;
            }
        }
        public int SelectedMaterialIndex
        {
            get
            {
                return ISM_Model.selectedmaterialindex;
            }
            set
            {
                ISM_Model.selectedmaterialindex = value;
            }
        }
        public System.Windows.Media.SolidColorBrush ApplyColor
        {
            get
            {
                return ISM_Model.apply_color;
            }
            set
            {
                ISM_Model.apply_color = value;
            }
        }
        public string RegExFilter
        {
            get
            {
                return ISM_Model.regexfilter;
            }
            set
            {
                ISM_Model.regexfilter = value;
                // The setter returns at once; the refresh started here happens later, so the list
                // still shows the old filter result for half a second.
                check_filter();
            }
        }
        /// <summary>
        /// Every change to a filter starts its own delayed refresh, so fast typing starts several;
        /// each one refreshes half a second after its own keystroke, not once after typing stops.
        /// </summary>
        async private void check_filter()
        {
            // In WPF the await resumes on the UI thread's context, so refresh_ui runs on the
            // dispatcher and may touch bound collections.
            await Task.Delay(500);
            ISM_Model.refresh_ui();
        }
        public string RegExMinusFilter
        {
            get
            {
                return ISM_Model.regexminusfilter;
            }
            set
            {
                ISM_Model.regexminusfilter = value;
                check_filter();
            }
        }
        public Visibility NothingSelected
        {
            get
            {
                // Only two states are produced: Visible when the model flag is true, and Collapsed
                // otherwise, never Hidden.
                if(ISM_Model.nothing_selected == true)
                {
                    return Visibility.Visible;
                }
                else
                {
                    return Visibility.Collapsed;
                }
            }
            // Whatever value is assigned, the setter always clears the flag.
            set
            {
                ISM_Model.nothing_selected = false;
            }
        }





        /// <summary>
        /// Sends only these model property names on to the view; any other name the model raises is
        /// dropped.
        /// </summary>
        public void Model_PropertyChanged(Object sender, PropertyChangedEventArgs e)
        {
            // Names are compared exactly and case-sensitively, so the model must raise the view
            // model's property names, for example "CADStyles" and not "cadstyles"; anything else
            // is silently ignored.
            if (e.PropertyName == "CADStyles")
                RaisePropertyChanged("CADStyles");
            if (e.PropertyName == "ApplyColor")
                RaisePropertyChanged("ApplyColor");
            if (e.PropertyName == "LineWeights")
                RaisePropertyChanged("LineWeights");
            if (e.PropertyName == "RegExMinusFilter")
                RaisePropertyChanged("RegExMinusFilter");
            if (e.PropertyName == "RegExFilter")
                RaisePropertyChanged("RegExFilter");
            if (e.PropertyName == "OperationModes")
                RaisePropertyChanged("OperationModes");
        }

        // Model
        internal Imported_Styles_Manager.Model.ISM_Model ISM_Model { get; set; }
    }
}
