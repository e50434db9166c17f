using System;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Imported_Styles_Manager;
using Xunit;

namespace AddIns.Tests
{
    [Collection("Console")]
    public class VtmApplicationTests
    {
        const string Template = "{{ \"name\": \"NV Plan - 1_50 Snitt\", \"overrides\": [{0}] }}";
        const string DoorCut = "{{ \"category\": \"OST_Doors\", \"cutForegroundPatternColor\": [{0}] }}";

        /// <summary>
        /// Runs the command on a host whose link's template overrides the door cut colour with
        /// 255, 0, 128, and gives the dialog's text.
        /// </summary>
        static string Run(string hostOverrides, out string host, out string link)
        {
            string file = Path.Combine(Path.GetTempPath(), "vtm-" + Guid.NewGuid() + ".json");
            File.WriteAllText(file, "{ \"viewTemplates\": [" + string.Format(Template, hostOverrides) + "], \"links\": [{ \"name\": \"Link.rvt\", \"model\": { \"viewTemplates\": ["
                + string.Format(Template, string.Format(DoorCut, "255, 0, 128")) + "] } }] }");
            host = Path.ChangeExtension(file, ".rvt");
            link = Path.Combine(Path.GetTempPath(), "Link.rvt");
            var console = Console.Out;
            var output = new StringWriter();
            Console.SetOut(output);
            try
            {
                string message = "";
                Assert.Equal(Result.Succeeded, new VTM_Application().Execute(RevitHost.Host.Open(file), ref message, new ElementSet()));
            }
            finally
            {
                Console.SetOut(console);
                File.Delete(file);
            }
            return output.ToString();
        }

        [Fact]
        public void Execute_ShowsEachDocumentsDoorCutColour_OnlyWhereItsTemplateOverridesIt()
        {
            string text = Run(string.Format(DoorCut, "0, 128, 255"), out string host, out string link);
            Assert.Equal("TaskDialog \"R\": \n" + link + "\n255, 0, 128\n" + host + "\n0, 128, 255" + Environment.NewLine, text);

            text = Run("", out host, out link);
            Assert.Equal("TaskDialog \"R\": \n" + link + "\n255, 0, 128" + Environment.NewLine, text);
        }
    }
}
