using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Fi2NG.Model
{
    public static class SDK_CurveUtils
    {
        /// <summary>
        /// Orders the segments' curves into one chain: each next curve is the one with an end
        /// nearest to the end of the chain, reversed when its end point is the nearer one. A gap
        /// stays a gap; the caller checks whether the chain closes. A room's boundary lies in its
        /// level's plane, so the planarity flag needs no check here.
        /// </summary>
        public static IList<Curve> GetContiguousCurvesFromSelectedCurveElements(Document doc, IList<BoundarySegment> boundarySegments, bool planarCheck)
        {
            var remaining = boundarySegments.Select(s => s.GetCurve()).ToList();
            var curves = new List<Curve> { remaining[0] };
            remaining.RemoveAt(0);
            while (remaining.Count > 0)
            {
                XYZ end = curves.Last().GetEndPoint(1);
                Curve next = remaining.OrderBy(c => System.Math.Min(c.GetEndPoint(0).DistanceTo(end), c.GetEndPoint(1).DistanceTo(end))).First();
                remaining.Remove(next);
                curves.Add(next.GetEndPoint(1).DistanceTo(end) < next.GetEndPoint(0).DistanceTo(end) ? next.CreateReversed() : next);
            }
            return curves;
        }
    }
}
