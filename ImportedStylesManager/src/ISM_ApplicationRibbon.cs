/*
 * Adds the add-in's button to Revit's ribbon at startup. The button runs the ISM_Application
 * command from this same assembly and loads its large icon from a PNG next to the assembly.
 * OnStartup first tries to create the custom tab. It then finds or creates the panel on that tab,
 * or on the Add-Ins tab when tab creation fails with InvalidOperationException.
 * GetOrCreateRibbonPanel reuses an existing panel of the same name instead of creating a second
 * one.
 */
using System;
using Autodesk.Revit.UI;
using System.IO;
using System.Collections.Generic;
using Autodesk.Revit.Exceptions;
using System.Linq;

namespace Imported_Styles_Manager
{
    public class ISM_ApplicationRibbon : IExternalApplication
    {
        /// <summary>
        /// Path of the assembly, used both as the button's command assembly and, through its
        /// folder, to locate the icon file.
        /// </summary>
        static string AddInPath = typeof(ISM_ApplicationRibbon).Assembly.Location;
        static string ButtonIconsFolder = Path.GetDirectoryName(AddInPath);

        public Result OnStartup(UIControlledApplication application)
        {
            PushButtonData stylesManagerButton = new PushButtonData("Imported Styles Manager", "Manage\nImported Styles", AddInPath, "Imported_Styles_Manager.ISM_Application");
            stylesManagerButton.LargeImage = new System.Windows.Media.Imaging.BitmapImage(new System.Uri(Path.Combine(ButtonIconsFolder, "Imported Styles Manager.png"), UriKind.Absolute));


            IList<PushButtonData> pushButtonDatas = new List<PushButtonData>()
            {
                stylesManagerButton
            };

            bool newtabcreated = true;
            string panel_name = "Model Management";


            try
            {
                application.CreateRibbonTab("Telsatra Labs");
            }
            catch (Autodesk.Revit.Exceptions.InvalidOperationException ex)
            {
                newtabcreated = false;
            }
            catch (Autodesk.Revit.Exceptions.ArgumentException ex)
            {
                // An ArgumentException leaves the named tab as the target, so the panel is still
                // looked up or created on it.
                newtabcreated = true;
            }

            RibbonPanel ribbonPanel = null;

            if (newtabcreated)
            {
                ribbonPanel = GetOrCreateRibbonPanel(application, "Telsatra Labs", panel_name);
            }
            else
            {
                // An empty tab name selects the branch that works on the Add-Ins tab instead of a
                // named tab.
                ribbonPanel = GetOrCreateRibbonPanel(application, "", panel_name);
            }


            if (ribbonPanel != null)
            {
                foreach (PushButtonData pbd in pushButtonDatas)
                {
                    ribbonPanel.AddItem(pbd);
                }
            }

            return Result.Succeeded;

        }

        private RibbonPanel GetOrCreateRibbonPanel(UIControlledApplication uiapp, string tab_name, string panel_name)
        {
            RibbonPanel panel = null;

            // Panels match by exact name. FirstOrDefault gives null when none matches, and that
            // null triggers creation.
            if (tab_name != "")
            {
                panel = uiapp.GetRibbonPanels(tab_name).Where(t => t.Name == panel_name).FirstOrDefault();

                if (panel == null)
                {
                    panel = uiapp.CreateRibbonPanel(tab_name, panel_name);
                }
            }
            else
            {
                panel = uiapp.GetRibbonPanels().Where(t => t.Name == panel_name).FirstOrDefault();

                if (panel == null)
                {
                    panel = uiapp.CreateRibbonPanel(panel_name);
                }
            }

            return panel;
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            return Result.Succeeded;
        }
    }
}
