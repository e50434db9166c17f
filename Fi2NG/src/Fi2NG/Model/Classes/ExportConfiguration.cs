/*
 * Holds the export format and orientation as static settings shared by the whole process.
 */
using static Fi2NG.Model.Classes.ExportOptions;

namespace Fi2NG.Model.Classes
{
    public static class ExportConfiguration
    {
        public static ExportFormat ExportFormat { get; set; } = ExportFormat.Fi2XMLv131Telsatra;
        public static ExportOrientation ExportOrientation { get; set; } = ExportOrientation.Internal;
    }
}
