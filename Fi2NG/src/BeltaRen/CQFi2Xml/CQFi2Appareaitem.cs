/*
 * Models one area entry of a space: an area kind chosen from AreaNames, a numeric area value, and
 * a list of geometry definitions that outline it. Setting AreaName also sets the matching text
 * returned by AreaDescription, so the two stay paired. The NTA, BRA, BTA and USAGE strings are
 * stored independently of AreaName and are not touched by it. Instances are built inside the
 * assembly, normally through CQFi2Creator.CreateArea, which can also append them to a space's
 * Areas list.
 */
using System.Collections.Generic;

namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Appareaitem
    {
        public enum AreaNames
        {
            BRA = 1,
            BTA = 2,
            NTA = 3,
            SYMBOL = 4
        }
        #region 属性定义
        private string _NTA;
        private string _BRA;
        private string _BTA;
        private string _USAGE;
        private AreaNames _AreaName;
        private string _AreaDescription;
        private double _Area;
        private List<CQFi2Elementcomponent> _Fi2Elementcomponent;
        public string Owner { get; set; }

        public AreaNames AreaName { get
            {
                return _AreaName;
            }
            set
            {
                // Each known kind writes both the name and its description text, for example NTA
                // gives "FORM - NTA". A value outside 1 to 4, such as (AreaNames)0, matches no
                // case and leaves both fields as they were.
                switch(value)
                {
                    case AreaNames.BRA:
                        _AreaName = AreaNames.BRA;
                        _AreaDescription = "FORM - BRA";
                        break;
                    case AreaNames.BTA:
                        _AreaName = AreaNames.BTA;
                        _AreaDescription = "FORM - BTA";
                        break;
                    case AreaNames.NTA:
                        _AreaName = AreaNames.NTA;
                        _AreaDescription = "FORM - NTA";
                        break;
                    case AreaNames.SYMBOL:
                        _AreaName = AreaNames.SYMBOL;
                        _AreaDescription = "SYMBOL";
                        break;
                }
            }
        }
        public string Fi2Itemid { get; set; }
        public string AreaDescription { get { return _AreaDescription; } }
        public double AreaValue { get { return _Area; } 
            set
            {
                _Area = value;
            }
        }
        public string NTA
        {
            get
            {
                return _NTA;
            }
            set
            {
                _NTA = value;
            }
        }

        public string BRA
        {
            get
            {
                return _BRA;
            }
            set
            {
                _BRA = value;
            }
        }
        public string BTA
        {
            get
            {
                return _BTA;
            }
            set
            {
                _BTA = value;
            }
        }

        public string USAGE
        {
            get
            {
                return _USAGE;
            }
            set
            {
                _USAGE = value;
            }
        }
        //GeomDef (multiple)
        public List<CQFi2Elementcomponent> GeomDefs { 
            get
            {
                return _Fi2Elementcomponent;
            }
            // Stores a copy, so later changes to the caller's list are not seen here, and a null
            // value makes the List constructor throw ArgumentNullException. The getter returns the
            // stored list itself, so adding to GeomDefs changes this item directly.
            set {
                _Fi2Elementcomponent = new List<CQFi2Elementcomponent>(value);
            }
        }
        #endregion
        #region 构造方法
        internal CQFi2Appareaitem()
        {
            // Assigns the field directly rather than through AreaName, so AreaDescription stays
            // null until AreaName is assigned.
            _AreaName = AreaNames.BRA;
            _Area = 0;
            GeomDefs = new List<CQFi2Elementcomponent>();
        }
        internal CQFi2Appareaitem(AreaNames areaName,double area,
            List<CQFi2Elementcomponent> lstGeomDefs)
        {
            // Goes through the AreaName setter so that AreaDescription is filled to match the
            // kind.
            AreaName = areaName;
            AreaValue = area;
            // The stored list is independent of lstGeomDefs, and a null lstGeomDefs throws.
            GeomDefs = new List<CQFi2Elementcomponent>(lstGeomDefs);
        }
        #endregion
    }
}
