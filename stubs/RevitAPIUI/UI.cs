// Stand-in for Revit (RevitAPIUI.dll): the command and application interfaces, the session, the
// ribbon an add-in builds, and dialogs that print instead of asking.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using Autodesk.Revit.DB;

[assembly: InternalsVisibleTo("RevitHost")]

namespace Autodesk.Revit.UI
{
    /// <summary>
    /// Imitates the Revit UI surface an add-in uses: the command and application interfaces,
    /// session objects wrapping a document, active view and selection, a ribbon that records tabs,
    /// panels and button data in lists the host reads, and dialogs that write to the console.
    /// </summary>
    public enum Result { Succeeded, Failed }

    public interface IExternalCommand
    {
        Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements);
    }

    public interface IExternalApplication
    {
        Result OnStartup(UIControlledApplication application);
        Result OnShutdown(UIControlledApplication application);
    }

    public class ExternalCommandData
    {
        internal ExternalCommandData(UIApplication application) { Application = application; }

        public UIApplication Application { get; }
    }

    public class UIApplication
    {
        internal UIApplication(ApplicationServices.Application application, UIDocument activeUIDocument)
        {
            Application = application;
            ActiveUIDocument = activeUIDocument;
        }

        public ApplicationServices.Application Application { get; }
        public UIDocument ActiveUIDocument { get; }
    }

    public class UIDocument
    {
        internal UIDocument(Document document, View activeView, ICollection<ElementId> selection)
        {
            Document = document;
            ActiveView = activeView;
            Selection = new Selection.Selection(selection);
        }

        public Document Document { get; }
        public View ActiveView { get; }
        public View ActiveGraphicalView => ActiveView;
        public Selection.Selection Selection { get; }
    }

    /// <summary>
    /// Keeps the tabs, panels and buttons an add-in creates; panels without a tab go on "Add-Ins".
    /// </summary>
    public class UIControlledApplication
    {
        internal readonly List<string> tabs = new List<string>();
        internal readonly List<RibbonPanel> panels = new List<RibbonPanel>();

        internal UIControlledApplication() { }

        public void CreateRibbonTab(string tabName)
        {
            if (tabs.Contains(tabName)) throw new Exceptions.ArgumentException("A tab named \"" + tabName + "\" exists.");
            tabs.Add(tabName);
        }

        public RibbonPanel CreateRibbonPanel(string panelName) => CreateRibbonPanel("Add-Ins", panelName);

        public RibbonPanel CreateRibbonPanel(string tabName, string panelName)
        {
            var panel = new RibbonPanel(tabName, panelName);
            panels.Add(panel);
            return panel;
        }

        public List<RibbonPanel> GetRibbonPanels() => GetRibbonPanels("Add-Ins");
        public List<RibbonPanel> GetRibbonPanels(string tabName) => panels.Where(p => p.Tab == tabName).ToList();
    }

    public class RibbonPanel
    {
        internal readonly List<RibbonItemData> items = new List<RibbonItemData>();

        internal RibbonPanel(string tab, string name) { Tab = tab; Name = name; }

        internal string Tab { get; }
        public string Name { get; }

        public RibbonItem AddItem(RibbonItemData itemData)
        {
            items.Add(itemData);
            return new RibbonItem();
        }
    }

    public class RibbonItem
    {
        internal RibbonItem() { }
    }

    public abstract class RibbonItemData
    {
        internal RibbonItemData(string name) { Name = name; }

        internal string Name { get; }
    }

    public abstract class ButtonData : RibbonItemData
    {
        // Kept as object, so that the host loads button data under Mono without WPF.
        object largeImage;

        internal ButtonData(string name) : base(name) { }

        public System.Windows.Media.ImageSource LargeImage
        {
            get => (System.Windows.Media.ImageSource)largeImage;
            set => largeImage = value;
        }
    }

    public class PushButtonData : ButtonData
    {
        /// <summary>
        /// The text and assembly name are dropped here, while Revit keeps them for the button's
        /// caption and for loading the command.
        /// </summary>
        public PushButtonData(string name, string text, string assemblyName, string className) : base(name) { ClassName = className; }

        internal string ClassName { get; }
    }

    [Flags]
    public enum TaskDialogCommonButtons { None = 0, Yes = 1, No = 2 }

    public enum TaskDialogResult { Close, Yes, No }

    /// <summary>
    /// Prints the dialog; a question is answered with Answer, which the caller sets.
    /// </summary>
    public class TaskDialog
    {
        public static TaskDialogResult Answer { get; set; } = TaskDialogResult.Yes;

        public static TaskDialogResult Show(string title, string mainInstruction) => Show(title, mainInstruction, TaskDialogCommonButtons.None);

        /// <summary>
        /// Revit shows a modal dialog and waits for a click; here the text is printed, and the
        /// preset Answer is returned when buttons are given, Close otherwise.
        /// </summary>
        public static TaskDialogResult Show(string title, string mainInstruction, TaskDialogCommonButtons buttons)
        {
            TaskDialogResult result = buttons == TaskDialogCommonButtons.None ? TaskDialogResult.Close : Answer;
            Console.WriteLine("TaskDialog \"" + title + "\": " + mainInstruction + (buttons == TaskDialogCommonButtons.None ? "" : " -> " + result));
            return result;
        }
    }

    public enum ItemSelectionDialogResult { Confirmed, Canceled }

    /// <summary>
    /// Confirms with Answer when the caller has set one, else is cancelled.
    /// </summary>
    public class ColorSelectionDialog
    {
        public static Color Answer { get; set; }

        public Color SelectedColor { get; private set; } = Color.InvalidColorValue;

        public ItemSelectionDialogResult Show()
        {
            if (Answer == null) return ItemSelectionDialogResult.Canceled;
            SelectedColor = Answer;
            return ItemSelectionDialogResult.Confirmed;
        }
    }
}

namespace Autodesk.Revit.UI.Selection
{
    public class Selection
    {
        readonly ICollection<ElementId> ids;

        internal Selection(ICollection<ElementId> ids) { this.ids = ids; }

        public ICollection<ElementId> GetElementIds() => ids.ToList();
    }
}
