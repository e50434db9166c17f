/*
 * Binding surface for the parameter-configuration window. It forwards its collections and button
 * commands to a Fi2NG_Configuration_Model, which must be assigned before any binding reads them.
 * CustomConfigurationParameters reads and writes a static on ConfigurationManager, so every
 * instance shares that collection. Model_PropertyChanged re-raises each model change under the
 * same name.
 */
using Fi2NG.Model;
using Fi2NG.Model.Classes;
using Fi2NG.Model.Interface;
using Fi2NG.Model.Parameters;
using Fi2NG.ViewModel.Classes;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Reflection;
using System.Windows;
using System.Windows.Input;

namespace Fi2NG.ViewModel
{
    public class Fi2NG_Configuration_ViewModel : INotifyPropertyChanged
    {
        private Fi2NG_Configuration_Model _Fi2NG_Configuration_Model;

        public event PropertyChangedEventHandler? PropertyChanged;

        public ObservableCollection<IParameter> ConfigurationParameters
        {
            get
            {
                return Fi2NG_Configuration_Model.ConfigurationParameters;
            }
            set
            {
                Fi2NG_Configuration_Model.ConfigurationParameters = value;
            }
        }

        /// <summary>
        /// Unlike ConfigurationParameters, this goes to a static, so a replacement here is visible
        /// to all view models.
        /// </summary>
        public ObservableCollection<StandardParameter> CustomConfigurationParameters
        {
            get
            {
                return ConfigurationManager.customParameters;
            }
            set
            {
                ConfigurationManager.customParameters = value;
            }
        }

        

        /// <summary>
        /// Each read of a command property builds a new RelayCommand, with null as its second
        /// argument.
        /// </summary>
        public ICommand ButtonClose
        {
            get { return new RelayCommand(o => Fi2NG_Configuration_Model.ButtonClose(), null); }
        }
        
        public ICommand ButtonCreateParameters
        {
            get { return new RelayCommand(o => Fi2NG_Configuration_Model.ButtonCreateCQParameters(), null); }
        }
       
        public ICommand ButtonCreateFMParameters
        {
            get { return new RelayCommand(o => Fi2NG_Configuration_Model.ButtonCreateFMParameters(), null); }
        }
        
        public ICommand ButtonLoadJson
        {
            get { return new RelayCommand(o => Fi2NG_Configuration_Model.ButtonLoadJson(), null); }
        }
        
        public ICommand ButtonSaveJson
        {
            get { return new RelayCommand(o => Fi2NG_Configuration_Model.ButtonSaveJson(), null); }
        }

        /// <summary>
        /// Returns the fixed text "Parameter Configuration"; the version details read from the
        /// assembly do not reach the result.
        /// </summary>
        public string ApplicationTitle
        {
            get
            {
                Assembly assy = Assembly.GetExecutingAssembly();
                FileVersionInfo info = FileVersionInfo.GetVersionInfo(assy.Location);
                string prodName = info.ProductName;

                System.Version ver = assy.GetName().Version;

                string titleString = "Parameter Configuration";
                return titleString;
            }
        }

        /// <summary>
        /// The event is raised only when at least one handler is subscribed.
        /// </summary>
        public void RaisePropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// The name is passed through unchanged, so a model property name must match a view-model
        /// property name for a binding to refresh.
        /// </summary>
        public void Model_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            RaisePropertyChanged(e.PropertyName);
        }



        /// <summary>
        /// Null until assigned; reading ConfigurationParameters or running any command before then
        /// throws NullReferenceException.
        /// </summary>
        internal Fi2NG_Configuration_Model Fi2NG_Configuration_Model { get => _Fi2NG_Configuration_Model; set => _Fi2NG_Configuration_Model = value; }

    }//class
}
