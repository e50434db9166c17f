using System;
using System.Linq;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Fi2NG.Model.Classes;
using static Fi2NG.Model.Classes.ExportOptions;
using static Fi2NG.Model.Albenix_Utilities;
using BeltaRen.CQFi2Xml;

namespace Fi2NG.Model
{
    public static partial class Export2Fi2XML
    {
        /// <summary>
        /// The outline of the room's preview region of this area class: the largest loop is the
        /// outer ring, the others are holes. Points are in millimetres, turned for the orientation;
        /// the area item gets the region's area in square metres.
        /// </summary>
        private static CQFi2Elementcomponent GetBoundary(Document doc, Fi2Room mRoom, CQFi2Appareaitem areaItem, XmlAreaType areaType, ExportOrientation exportOrientation)
        {
            var preview = areaType == XmlAreaType.BTA ? mRoom.bta_region : areaType == XmlAreaType.BRA ? mRoom.bra_region : mRoom.nta_region;
            var region = (FilledRegion)doc.GetElement(preview.Id);
            areaItem.AreaValue = preview.Area * Math.Pow(0.3048, 2);

            double radians = 0;
            if (exportOrientation == ExportOrientation.ProjectNorth)
            {
                radians = doc.ActiveProjectLocation.GetProjectPosition(XYZ.Zero).Angle;
            }
            else if (exportOrientation == ExportOrientation.ByRegionView)
            {
                var right = ((Autodesk.Revit.DB.View)doc.GetElement(region.OwnerViewId)).RightDirection;
                radians = Math.Atan2(right.Y, right.X);
            }

            var loops = region.GetBoundaries()
                .Select(l => new CurveLoopWithArea { curveloop = l, area = Math.Abs(GetSignedCurveLoopArea(l)) })
                .OrderByDescending(l => l.area).ToList();

            var rings = new List<List<XYZ>>();
            foreach (var loop in loops)
            {
                var pts = GetDistinctPts(loop.curveloop.SelectMany(c => c.Tessellate()).ToList());
                rings.Add(transform_points(pts, radians).Select(p => p * 304.8).ToList());
            }

            return GetListPoints(rings[0], rings.Skip(1).Select(r => (IList<XYZ>)r).ToList(), areaItem);
        }
    }
}
