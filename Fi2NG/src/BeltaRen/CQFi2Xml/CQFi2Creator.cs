/*
 * Builds the tree of XML model nodes: property, structure, floor, space, area, geometry definition
 * and points. Overloads without a parent return a detached node. Overloads taking a parent create
 * the child, append it to the parent's collection and return it. Fields set on the returned object
 * therefore show up in the tree, because the list holds the same reference. A tree is built top
 * down, with each call receiving the node returned by the level above. The creator itself keeps
 * only a property list and two identifier strings.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Creator
    {
        private CQFi2PropertyList _lstPropertylist = new CQFi2PropertyList();
        private string _Propertyviewitem;
        private string _Fi2Itemid;
        public CQFi2PropertyList lstPropertylist
        {
            get { return _lstPropertylist; }
            set { _lstPropertylist = value; }
        }
        public string Propertyviewitem { get { return _Propertyviewitem; } set { _Propertyviewitem = value; } }
        public string Fi2Itemid { get { return _Fi2Itemid; } set { _Fi2Itemid = value; } }
        #region 创建根节点
        /// <summary>
        /// Returns a separate new creator, and none of this instance's property list or identifiers
        /// carries over to it.
        /// </summary>
        public CQFi2Creator Create() {
            return new CQFi2Creator();
        }
        /// <summary>
        /// The new list's creator points back at this instance, so the list can be traced to the
        /// creator that made it.
        /// </summary>
        public CQFi2PropertyList CreatePropertyList() { return new CQFi2PropertyList() 
        {creator = this }; }
        /// <summary>
        /// 创建属性
        /// </summary>
        /// <param name="propertylist">父节点</param>
        public CQFi2Property CreateProperty(CQFi2PropertyList propertylist)
        {
            var property = new CQFi2Property();
            // Requires propertylist and its Property collection to be non-null, and the new
            // property is appended at the end.
            propertylist.Property.Add(property);
            return property;
        }
        /// <summary>
        /// 创建属性
        /// </summary>
        public CQFi2Property CreateProperty()
        {
            return new CQFi2Property();
        }

        /// <summary>
        /// 创建结构对象
        /// </summary>
        public CQFi2Structure Createstructure() {
            return new CQFi2Structure  ();
        }
        /// <summary>
        /// 创建空间对象
        /// </summary>
        public CQFi2Space CreateRoom() {
            return new CQFi2Space ();
        }
        /// <summary>
        /// 创建楼层
        /// </summary>
        public CQFi2Floor CreateFloor() {
            return new CQFi2Floor ();
        }
        /// <summary>
        /// 创建面积
        /// </summary>
        public CQFi2Appareaitem  CreateArea() {
            return new CQFi2Appareaitem  ();
        }
        /// <summary>
        /// 创建几何定义
        /// </summary>
        public CQFi2Elementcomponent CreateGeomDef()
        {
            return new CQFi2Elementcomponent ();
        }
        /// <summary>
        /// 创建点
        /// </summary>
        public CQFi2Points CreatePoint() {
            return new CQFi2Points ();
        }
        #endregion
        #region 创建子节点
        /// <summary>
        /// 为属性创建结构
        /// </summary>
        /// <param name="property">属性节点</param>
        public CQFi2Structure Createstructure(CQFi2Property property) {
            var structure = new CQFi2Structure ();
            property.structures.Add(structure);
            return structure;
        }

        /// <summary>
        /// 为结构创建楼层
        /// </summary>
        public CQFi2Floor CreateFloor(CQFi2Structure structure) {
            var floor = new CQFi2Floor();
            structure.Floors.Add(floor);
            return floor;
        }
        /// <summary>
        /// 为每个楼层创建空间
        /// </summary>
        public CQFi2Space  CreateRoom(CQFi2Floor floor) {
            var room = new CQFi2Space();
            floor.Rooms.Add(room);
            return room;
        }
        /// <summary>
        /// 为空间创建面积
        /// </summary>
        public CQFi2Appareaitem  CreateArea(CQFi2Space room) {
            var area = new CQFi2Appareaitem();
            room.Areas.Add(area);
            return area;
        }
        /// <summary>
        /// 创建几何定义
        /// </summary>
        public CQFi2Elementcomponent CreateGeomDef(CQFi2Appareaitem  area)
        {
            return new CQFi2Elementcomponent ();
        }
        public CQFi2Elementcomponent CreateGeomDef(CQFi2Appareaitem area, CQFi2Elementcomponent geo)
        {
            // Returns the same reference it was given, with no change to geo or area.
            return geo;
        }
        /// <summary>
        /// 创建内部曲线
        /// </summary>
        public IList<CQFi2Points> CreateInnerCurve(CQFi2Elementcomponent geom)
        {
            // Each call adds one new empty ring to geom.InnerCurves, and points added to the
            // returned list land in that ring. For example, three calls give three inner rings.
            var lstpoints = new List<CQFi2Points>();
            geom.InnerCurves.Add(lstpoints);
            return lstpoints;
        }
        /// <summary>
        /// 创建外部曲线
        /// </summary>
        public CQFi2Points CreateOuterCurve(CQFi2Elementcomponent geom)
        {
            // Each call appends one vertex at (0,0,0) to the outer boundary rather than starting a
            // new curve, so the caller then sets X, Y and Z on the returned point. geom.OuterCurve
            // must be non-null. The parameterless CQFi2Elementcomponent constructor ensures this,
            // but the two-argument one does not.
            var points = new CQFi2Points();
            geom.OuterCurve.Add(points);
            return points;
        }
        #endregion
        #region 创建点
        /// <summary>
        /// 创建点
        /// </summary>
        public CQFi2Points CreatePoint(double x, double y, double z) {
            // Unlike the parameterless CreatePoint, this fills in the coordinates directly, and
            // the point is not attached to any curve.
            return new CQFi2Points (x, y, z);
        }
        #endregion
    }
}
