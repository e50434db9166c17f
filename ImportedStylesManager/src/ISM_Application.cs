/*
 * Runs the Imported Styles Manager as a Revit command. It preloads Material Design types, builds a
 * model from the command data and wraps it in a view model that listens to the model's property
 * changes. It then shows the WPF window modally, with Revit's main window as its owner. The model
 * can close the window through its OnRequestClose event, and the command reports success once the
 * dialog returns.
 */
using System.Windows.Interop;
using System.Windows.Media;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Imported_Styles_Manager.View;

namespace Imported_Styles_Manager
{
    [Transaction(TransactionMode.Manual)]


    public class ISM_Application : IExternalCommand
    {
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            InitializeMaterialDesign();

            ViewModel.ISM_ViewModel viewModel = new ViewModel.ISM_ViewModel();
            viewModel.ISM_Model = new Model.ISM_Model(commandData);
            // The view model is wired to the model before the window opens, so changes raised
            // while the dialog is open reach it.
            viewModel.ISM_Model.PropertyChanged += viewModel.Model_PropertyChanged;

            using (ISM_View wpf_window = new ISM_View())
            {
                var helper = new WindowInteropHelper(wpf_window);
                // Setting Revit's main window handle as the owner keeps the modal dialog in front
                // of Revit and tied to it.
                helper.Owner = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;
                wpf_window.DataContext = viewModel;
                viewModel.ISM_Model.OnRequestClose += (s, e) => wpf_window.Dispose();
                // Show the dialog
                wpf_window.ShowDialog();

            }
            return Result.Succeeded;
        }
        private void InitializeMaterialDesign()
        {
            // This empty code ensures the most used types in the libraries are actually loaded.
            // If we don't do this, we may get problems loading them that are not trivial to diagnose.
            MaterialDesignThemes.Wpf.Card dummy1 = new MaterialDesignThemes.Wpf.Card();
            MaterialDesignColors.Hue dummy2 = new MaterialDesignColors.Hue("Dummy", Colors.Black, Colors.White);
            MaterialDesignThemes.Wpf.ColorZoneAssist.SetMode(new System.Windows.Controls.GroupBox(), MaterialDesignThemes.Wpf.ColorZoneMode.Standard);
            MaterialDesignColors.Hue dummy3 = new MaterialDesignColors.Hue("name", System.Windows.Media.Color.FromArgb(0x01, 0x02, 0x03, 0x04), System.Windows.Media.Color.FromArgb(0x01, 0x05, 0x06, 0x07));
        }
    }
}
