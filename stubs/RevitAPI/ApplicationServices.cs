// Stand-in for Revit (RevitAPI.dll): the application with its shared-parameter file, and the
// creation helpers it hands out.
using System.IO;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.ApplicationServices
{
    public class Application
    {
        internal Application() { }

        public string SharedParametersFilename { get; set; }
        public Creation.Application Create { get; } = new Creation.Application();

        /// <summary>
        /// The shortest curve kept, 0.78037 mm in feet (the add-ins' own MINIMUM_LINE_LENGTH_MM).
        /// </summary>
        public double ShortCurveTolerance => 0.78037 / 304.8;

        /// <summary>
        /// The file named by SharedParametersFilename, or null when there is none.
        /// </summary>
        public DefinitionFile OpenSharedParameterFile() =>
            File.Exists(SharedParametersFilename) ? new DefinitionFile(File.ReadAllLines(SharedParametersFilename)) : null;
    }
}

namespace Autodesk.Revit.Creation
{
    public class Application
    {
        internal Application() { }

        public CategorySet NewCategorySet() => new CategorySet();
        public InstanceBinding NewInstanceBinding(CategorySet categories) => new InstanceBinding(categories);
    }
}
