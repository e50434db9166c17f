/*
 * Pairs a Revit level with a display name, string count and date, selection flag and icon status.
 */
using MaterialDesignThemes.Wpf;

namespace Fi2NG.Model.Classes
{
    public class Level2Export
    {
        public bool Selected { get; set; }
        public string Name { get; set; }
        public Autodesk.Revit.DB.Level Level { get; set; }
        public string Count { get; set; }
        public string FileDate { get; set; }
        public PackIconKind Status { get; set; }

        /// <summary>
        /// Any list that shows this object without a template displays Name.
        /// </summary>
        public override string ToString() => Name;
    }
}
