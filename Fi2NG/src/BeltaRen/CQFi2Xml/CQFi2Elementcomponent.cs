/*
 * Holds one geometry definition: a single outer boundary as a list of points, any number of inner
 * boundaries each kept as its own point list, a role from GeomertyTypes, and identifying strings.
 * The parameterless constructor leaves both curve collections empty and non-null. CQFi2Creator's
 * curve methods rely on this when they append to them.
 */
using System.Collections.Generic;

namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Elementcomponent
    {
        public enum GeomertyTypes
        {
            MainGeomentry=1,
            AdditionalGeomentry=2,
            SubractionGeomentry=3
        }
        #region 属性定义
        private string _Guid;
        private string _ID;
        private string _Class;
        private string _Name;
        private string _Description;
        private List<CQFi2Points> _OuterCurve;
        private List<List<CQFi2Points>> _InnerCurves;
        private string _Area;
        private GeomertyTypes _GeomType;
        public string Owner { get; set; }
        public string Fi2Itemid { get; set; }

        public GeomertyTypes GeomType { 
            get 
            {
                return _GeomType;
            } 
            set
            {
                _GeomType = value;
            }
        }
        //OuterCurve (single)
        public List<CQFi2Points> OuterCurve { 
            get
            {
                return _OuterCurve;
            } 
            set
            {
                // Copies the given list, so the caller's list and this one diverge afterwards, and
                // a null value throws ArgumentNullException.
                _OuterCurve = new List<CQFi2Points>(value);
            }
        }
        //InnerCurve (multiple)
        public  List<List<CQFi2Points>> InnerCurves 
        { 
            get 
            {
                return _InnerCurves;
            }
            set 
            {
                // Unlike OuterCurve, this keeps the caller's list itself, so changes made through
                // either reference are shared.
                _InnerCurves = value;
            } 
        }
        public string Fi2Elementcomponent_Descripetion 
        { 
            get 
            {
                return _Description;
            } 
            set 
            {
                _Description = value;
            } 
        }
        /// <summary>
        /// Fi2Elementcomponent_ids reads and writes _Guid, while Fi2Elementcomponent_sysids reads
        /// and writes _ID.
        /// </summary>
        public string Fi2Elementcomponent_ids { get { return _Guid; } set { _Guid = value; } }
        public string Fi2Elementcomponent_sysids { get { return _ID; } set { _ID = value; } }
        public string Fi2Elementcomponent_Class { get { return _Class; } set { _Class = value; } }
        public string Fi2Elementcomponent_name { get { return _Name; } set { _Name = value; } }
        /// <summary>
        /// The area is kept here as text, whereas CQFi2Appareaitem keeps its area as a double.
        /// </summary>
        public string Fi2Elementcomponent_Area { get { return _Area; } set { _Area = value; } }
        #endregion
        #region 构造函数
        public CQFi2Elementcomponent()
        {
            GeomType = GeomertyTypes.MainGeomentry;
            InnerCurves = new List<List<CQFi2Points>>();
            OuterCurve = new List<CQFi2Points>();
        }
        public CQFi2Elementcomponent(GeomertyTypes geomentryType,List<List<CQFi2Points>> lstPoints)
        {
            GeomType = geomentryType;//曲线类型
            // This constructor never assigns OuterCurve, so OuterCurve stays null. If lstPoints is
            // null, InnerCurves is null as well.
            InnerCurves = lstPoints;//曲线的点集
        }
        #endregion
    }
}
