/*
 * Compares a door-category override between the host document and its first Revit link. It takes
 * the first RevitLinkInstance and finds the view template named "NV Plan - 1_50 Snitt" in both
 * documents. It then reads each template's door category overrides and shows a dialog listing the
 * cut foreground pattern colour for each document that overrides it. The command fails with a
 * message when there is no loaded link or no matching template.
 */
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using System.Collections.Generic;
using System.Linq;

namespace Imported_Styles_Manager
{
    [Transaction(TransactionMode.Manual)]

    public class VTM_Application : IExternalCommand
    {
        /// <summary>
        /// Set on every Execute call, so they hold the document and command data of the latest run.
        /// </summary>
        Document doc;
        ExternalCommandData data;

        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            doc = commandData.Application.ActiveUIDocument.Document;

            data = commandData;


            // Null when the document has no Revit link, or when that link is not loaded.
            Document linkdoc = (Utilities.getElements_of_category(BuiltInCategory.OST_RvtLinks, doc).FirstOrDefault() as RevitLinkInstance)?.GetLinkDocument();
            if (linkdoc == null)
            {
                message = "The document has no loaded Revit link.";
                return Result.Failed;
            }

            //alle viewtemplates
            IList<Autodesk.Revit.DB.View> viewtemplates_link = Utilities.getElements_of_category(BuiltInCategory.OST_Views, linkdoc).Cast<Autodesk.Revit.DB.View>().Where(v => v.IsTemplate).ToList();
            // Both lists hold View elements of category OST_Views filtered by IsTemplate, one list
            // from the link and one from the host.
            List<Autodesk.Revit.DB.View> viewtemplates_host = Utilities.getElements_of_category(BuiltInCategory.OST_Views, doc).Cast<Autodesk.Revit.DB.View>().Where(v => v.IsTemplate).ToList();

            //das eine viewtemplate
            Autodesk.Revit.DB.View viewtemplate_link = viewtemplates_link.FirstOrDefault(v => v.Name == "NV Plan - 1_50 Snitt");
            // Both lookups give null when no template has this name.
            Autodesk.Revit.DB.View viewtemplate_host = viewtemplates_host.FirstOrDefault(v => v.Name == "NV Plan - 1_50 Snitt");
            if (viewtemplate_link == null || viewtemplate_host == null)
            {
                // The path named is the link's when its template is missing, otherwise the host's.
                // If both are missing, only the link's path appears.
                message = "No view template \"NV Plan - 1_50 Snitt\" in " + (viewtemplate_link == null ? linkdoc.PathName : doc.PathName);
                return Result.Failed;
            }

            //Nachricht fürs Popup
            String message2 = "";

            //Hat das Viewtemplate Überschreibungen für die Kategorie Tür
            OverrideGraphicSettings gs1 = viewtemplate_link.GetCategoryOverrides(linkdoc.Settings.Categories.get_Item(BuiltInCategory.OST_Doors).Id);
            OverrideGraphicSettings gs2 = viewtemplate_host.GetCategoryOverrides(doc.Settings.Categories.get_Item(BuiltInCategory.OST_Doors).Id);

            String colorstring1 = "By Category";
            String colorstring2 = "By Category";

            //wenn die farbe gesetzt ist
            if (!gs1.CutForegroundPatternColor.Equals(Color.InvalidColorValue))
            {
                Color color = gs1.CutForegroundPatternColor;
                colorstring1 = color.Red.ToString() + ", " + color.Green.ToString() + ", " + color.Blue.ToString();
                message2 = message2 + "\n" + linkdoc.PathName + "\n" + colorstring1;
            }

            //wenn die farbe gesetzt ist
            if (!gs2.CutForegroundPatternColor.Equals(Color.InvalidColorValue))
            {
                Color color2 = gs2.CutForegroundPatternColor;
                colorstring2 = color2.Red.ToString() + ", " + color2.Green.ToString() + ", " + color2.Blue.ToString();
                message2 = message2 + "\n" + doc.PathName + "\n" + colorstring2;
            }

            // When neither document overrides the colour, message2 stays empty and the dialog
            // shows no text.
            TaskDialog.Show("R", message2);
            return Result.Succeeded;
        }
    }
}
