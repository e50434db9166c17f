/*
 * Represents one floor: identifier strings, a list of spaces held in Rooms, and a numeric
 * Fi2Atemp. CQFi2Creator.CreateFloor(structure) adds a floor to a structure, and CreateRoom(floor)
 * appends spaces to this floor's Rooms.
 */
using System.Collections.Generic;

namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Floor
    {
        #region 属性定义
        private string _Guid;
        private string _ID;
        private string _Class;
        private double _Atemp;
        private List<CQFi2Space > _Fi2Space ;
        public string Owner { get; set; }
        public string Description { get; set; }
        public string Fi2Itemid { get; set; }

        public string Fi2spsys_ids { get { return _Guid; } set { _Guid = value; } }
        public string Fi2spsys_sysids { get { return _ID; } set { _ID = value; } }
        public string Fi2spsys_Class { get { return _Class; } set { _Class = value; } }
        public List<CQFi2Space > Rooms { 
            get
            {
                return _Fi2Space;
            } 
            set
            {
                // Copies the value into a new list, and a null value throws. The getter hands out
                // the stored list, so callers can edit it directly.
                _Fi2Space = new List<CQFi2Space >(value);
            }
        }
        public double Fi2Atemp
        {
            get
            {
                return _Atemp;
            }
            set 
            {
                _Atemp = value;
            }
        }
        #endregion
        #region 构造函数
        internal CQFi2Floor()
        {
            // The identifier strings start empty rather than null, and the room list starts empty.
            _Guid = string.Empty;
            _ID = string.Empty;
            Fi2spsys_Class = string.Empty;
            _Fi2Space = new List<CQFi2Space >();
            _Atemp = 0;
        }
        internal CQFi2Floor(string guid,string id,string description, List<CQFi2Space > lstRooms, double atemp)
        {
            _Guid = guid;//层的id
            // The description argument is stored in Fi2spsys_Class, and the Description property
            // is left null.
            Fi2spsys_Class = description;//层的描述
            _ID = id;
            // A null lstRooms makes the List constructor throw.
            _Fi2Space = new List<CQFi2Space >(lstRooms);//层内点房间的集合
            _Atemp = atemp;//层的总面积
        }
        #endregion
    }
}
