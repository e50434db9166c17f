using Fi2NG.Model.Interface;

namespace Fi2NG.Model.Classes
{
    public static class ExportOptions
    {

        /// <summary>
        /// Selects which fi2 XML layout the export writes.
        /// </summary>
        public enum ExportFormat
        {
            /// <summary>
            /// The option to export the fi2 xml file with the format v1.22
            /// </summary>
            Fi2XMLv122,

            /// <summary>
            /// The option to export the fi2 xml file with the format v1.31
            /// </summary>
            Fi2XMLv131,

            /// <summary>
            /// The option to export the fi2 xml file with the format v1.31 but for Telsatra Binary
            /// </summary>
            Fi2XMLv131Telsatra
        };

        /// <summary>
        /// Selects how the model is rotated on export.
        /// </summary>
        public enum ExportOrientation
        {
            /// <summary>
            /// The option to export the model without any rotation
            /// </summary>
            Internal,

            /// <summary>
            /// The option to export the model with all the elements rotated referring to the projet north
            /// </summary>
            ProjectNorth,

            /// <summary>
            /// The option to export the model with all the elements rotated referring to external regions
            /// </summary>
            ByRegionView
        }
    }
}
