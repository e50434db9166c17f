/*
 * Revit external command that exports floor plans to TIFF images, each with a matching .taf
 * raster-parameter file. It first checks that the saved project has the three floor plan types
 * Fi2BTA, Fi2BRA and Fi2NTA. For each phase and level used by plans of those types, it finds or
 * creates one "Fi2TIFF" plan view. If any view had to be created, the command stops so the user
 * can adjust the new views and run it again. Only when every Fi2TIFF view already exists are they
 * exported, with images written by Export2Tiff_Utilities and .taf files by ExportTaf.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Fi2NG.Export2Tiff;

namespace Fi2NG.Export2Tiff
{
    using View = Autodesk.Revit.DB.View;

    [Transaction(TransactionMode.Manual)]
    [Regeneration(RegenerationOption.Manual)]
    public class Export2Tiff : IExternalCommand
    {

        /// <summary>
        /// Set at the start of Execute; every helper below queries this document, so none of them
        /// can run before Execute.
        /// </summary>
        private Document doc;
        private ExternalCommandData data;

        /// <summary>
        /// Returns Failed only for an unsaved project; every other outcome, including the failure
        /// dialogs, returns Succeeded.
        /// </summary>
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            this.doc = commandData.Application.ActiveUIDocument.Document;
            var app = commandData.Application.Application;
            var view = commandData.Application.ActiveUIDocument.ActiveGraphicalView;

            // An empty PathName means the project was never saved, and the export folder and file
            // names are built from its file name.
            if (doc.PathName == "") { TaskDialog.Show("Error", "The active project has no Title - please Save the project and try again!"); return Result.Failed; }

            // This passes only when all three Fi2 floor plan types exist, and GetCreateTiffViews
            // depends on that when it looks up each type with First.
            if (AnyFi2NGFloorPlanTypes())
            {
                bool createdNewViews = false;
                var tiffViews = GetCreateTiffViews(out createdNewViews);
                // Export runs only on a pass that created nothing, so newly made views are never
                // exported before the user has checked them.
                if (!createdNewViews)
                {
                    if (tiffViews.Count > 0)
                    {
                        // Builds Desktop\Fi2NG\<project file name>\; CreateDirectory does nothing
                        // if the folder already exists.
                        string savePath = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\\Fi2NG\\" + Path.GetFileNameWithoutExtension(doc.PathName) + "\\";
                        Directory.CreateDirectory(savePath);

                        string viewnames = "";
                        foreach (View v in tiffViews)
                        {
                            viewnames = viewnames + v.Name + "\n";
                        }
                        TaskDialog.Show("Information", "This is an experimental feature.\n\nThese Views will be exported to .tiff:\n" + viewnames + "\n\nSave Location:\n" + savePath);
                        // Images and .taf files are given the same resolution string, "150", so
                        // each .taf matches its image.
                        Export2Tiff_Utilities.Export(savePath, tiffViews, "150", 1, doc);
                        ExportTaf(savePath, tiffViews, "150", 1);
                    }
                    else
                    {
                        TaskDialog.Show("Failure", "Could Not Create or find Views to Export!");
                    }
                }
                else
                {
                    string viewnames = string.Empty;
                    foreach (View v in tiffViews)
                    {
                        viewnames = viewnames + v.Name + "\n";
                    }
                    TaskDialog.Show("Information", "Created New Views to be Exported:\n" + viewnames + "\n\nVerify, Adjust Graphics, (optionally, place on Sheets) and Start This Command again to Export!");
                }
            }
            else
            {
                TaskDialog.Show("Failure", "Please Create at least one Preview Region View (BTA, BRA or NTA) before starting this command!");
            }

            return Result.Succeeded;
        }

        private void ExportTaf(string savePath, IList<View> views, string resolution, int scale)
        {
            // Collects every viewport in the document so that a view placed on a sheet can be
            // found by its ViewId.
            var viewports = Model.Utilities.getElements_of_category(BuiltInCategory.OST_Viewports, doc).Cast<Viewport>().ToList();
            foreach (View view in views)
            {
                // Length and Width come from the crop box, which GetCreateTiffViews turns on for
                // each view it creates.
                var bbox = view.CropBox;

                //bbox points are in feet, not mm!
                string tafX;
                string tafY;
                XYZ min = new XYZ(bbox.Min.X, bbox.Min.Y, 0);
                XYZ max = new XYZ(bbox.Max.X, bbox.Max.Y, 0);

                // Revit internal units are feet and 1 ft = 304.8 mm, so a crop box 10 ft wide
                // gives Length=3048.
                double lengthmm = Math.Round((max.X - min.X) * 304.8);
                double widthmm = Math.Round((max.Y - min.Y) * 304.8);

                // Without a viewport, the insertion point is the crop box minimum in mm, left
                // unrounded.
                tafX = (min.X * 304.8).ToString();
                tafY = (min.Y * 304.8).ToString();

                // If the view is placed on a sheet, the insertion point becomes the sheet position
                // of the view's projection origin, rounded to whole mm.
                Viewport viewport = viewports.FirstOrDefault(vp => vp.ViewId == view.Id);
                if (viewport != null)
                {
                    tafX = Math.Round(viewport.GetBoxOutline().MinimumPoint.X * 304.8).ToString();
                    tafY = Math.Round(viewport.GetBoxOutline().MinimumPoint.Y * 304.8).ToString();
                    var projToSheetTransform = viewport.GetProjectionToSheetTransform();
                    tafX = Math.Round(projToSheetTransform.OfPoint(XYZ.Zero).X * 304.8).ToString();
                    tafY = Math.Round(projToSheetTransform.OfPoint(XYZ.Zero).Y * 304.8).ToString();
                }

                // Both scale entries take the view's own scale denominator; Length and Width are
                // in mm.
                string[] lines = {"[RasterDrawingParams]", "Color=7", "Orientation=1",
                    "XInsertionPoint=" + tafX, "YInsertionPoint=" + tafY, "XScale=" + view.Scale.ToString(), "YScale=" + view.Scale.ToString(), "XResolution="+resolution, "YResolution="+resolution,
                    "Length=" + lengthmm.ToString(), "Width=" + widthmm.ToString(), "Units=5", "Comment=" + "Telsatra Fi2NG (Experimental)" };
                // Named "<project> <view>.taf" in the export folder; an existing file of that name
                // is overwritten.
                var fileName = Path.GetFileNameWithoutExtension(doc.PathName) + " " + view.Name + ".taf"; 
                using (StreamWriter writer = new StreamWriter(Path.Combine(savePath, fileName)))
                {
                    foreach (string line in lines)
                        writer.WriteLine(line);
                }
            }
        }

        /// <summary>
        /// createdNewViews is true when at least one Fi2TIFF view was created in this call; the
        /// returned list holds both created and existing views.
        /// </summary>
        private IList<View> GetCreateTiffViews(out bool createdNewViews)
        {
            var viewFamilyTypes = (from f in new FilteredElementCollector(doc).OfClass(typeof(ViewFamilyType)).Cast<ViewFamilyType>()
                                   where f.ViewFamily.Equals(ViewFamily.FloorPlan)
                                   select f).ToList();

            // The order matters: for each level and phase, the first type here that has a plan
            // becomes the source view.
            var floorPlanAreaTypes = new List<string> { "Fi2BTA", "Fi2BRA", "Fi2NTA" };
            var relevantLevelIds = new HashSet<ElementId>();
            var relevantPhaseIds = new HashSet<ElementId>();

            foreach (var areatyp in floorPlanAreaTypes)
            {
                var viewFamilyType = viewFamilyTypes.Where(v => v.Name == areatyp);
                if (viewFamilyType.Any())
                {
                    // Records every level and phase used by plans of this type; the HashSets drop
                    // repeats.
                    var floorPlanTypesXLevelsXPhases = GetFloorPlansOfType(viewFamilyType.First());
                    foreach (var plan in floorPlanTypesXLevelsXPhases)
                    {
                        relevantLevelIds.Add(plan.GenLevel.Id);
                        relevantPhaseIds.Add(plan.get_Parameter(BuiltInParameter.VIEW_PHASE).AsElementId());
                    }
                }
            }

            var sourcePlanViewIds = new HashSet<ElementId>();

            // Tries every pairing of the collected phases and levels, so a pair with no plan of
            // any of the three types simply adds nothing.
            foreach (var phaseId in relevantPhaseIds)
            {
                foreach (var levelId in relevantLevelIds)
                {
                    foreach (var areatyp in floorPlanAreaTypes) // we need these in order
                    {
                            var matchingAreaPlan = GetMatchingViewPlan(viewFamilyTypes.First(t => t.Name == areatyp), levelId, phaseId);
                            // Break keeps only the highest-priority match, for example the BTA
                            // plan when both BTA and BRA exist for a level and phase.
                            if (matchingAreaPlan != null) { sourcePlanViewIds.Add(matchingAreaPlan.Id); break; }
                    }

                }
            }

            // Category ids for sections, scope boxes, elevations and elevation marks, hidden in
            // each new view so they are not drawn.
            var elementsToHide = new List<ElementId>{
                doc.Settings.Categories.get_Item(BuiltInCategory.OST_Sections).Id,
                doc.Settings.Categories.get_Item(BuiltInCategory.OST_VolumeOfInterest).Id,
                doc.Settings.Categories.get_Item(BuiltInCategory.OST_Elev).Id,
                doc.Settings.Categories.get_Item(BuiltInCategory.OST_ElevationMarks).Id
            };

            var tiffViews = new List<View>();
            createdNewViews = false;

            using (Transaction t = new Transaction(doc))
            {
                // Everything below changes the model, including creating the Fi2TIFF type, so it
                // must run inside this started transaction.
                if (t.Start("Fi2NG - Create Tiff Plan Views") == TransactionStatus.Started)
                {
                    var viewFamilyType = GetCreateFi2TiffFloorPlanType();
                    foreach (var viewId in sourcePlanViewIds)
                    {
                        var vw = doc.GetElement(viewId) as View;
                        // A Fi2TIFF view that already exists for the same level and phase is
                        // reused, which keeps repeated runs from making duplicates.
                        var matchingTiffPlanView = GetMatchingViewPlan(viewFamilyType, vw.GenLevel.Id, vw.get_Parameter(BuiltInParameter.VIEW_PHASE).AsElementId());
                        if (matchingTiffPlanView == null)
                        {
                            // Duplicate copies the view without its detailing; the copy then gets
                            // the Fi2TIFF type and a visible crop box.
                            var tiffPlanView = doc.GetElement(vw.Duplicate(ViewDuplicateOption.Duplicate)) as View;
                            createdNewViews = true;
                            tiffPlanView.CropBoxActive = true;
                            tiffPlanView.CropBoxVisible = true;

                            tiffPlanView.ChangeTypeId(viewFamilyType.Id);

                            foreach (var id in elementsToHide)
                            {
                                // Checked first because SetCategoryHidden is only allowed for
                                // categories that the view can hide.
                                if (tiffPlanView.CanCategoryBeHidden(id))
                                {
                                    tiffPlanView.SetCategoryHidden(id, true);
                                }
                            }

                            var baseViewName = "Fi2TIFF " + tiffPlanView.GenLevel.Name;
                            // The helper is given "Fi2TIFF <level>" and returns the name the view
                            // is given.
                            tiffPlanView.Name = Model.Utilities.GetUniqueViewName(doc, baseViewName);

                            tiffViews.Add(tiffPlanView);
                        }
                        else
                        {
                            tiffViews.Add(matchingTiffPlanView);
                        }
                    }

                    if (TransactionStatus.Committed != t.Commit())
                        TaskDialog.Show("Failure", "Could Not Create Plan View!");
                }
            }

            return tiffViews;
        }

        /// <summary>
        /// Returns plans that have an associated level and the given type; the level filter skips
        /// plans such as area-less templates that have no GenLevel.
        /// </summary>
        private IList<ViewPlan> GetFloorPlansOfType(ViewFamilyType viewFamilyType)
        {
            var floorPlans = new FilteredElementCollector(doc)
                .WherePasses(new ElementClassFilter(typeof(ViewPlan)))
                .Cast<ViewPlan>()
                .Where(x => x.GenLevel != null && x.GetTypeId() == viewFamilyType.Id).ToList();

            return floorPlans.ToList();
        }

        /// <summary>
        /// Returns the first plan of the given type on this level and phase, or null when there is
        /// none.
        /// </summary>
        private ViewPlan GetMatchingViewPlan(ViewFamilyType viewFamilyType, ElementId levelId, ElementId phaseId)
        {
            var floorPlan = new FilteredElementCollector(doc)
                .WherePasses(new ElementClassFilter(typeof(ViewPlan)))
                .Cast<ViewPlan>()
                .Where(x => x.GenLevel != null && x.GenLevel.Id == (levelId)
                        && x.get_Parameter(BuiltInParameter.VIEW_PHASE).AsElementId() == (phaseId)
                        && x.GetTypeId() == viewFamilyType.Id)
                .FirstOrDefault();

            return floorPlan;
        }

        /// <summary>
        /// Reuses the "Fi2TIFF" floor plan type if one exists; otherwise it duplicates the first
        /// floor plan type, which needs an open transaction.
        /// </summary>
        private ViewFamilyType GetCreateFi2TiffFloorPlanType()
        {
            var viewFamilyTypes = (from f in new FilteredElementCollector(doc).OfClass(typeof(ViewFamilyType)).Cast<ViewFamilyType>()
                                   where f.ViewFamily.Equals(ViewFamily.FloorPlan)
                                   select f).ToList();

            if (viewFamilyTypes.Where(x => x.Name == "Fi2TIFF").Any())
            {
                return viewFamilyTypes.Where(x => x.Name == "Fi2TIFF").First();
            }

            return viewFamilyTypes.First().Duplicate("Fi2TIFF") as ViewFamilyType;
        }

        /// <summary>
        /// Returns true only when all three types Fi2BTA, Fi2BRA and Fi2NTA exist; one missing type
        /// makes it false.
        /// </summary>
        private bool AnyFi2NGFloorPlanTypes()
        {
            var viewFamilyTypes = (from f in new FilteredElementCollector(doc).OfClass(typeof(ViewFamilyType)).Cast<ViewFamilyType>()
                                   where f.ViewFamily.Equals(ViewFamily.FloorPlan)
                                   select f).ToList();

            if (!viewFamilyTypes.Where(x => x.Name == "Fi2BTA").Any() || !viewFamilyTypes.Where(x => x.Name == "Fi2BRA").Any() || !viewFamilyTypes.Where(x => x.Name == "Fi2NTA").Any())
                return false;

            return true;
        }
    }
}
