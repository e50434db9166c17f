/*
 * Holds one building's identifiers, description and owner, plus its list of floors, which the
 * constructor starts empty so Floors never reads null on a new object.
 */
using System.Collections.Generic;

namespace BeltaRen.CQFi2Xml
{
    /// <summary>
    /// One building: it holds its floors.
    /// </summary>
    public class CQFi2Structure
    {
        #region 属性定义
        private List<CQFi2Floor> _Fi2Floor;
        public string Fi2Itemid { get; set; }
        public string Description { get; set; }
        public string Owner { get; set; }

        public string Fi2struct_ids { get; set; }
        public string Fi2struct_sysids { get; set; }
        public List<CQFi2Floor> Floors
        {
            get
            {
                // Returns the stored list, not a copy, so callers who edit it edit this building's
                // floors.
                return _Fi2Floor;
            }
            set
            {
                // Copies the list, as CQFi2Floor.Rooms does; null throws.
                _Fi2Floor = new List<CQFi2Floor>(value);
            }
        }
        #endregion
        #region 构造函数
        internal CQFi2Structure()
        {
            _Fi2Floor = new List<CQFi2Floor>();
        }
        #endregion
    }
}
