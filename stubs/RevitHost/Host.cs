// Plays Revit's part for the stand-in: reads an add-in's .addin manifest, loads its assembly,
// starts its applications and runs a command on a document built from a JSON model file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitHost
{
    /// <summary>
    /// Runs an add-in outside Revit: reads the manifest's AddIn entries, opens a session on the
    /// model file, starts each Application entry and prints the ribbon it built, and runs the
    /// Command entry named by the optional third argument. It then shuts the applications down and
    /// prints files under the desktop and the model's folder that are new or rewritten. A failure
    /// sets exit code 1, and bad usage or an unknown command returns 2.
    /// </summary>
    public static class Host
    {
        /// <summary>
        /// mono RevitHost.exe &lt;add-in manifest&gt; &lt;model file&gt; [&lt;command class&gt;]
        /// </summary>
        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: mono RevitHost.exe <add-in manifest> <model file> [<command class>]");
                return 2;
            }
            string manifest = Path.GetFullPath(args[0]);
            var addIns = XElement.Load(manifest).Elements("AddIn").ToList();
            ExternalCommandData data = Open(args[1]);
            // Where the add-ins write: the desktop and the model's folder.
            var roots = new[] { Environment.GetFolderPath(Environment.SpecialFolder.Desktop), Path.GetDirectoryName(Path.GetFullPath(args[1])) };
            var before = Files(roots);
            int exit = 0;

            var started = new List<(IExternalApplication, UIControlledApplication)>();
            foreach (var addIn in addIns.Where(a => (string)a.Attribute("Type") == "Application"))
            {
                string name = (string)addIn.Element("FullClassName");
                try
                {
                    var application = (IExternalApplication)Create(manifest, addIn);
                    var ui = new UIControlledApplication();
                    Console.WriteLine("Application " + name + ": " + application.OnStartup(ui));
                    foreach (string tab in ui.tabs.Union(ui.panels.Select(p => p.Tab)))
                    {
                        Console.WriteLine("  Tab \"" + tab + "\"");
                        foreach (var panel in ui.panels.Where(p => p.Tab == tab))
                        {
                            Console.WriteLine("    Panel \"" + panel.Name + "\"");
                            foreach (var item in panel.items.OfType<PushButtonData>())
                            {
                                Console.WriteLine("      Button \"" + item.Name + "\" -> " + item.ClassName);
                            }
                        }
                    }
                    started.Add((application, ui));
                }
                catch (Exception e)
                {
                    Console.WriteLine("Application " + name + " failed: " + e);
                    exit = 1;
                }
            }

            if (args.Length > 2)
            {
                var command = addIns.FirstOrDefault(a => (string)a.Attribute("Type") == "Command"
                    && ((string)a.Element("FullClassName") == args[2] || ((string)a.Element("FullClassName")).EndsWith("." + args[2])));
                if (command == null)
                {
                    Console.Error.WriteLine("No command " + args[2] + " in " + manifest);
                    return 2;
                }
                try
                {
                    string message = "";
                    Result result = ((IExternalCommand)Create(manifest, command)).Execute(data, ref message, new ElementSet());
                    Console.WriteLine("Result: " + result);
                    Console.WriteLine("Message: " + message);
                }
                catch (Exception e)
                {
                    Console.WriteLine("Command " + args[2] + " failed: " + e);
                    exit = 1;
                }
            }

            // Revit calls OnShutdown as it closes; here it follows right after the command.
            foreach (var (application, ui) in started) application.OnShutdown(ui);
            foreach (var file in Files(roots).Where(f => !before.TryGetValue(f.Key, out var time) || time != f.Value))
            {
                Console.WriteLine("Written: " + file.Key);
            }
            return exit;
        }

        /// <summary>
        /// The session on the model file: its document, active view and selection.
        /// </summary>
        public static ExternalCommandData Open(string modelFile)
        {
            var model = new ModelFile(modelFile);
            var application = new Autodesk.Revit.ApplicationServices.Application();
            return new ExternalCommandData(new UIApplication(application, new UIDocument(model.Document, model.ActiveView, model.Selection)));
        }

        /// <summary>
        /// An instance of the entry's class from its assembly, a path relative to the manifest.
        /// </summary>
        static object Create(string manifest, XElement addIn)
        {
            var assembly = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(manifest), (string)addIn.Element("Assembly")));
            return Activator.CreateInstance(assembly.GetType((string)addIn.Element("FullClassName"), true));
        }

        static Dictionary<string, DateTime> Files(IEnumerable<string> roots) => roots.Where(Directory.Exists)
            .SelectMany(r => Directory.GetFiles(r, "*", SearchOption.AllDirectories)).Distinct()
            .ToDictionary(f => f, File.GetLastWriteTimeUtc);
    }
}
