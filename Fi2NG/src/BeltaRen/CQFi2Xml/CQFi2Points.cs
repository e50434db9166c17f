/*
 * A mutable three-dimensional coordinate with an optional identifier, used as a vertex in the
 * point lists of geometry curves. It can be built at the origin, from three values, or as a copy
 * of another point.
 */
namespace BeltaRen.CQFi2Xml
{
    public class CQFi2Points
    {
        #region 属性定义
        private double _X;
        private double _Y;
        private double _Z;
        
        public double X { 
            get { 
                return _X; 
            } 
            set 
            { _X = value; } }
        public double Y { 
            get { 
                return _Y; 
            } 
            set 
            { _Y = value; } }
        public double Z { 
            get 
            { 
                return _Z; 
            } 
            set 
            { _Z = value; } }
        public string Fi2Itemid { get; set; }
        #endregion
        #region 构造函数
        public CQFi2Points()
        {
            X = 0;
            Y = 0;
            Z = 0;
        }
        public CQFi2Points(double xCordinate, double yCordinate, double zCordinate)
        {
            X = xCordinate;
            Y = yCordinate;
            Z = zCordinate;
        }

        /// <summary>
        /// Copies only X, Y and Z, so Fi2Itemid stays null. A null point throws
        /// NullReferenceException.
        /// </summary>
        public CQFi2Points(CQFi2Points point)
        {
            X = point.X;
            Y = point.Y;
            Z = point.Z;
        }
        #endregion
    }
}
