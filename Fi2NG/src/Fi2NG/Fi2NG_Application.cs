/*
 * Builds the view model and a model from the command data, wires the model's change and close
 * events, shows the WPF window modally under Revit's main window, and reports success once it
 * closes.
 */
using System.Windows.Interop;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Fi2NG.View;

namespace Fi2NG
{
    [Transaction(TransactionMode.Manual)]
    public class Fi2NG_Application : IExternalCommand
    {
        /// <summary>
        /// Opens the room list window modally over the active document; the model closes it.
        /// </summary>
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            ViewModel.Fi2NG_ViewModel viewModel = new ViewModel.Fi2NG_ViewModel();
            viewModel.Fi2NG_Model = new Model.Fi2NG_Model(commandData);
            // The view model must be subscribed before the window opens, because ShowDialog blocks
            // until the window closes.
            viewModel.Fi2NG_Model.PropertyChanged += viewModel.Model_PropertyChanged;

            using (Fi2NG_View wpf_window = new Fi2NG_View())
            {
                var helper = new WindowInteropHelper(wpf_window);
                helper.Owner = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle;
                wpf_window.DataContext = viewModel;
                // Registered before ShowDialog so the model's close request can end the blocking
                // call.
                viewModel.Fi2NG_Model.OnRequestClose += (s, e) => wpf_window.Dispose();
                wpf_window.ShowDialog();
            }
            return Result.Succeeded;
        }
    }
}
