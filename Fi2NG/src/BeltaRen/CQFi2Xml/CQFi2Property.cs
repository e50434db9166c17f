/*
 * Represents the top node under a property list: identifiers, a description, and a list of
 * structures that CQFi2Creator.Createstructure(property) appends to. Owner, Fi2Itemid and creator
 * are plain slots, and CreateProperty does not set any of them.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Property
    {
        #region 属性定义
        private string _Guid;
        private string _ID;
        private string _Description;
        private List<CQFi2Structure> _Fi2Structure;
        public string Fi2Itemid { get; set; }
        public CQFi2Creator creator { get; set; }
        public string Owner { get; set; }

        public string Fi2prop_ids { get { return _Guid; } set { _Guid = value; } }
        public string Fi2prop_sysids { get { return _ID; } set { _ID = value; } }
        public string Description { get { return _Description; } set { _Description = value; } }
        public  List<CQFi2Structure> structures { 
            get
            {
                return _Fi2Structure;
            } 
            set
            {
                // Copies the list, and a null value throws ArgumentNullException.
                _Fi2Structure = new List<CQFi2Structure>(value);
            }
        }
        #endregion
        #region 构造函数
        internal CQFi2Property()
        {
            // Strings default to empty and the structure list to an empty list, so
            // Createstructure(property) can add to it straight away.
            _Guid = string.Empty;
            _ID = string.Empty;
            Description = string.Empty;
            _Fi2Structure = new List<CQFi2Structure>();
        }
        internal CQFi2Property(string guid,string id,string description,
             List<CQFi2Structure> lststructures)
        {
            _Guid = guid;
            _Description = description;
            _ID = id;
            // Copies lststructures, so the caller's list stays separate from this property's list.
            _Fi2Structure = new List<CQFi2Structure>(lststructures);
        }
        #endregion
    }
}
