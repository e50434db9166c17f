/*
 * Static, process-wide state that the rest of the add-in reads and writes directly, so every
 * caller sees the same values. Assign is the only member that sets anything here: it resets
 * ParameterDetails to a new empty list and shows a Revit task dialog if that fails. Each other
 * property stays null until something assigns it.
 */
using System.Collections.Generic;

namespace Fi2NG
{
    public static class CQDataStore
    {
        public static List<CQParameterDetails> ParameterDetails { get; set; }
        public static CQParameterDetails ParameterDetail { get; set; }
        public static List<CQParameterDetails> ParameterGdvDetails { get; set; }
        public static string ConfigFilePath { get; set; }
        public static string ConfigFileNextPath { get; set; }
        public static string Dokumentupphovsman { get; set; }
        
        /// <summary>
        /// Calling this again throws away the current list and starts a new empty one.
        /// </summary>
        public static void Assign()
        {
            try
            {
                ParameterDetails = new List<CQParameterDetails>();
            }
            catch (System.Exception ex)
            {
                Autodesk.Revit.UI.TaskDialog.Show("DataStore Failure", ex.Message);
            }
        }
    }
}
