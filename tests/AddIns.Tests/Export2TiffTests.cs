/*
 * Runs the Export2Tiff command twice on a temporary copy of the example model and checks each
 * step. The first run only adds the "Fi2TIFF" plan views, of view type "Fi2TIFF", and writes no
 * files. The second run reuses those views and writes a .tif and a .taf for each level into a
 * folder on the desktop named for this test. The "Console" collection keeps it from running
 * alongside the other tests that share the host and the console.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using BitMiracle.LibTiff.Classic;
using Fi2NG.Export2Tiff;
using Xunit;

namespace AddIns.Tests
{
    [Collection("Console")]
    public class Export2TiffTests
    {
        [Fact]
        public void Execute_CreatesTheFi2TiffViewsFirst_ThenExportsEachAsGeoTiffWithTaf()
        {
            // A fresh GUID keeps both the model copy and the output folder unique, and every
            // output file name starts with this name.
            string name = "tiff-" + Guid.NewGuid();
            string model = Path.Combine(Path.GetTempPath(), name + ".json");
            string saved = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Fi2NG", name);
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "fi2-example.json"), model);
            var data = RevitHost.Host.Open(model);
            var doc = data.Application.ActiveUIDocument.Document;
            string message = "";
            try
            {
                Assert.Equal(Result.Succeeded, new Export2Tiff().Execute(data, ref message, new ElementSet()));
                var views = new FilteredElementCollector(doc).OfClass(typeof(ViewPlan)).Where(v => v.Name.StartsWith("Fi2TIFF")).ToList();
                Assert.Equal(new[] { "Fi2TIFF Level 1", "Fi2TIFF Level 2" }, views.Select(v => v.Name).OrderBy(n => n));
                Assert.All(views, v => Assert.Equal("Fi2TIFF", doc.GetElement(v.GetTypeId()).Name));
                // There is no export folder after the first run, because that run only set up the
                // views.
                Assert.False(Directory.Exists(saved));

                Assert.Equal(Result.Succeeded, new Export2Tiff().Execute(data, ref message, new ElementSet()));
                // There are still exactly two views, so the second run reused them and added none.
                Assert.Equal(2, new FilteredElementCollector(doc).OfClass(typeof(ViewPlan)).Count(v => v.Name.StartsWith("Fi2TIFF")));
                // Cutting off the name prefix leaves the view part of each file name, and ordinal
                // order puts ".taf" before ".tif" for each level.
                Assert.Equal(new[] { " Fi2TIFF Level 1.taf", " Fi2TIFF Level 1.tif", " Fi2TIFF Level 2.taf", " Fi2TIFF Level 2.tif" },
                    Directory.GetFiles(saved).Select(f => Path.GetFileName(f).Substring(name.Length)).OrderBy(f => f, StringComparer.Ordinal));

                // The extender is registered before the file is opened so that the extra tags can
                // be read back through GetField.
                Tiff.SetTagExtender(Export2Tiff_Utilities.TagExtender);
                using (var tif = Tiff.Open(Path.Combine(saved, name + " Fi2TIFF Level 1.tif"), "r"))
                {
                    // Scale 1 at 150 dpi; the crop box's top left corner (0, 10 ft) in metres.
                    Assert.Equal(new[] { 0.0254 / 150, 0.0254 / 150, 0 }, tif.GetField((TiffTag)33550)[1].ToDoubleArray());
                    Assert.Equal(new[] { 0, 0, 0, 0, 3.048, 0 }, tif.GetField((TiffTag)33922)[1].ToDoubleArray());
                }
                Assert.Contains("Length=9144", File.ReadAllLines(Path.Combine(saved, name + " Fi2TIFF Level 1.taf")));
                Assert.Contains("XResolution=150", File.ReadAllLines(Path.Combine(saved, name + " Fi2TIFF Level 1.taf")));
            }
            finally
            {
                // Cleanup runs even when an assertion fails, and the folder is checked first
                // because a failed second run may never have created it.
                File.Delete(model);
                if (Directory.Exists(saved)) Directory.Delete(saved, true);
            }
        }
    }
}
