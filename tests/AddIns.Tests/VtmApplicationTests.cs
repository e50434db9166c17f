/*
 * Runs the VTM_Application command on hosts described in JSON, with view templates and links. It
 * checks the dialog that lists, first for the link and then for the host, the door cut colour
 * their template overrides. Run writes the description to a temp file, captures the console where
 * the dialog is printed and deletes the file afterwards. The failing runs are checked through the
 * command's message.
 */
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
        /// <summary>
        /// Braces are doubled because string.Format reads single ones as placeholders, and {0}
        /// takes the overrides list.
        /// </summary>
        const string Template = "{{ \"name\": \"NV Plan - 1_50 Snitt\", \"overrides\": [{0}] }}";
        /// <summary>
        /// Here {0} takes the three colour values of the door category's cut override.
        /// </summary>
        const string DoorCut = "{{ \"category\": \"OST_Doors\", \"cutForegroundPatternColor\": [{0}] }}";

        /// <summary>
        /// Runs the command on a host with these view templates and links, and gives its result,
        /// its message and the dialog's text.
        /// </summary>
        static Result Run(string templates, string links, out string message, out string text, out string host)
        {
            string file = Path.Combine(Path.GetTempPath(), "vtm-" + Guid.NewGuid() + ".json");
            File.WriteAllText(file, "{ \"viewTemplates\": [" + templates + "], \"links\": [" + links + "] }");
            // The host's path is the JSON file's path with .rvt, as it appears in the dialog and
            // in the messages.
            host = Path.ChangeExtension(file, ".rvt");
            var console = Console.Out;
            var output = new StringWriter();
            Console.SetOut(output);
            try
            {
                message = "";
                return new VTM_Application().Execute(RevitHost.Host.Open(file), ref message, new ElementSet());
            }
            finally
            {
                // The console is restored and the file deleted in finally, so text is set even
                // when the command fails.
                Console.SetOut(console);
                File.Delete(file);
                text = output.ToString();
            }
        }

        [Fact]
        public void Execute_ShowsEachDocumentsDoorCutColour_OnlyWhereItsTemplateOverridesIt()
        {
            // The link's template overrides the door cut colour with 255, 0, 128.
            string links = "{ \"name\": \"Link.rvt\", \"model\": { \"viewTemplates\": [" + string.Format(Template, string.Format(DoorCut, "255, 0, 128")) + "] } }";
            // The link is reported under the temp folder, with the name given in the links list.
            string link = Path.Combine(Path.GetTempPath(), "Link.rvt");

            Assert.Equal(Result.Succeeded, Run(string.Format(Template, string.Format(DoorCut, "0, 128, 255")), links, out _, out string text, out string host));
            // The link's entry comes before the host's, the lines are joined with "\n", and the
            // output ends with Environment.NewLine.
            Assert.Equal("TaskDialog \"R\": \n" + link + "\n255, 0, 128\n" + host + "\n0, 128, 255" + Environment.NewLine, text);

            // When the host's template has no override, the host is left out and only the link is
            // listed.
            Assert.Equal(Result.Succeeded, Run(string.Format(Template, ""), links, out _, out text, out host));
            Assert.Equal("TaskDialog \"R\": \n" + link + "\n255, 0, 128" + Environment.NewLine, text);

            // Without a link, or without the template in one document, it fails with a message.
            Assert.Equal(Result.Failed, Run(string.Format(Template, ""), "", out string message, out _, out host));
            Assert.Equal("The document has no loaded Revit link.", message);

            // When the host lacks the template, the message names the host's path.
            Assert.Equal(Result.Failed, Run("", links, out message, out _, out host));
            Assert.Equal("No view template \"NV Plan - 1_50 Snitt\" in " + host, message);
        }
    }
}
