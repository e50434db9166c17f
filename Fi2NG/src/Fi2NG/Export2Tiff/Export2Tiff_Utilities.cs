/*
 * Exports a set of Revit views to TIFF images and georeferences them. Export records, per view, a
 * top-left insertion point and a scale, keyed by document name plus cleaned view name. It then has
 * Revit write the images under a marker prefix. ChangeImageNames renames the images to match those
 * keys, and WritePrivateTagsToTiff stamps resolution and GeoTIFF pixel-scale and tiepoint tags
 * into each file. The two static dictionaries carry the per-view data from Export to the tagging
 * step, so they must be filled before tagging runs.
 */
using Autodesk.Revit.DB;
using BitMiracle.LibTiff.Classic;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Documents;

namespace Fi2NG.Export2Tiff
{
    using View = Autodesk.Revit.DB.View;

    public class Export2Tiff_Utilities
    {
        // Custom Revit TIFF tags
        private const TiffTag Scale = TiffTag.GEOTIFF_MODELPIXELSCALETAG;
        private const TiffTag TiePoint = TiffTag.GEOTIFF_MODELTIEPOINTTAG;

        /// <summary>
        /// Extender that was installed before TagExtender was registered; TagExtender chains to it,
        /// and WritePrivateTagsToTiff puts it back after each file.
        /// </summary>
        private static Tiff.TiffExtendProc m_parentExtender;

        /// <summary>
        /// Maps "document name + space + cleaned view name" to "minX#maxY" in millimetres; replaced
        /// by Export only after a successful image export and read by WriteTiffWithCustomTags.
        /// </summary>
        static Dictionary<string, string> m_inserionPoint;
        /// <summary>
        /// Same keys as m_inserionPoint, mapped to the drawing scale used to work out the pixel
        /// size.
        /// </summary>
        static Dictionary<string, int> m_viewScale;

        /// <summary>
        /// Marker put in front of the names Revit gives the exported images, so the rename step can
        /// tell fresh images from ones already renamed.
        /// </summary>
        const string exportPrefix = "D6DCA04D4C9747E98C0312879A54ACBC";
        /// <summary>
        /// Returns the views whose properties could not be read; the list is empty when the image
        /// export itself failed or an unexpected error occurred.
        /// </summary>
        public static List<Element> Export(String savePath, IList<View> views, String resolution, int scale, Autodesk.Revit.DB.Document doc)
        {
            List<Element> WrongViews = new List<Element>();
            Dictionary<string, string> inserionPoint = new Dictionary<string, string>();
            Dictionary<string, int> viewScale = new Dictionary<string, int>();
            string path = savePath;
            // path keeps the bare folder for renaming and tagging, while savePath, now ending in
            // the prefix, becomes the export file path.
            savePath = savePath + '\\' + exportPrefix;
            bool done = false;
            try
            {
                string viewtype = string.Empty;
                string viewname = string.Empty;
                string viewpath = string.Empty;
                List<ElementId> elementIds = new List<ElementId>();
                foreach (View view in views)
                {
                    try
                    {
                        viewtype = Enum.GetName(typeof(ViewType), view.ViewType).Replace("Plan", " Plan").Replace("Detail", "Detail View");
                        viewname = view.Name;
                        double maxX = view.CropBox.Max.X;
                        // Crop box values are in feet and 304.8 turns them into millimetres, so a
                        // Min.X of 10 ft becomes 3048. Only the top-left corner (minX, maxY) is
                        // stored.
                        double maxY = view.CropBox.Max.Y * 304.8;
                        double minX = view.CropBox.Min.X * 304.8;
                        double minY = view.CropBox.Min.Y;
                        // The key must equal the name later recovered from the exported file name,
                        // or tagging fails for that view.
                        viewname = viewname.Replace(".", "-");
                        viewname = viewname.Replace("/", "-");
                        viewname = viewname.Replace("*", "-");
                        viewname = viewname.Replace("\"", "-");

                        // The first view with a given key wins, so a later view with the same
                        // cleaned name keeps the earlier point and scale.
                        if (!inserionPoint.ContainsKey(Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname))
                        {
                            string point = minX.ToString() + '#' + maxY.ToString();
                            inserionPoint.Add(Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname, point);
                        }
                        if (!viewScale.ContainsKey(Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname))
                        {
                            // A scale of 0 means each view uses its own scale; any other value
                            // overrides the scale for every view.
                            if (scale == 0)
                            {
                                viewScale.Add(Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname, view.Scale);
                            }
                            else
                            {
                                viewScale.Add(Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname, scale);
                            }
                        }

                        elementIds.Add(view.Id);
                    }
                    catch (Exception ex)
                    {
                        // The view is left out of elementIds, so it is not exported.
                        WrongViews.Add(view);
                    }
                }

                ImageExportOptions imageOption = new ImageExportOptions();
                imageOption.SetViewsAndSheets(elementIds);

                imageOption.ExportRange = ExportRange.SetOfViews;
                imageOption.FilePath = savePath;
                imageOption.ZoomType = ZoomFitType.Zoom;

                imageOption.HLRandWFViewsFileType = ImageFileType.TIFF;

                // Any value other than 72, 150, 300 or 600 falls back to 300 DPI, and the files
                // are tagged with that.
                imageOption.ImageResolution = resolution == "72" ? ImageResolution.DPI_72 :
                                              resolution == "150" ? ImageResolution.DPI_150 :
                                              resolution == "300" ? ImageResolution.DPI_300 :
                                              resolution == "600" ? ImageResolution.DPI_600 :
                                              ImageResolution.DPI_300;
                // Keeps the resolution text in step with the DPI actually used, so a fallback to
                // 300 DPI is also tagged as "300".
                if (imageOption.ImageResolution == ImageResolution.DPI_300) { resolution = "300"; }

                imageOption.Zoom = 100;
                int repeat = 0;
                // Up to 10 attempts, with a dialog for each failure. After the tenth failure the
                // list of unreadable views is emptied, done stays false, and nothing is renamed or
                // tagged.
                while (repeat < 10)
                {
                    try
                    {
                        doc.ExportImage(imageOption);
                        done = true;
                        break;
                    }
                    catch (Exception e)
                    {
                        Autodesk.Revit.UI.TaskDialog.Show("R 157", "Export Failed!\n" + e.Message);
                        if (repeat == 9)
                        {
                            WrongViews.Clear();
                        }
                    }
                    repeat++;
                }
                if (done == true)
                {
                    // Published only after a successful export, so the tagging step reads this
                    // run's data.
                    m_inserionPoint = inserionPoint;
                    m_viewScale = viewScale;
                    // Renaming must come before tagging because tags are looked up by the renamed
                    // file name.
                    ChangeImageNames(path, doc, resolution);
                    // This run's files that were not tagged, also those left under the prefix
                    // when their rename failed, are shown.
                    List<string> untagged = WritePrivateTagsToTiff(path, resolution).Where(f => m_viewScale.ContainsKey(Path.GetFileNameWithoutExtension(f)) || Path.GetFileName(f).StartsWith(exportPrefix)).ToList();
                    if (untagged.Count > 0)
                    {
                        Autodesk.Revit.UI.TaskDialog.Show("R", "Images not tagged:\n" + string.Join("\n", untagged));
                    }
                }
            }
            catch (Exception e)
            {
                Autodesk.Revit.UI.TaskDialog.Show("R", e.Message);
                WrongViews.Clear();
                return WrongViews; ;
            }
            return WrongViews;
        }

        private static void ChangeDuplicatesImageNames(string directory, Autodesk.Revit.DB.Document doc)
        {

            // Splits the prefixed name on " - " and, when at least three parts exist, renames the
            // file using the document name, the third part onward and the trimmed second part,
            // joined by underscores.
            foreach (string image in Directory.GetFiles(directory, exportPrefix + "*.tif"))
            {
                try
                {
                    FileInfo fileinfo = new FileInfo(image);
                    string[] val = Path.GetFileNameWithoutExtension(fileinfo.FullName).Split(new[] { " - " }, StringSplitOptions.None);
                    string viewname = string.Empty;
                    if (val.Length > 2)
                    {
                        viewname = val[2];
                    }

                    if (val.Length > 3)
                    {
                        viewname = string.Join(" - ", val, 2, val.Length - 2);
                    }

                    // Check if view family type found.
                    if (val.Length > 2)
                    {
                        string newname = Path.GetFileNameWithoutExtension(doc.PathName) + '_' + viewname + '_' + val[1].Trim() + ".tif";
                        string newPath = fileinfo.DirectoryName + '\\' + newname;
                        File.Move(fileinfo.FullName, newPath);
                    }
                }
                catch
                {

                }
            }

        }

        /// <summary>
        /// Change Image Name to 'Project View Name'
        /// </summary> 
        private static void ChangeImageNames(string directory, Autodesk.Revit.DB.Document doc, string resolution)
        {

            // For a file named "<prefix> - Floor Plan - Level 1 - North.tif" in document
            // "Project.rvt", the split gives four parts, viewname becomes "Level 1 - North", and
            // the new name is "Project Level 1 - North.tif". Names with fewer than three parts are
            // left alone.
            foreach (string image in Directory.GetFiles(directory, exportPrefix + "*.tif"))
            {
                // A file that cannot be renamed stays under the prefix, and Export later reports
                // it as untagged.
                try
                {
                    FileInfo fileinfo = new FileInfo(image);
                    string[] val = Path.GetFileNameWithoutExtension(fileinfo.FullName).Split(new[] { " - " }, StringSplitOptions.None);
                    string viewname = string.Empty;
                    if (val.Length > 2)
                    {
                        viewname = val[2];
                    }

                    if (val.Length > 3)
                    {
                        viewname = string.Join(" - ", val, 2, val.Length - 2);
                    }

                    // Check if view family type found.
                    if (val.Length > 2)
                    {
                        string newname = Path.GetFileNameWithoutExtension(doc.PathName) + ' ' + viewname + ".tif";
                        string newPath = fileinfo.DirectoryName + '\\' + newname;

                        // An existing file with the target name is replaced, so re-exporting a
                        // view overwrites its earlier image.
                        if (File.Exists(newPath))
                        {
                            File.Delete(newPath);
                        }
                        File.Move(fileinfo.FullName, newPath);
                    }
                }
                catch (Exception e)
                {

                }
            }
        }

        private static List<string> WritePrivateTagsToTiff(string directory, string resolution)
        {
            List<string> errorWrite = new List<string>();
            // Scans every TIFF in the folder, including older ones; Export then keeps only the
            // failures from this run or still under the prefix.
            foreach (string image in Directory.GetFiles(directory, "*.tif"))
            {
                try
                {
                    FileInfo fileinfo = new FileInfo(image);
                    float xRes = 300;
                    float yRes = 300;
                    // Both resolutions come from the same text, so the file is tagged with the DPI
                    // that the export used.
                    if (!float.TryParse(resolution, out xRes) || !float.TryParse(resolution, out yRes))
                    {
                        errorWrite.Add(image);
                        continue;
                    }

                    // The extender is registered for each file so LibTiff knows the two GeoTIFF
                    // tags while the file is open; the finally block restores the previous
                    // extender even when writing throws.
                    m_parentExtender = Tiff.SetTagExtender(TagExtender);
                    bool tagged = false;
                    try
                    {
                        tagged = WriteTiffWithCustomTags(fileinfo.FullName, xRes, yRes);
                    }
                    finally
                    {
                        Tiff.SetTagExtender(m_parentExtender);
                    }
                    if (!tagged)
                    {
                        errorWrite.Add(image);
                    }
                }
                catch (Exception e)
                {
                    errorWrite.Add(image);
                }
            }
            return errorWrite;
        }

        /// <summary>
        /// Returns false when the file name has no scale or insertion point entry, when the stored
        /// point does not parse, when the file cannot be opened, or when setting a field throws.
        /// </summary>
        private static bool WriteTiffWithCustomTags(string image, float xRes, float yRes)
        {
            double xResFactor = Convert.ToDouble(xRes);
            double scale = 50;
            string trimmedName = Path.GetFileNameWithoutExtension(image);

            if (m_viewScale.ContainsKey(trimmedName))
            {
                scale = m_viewScale[trimmedName];
            }
            else
            {
                return false;
            }

            // With scale 100 at 300 DPI: 0.0254 m per inch × 100 / 300 ≈ 0.00847 m per pixel, used
            // for both X and Y, with a Z scale of 0.
            double pixelSize = 0.0254 * scale / xResFactor; // Pixel Size in meter
            double[] pixelSizes = new[] { pixelSize, pixelSize, 0.0 };

            double dx = 0;
            double dy = 0;
            if (m_inserionPoint.ContainsKey(trimmedName))
            {
                string[] split = m_inserionPoint[trimmedName].Split('#');
                // Parsed with the current culture, the same culture ToString used when the point
                // was stored in Export.
                if (!double.TryParse(split[0], out dx) || !double.TryParse(split[1], out dy))
                {
                    return false;
                }
            }
            else
            {
                return false;
            }

            // Mode "a" opens the file for appending, so the image data stays and only tags are
            // added; SetDirectory(0) selects the first image.
            using (Tiff input = Tiff.Open(image, "a"))
            {
                if (input != null)
                {
                    input.SetDirectory(0);
                    try
                    {
                        FieldValue[] widthField = input.GetField(TiffTag.IMAGEWIDTH);
                        double tifWidth = widthField[0].ToDouble();
                        double realWidth = tifWidth * scale * 0.0254 / xResFactor;

                        // Maps raster point (0,0,0), the top-left pixel, to model point (minX,
                        // maxY, 0) in metres, so 3048 mm becomes 3.048.
                        double[] tiePoint = new[] { 0.0, 0.0, 0.0, dx / 1000, dy / 1000, 0.0 };

                        input.SetField(TiffTag.XRESOLUTION, xRes);
                        input.SetField(TiffTag.YRESOLUTION, yRes);

                        input.SetField(Scale, 3, pixelSizes);
                        input.SetField(TiePoint, 6, tiePoint);
                    }
                    catch (Exception e)
                    {
                        return false;
                    }

                    // Writes the updated directory to the file before the using block closes it.
                    input.CheckpointDirectory();
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Registers ModelPixelScale as 3 doubles and ModelTiepoint as 6 doubles so SetField
        /// accepts them, then calls the previously installed extender so its tags stay known.
        /// </summary>
        public static void TagExtender(Tiff tif)
        {
            TiffFieldInfo[] tiffFieldInfo =
            {
                new TiffFieldInfo(Scale,     3,  3, TiffType.DOUBLE, (int)FieldBit.Custom, true,   true, "ModelPixelScaleTag"),
                new TiffFieldInfo(TiePoint,  6,  6, TiffType.DOUBLE, (int)FieldBit.Custom, true,   true, "ModelTiepointTag"),
            };
            tif.MergeFieldInfo(tiffFieldInfo, tiffFieldInfo.Length);

            if (m_parentExtender != null)
            {
                m_parentExtender(tif);
            }
        }

        /// <summary>
        /// Builds a path under the local application data folder from the executing assembly's
        /// company and product attributes, with a fixed "2013" folder between them.
        /// </summary>
        public static string GetProductDataFolderPath()
        {
            var appData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData);
            Assembly current = Assembly.GetExecutingAssembly();
            var assemblyCompanyAttribute = (AssemblyCompanyAttribute)Attribute.GetCustomAttribute(current, typeof(AssemblyCompanyAttribute));
            var assemblyProductAttribute = (AssemblyProductAttribute)Attribute.GetCustomAttribute(current, typeof(AssemblyProductAttribute));

            string product_folder_path = assemblyCompanyAttribute.Company
                + "\\2013\\" + assemblyProductAttribute.Product;
            product_folder_path = Path.Combine(appData, product_folder_path);
            return product_folder_path;
        }
    }
}
