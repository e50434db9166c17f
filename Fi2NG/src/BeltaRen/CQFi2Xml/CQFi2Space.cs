/*
 * Holds one room's data: settable strings for ids, name, class, function, status, department and
 * comments, plus an average height, custom parameters and a list of area items. The constructor
 * starts the area list empty, and each assignment replaces it with a copy.
 */
using System.Collections.Generic;
using Fi2NG.Model.Parameters;

namespace BeltaRen.CQFi2Xml
{
    /// <summary>
    /// One room: it holds its areas (BRA, BTA, NTA) and the room's custom parameters.
    /// </summary>
    public class CQFi2Space
    {
        #region 属性定义
        private List<CQFi2Appareaitem> _Fi2Appareaitem;
        public string Fi2Itemid { get; set; }
        public string Owner { get; set; }
        public string Fi2Description { get; set; }

        public string Fi2Space_ids { get; set; }
        public string Fi2Space_sysids { get; set; }
        public string Fi2Space_name { get; set; }
        public string Fi2Space_Class { get; set; }
        public string Fi2Space_Function { get; set; }
        public string Fi2Space_Status { get; set; }
        public string FI2Space_Department { get; set; }
        public string FI2Space_Comments { get; set; }
        public double Fi2Space_AverageHeight { get; set; }
        /// <summary>
        /// The constructor does not set this, so it stays null until a caller assigns it, unlike
        /// Areas.
        /// </summary>
        public IList<StandardParameter> CustomParameters { get; set; }
        public List<CQFi2Appareaitem> Areas
        {
            get
            {
                // Hands out the stored list itself, so adding to it changes this room's areas.
                return _Fi2Appareaitem;
            }
            set
            {
                // Copies the list, as CQFi2Floor.Rooms does; null throws.
                _Fi2Appareaitem = new List<CQFi2Appareaitem>(value);
            }
        }
        #endregion
        #region 构造函数
        internal CQFi2Space()
        {
            _Fi2Appareaitem = new List<CQFi2Appareaitem>();
        }
        #endregion
    }
}
