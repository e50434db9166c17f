/*
 * Turns a room's Revit boundary loops into a WPF PathGeometry in millimetres whose edges are
 * pushed sideways by part of the bounding element's thickness, the part chosen by an XmlAreaType.
 * GetRoomSolids takes the first loop as the outer shell and the rest as holes. For each loop,
 * GetPointsForAreaType pairs every segment with its predecessor, GetDisplacedCoordinates resolves
 * the bounding element (also through links) and asks CalculateDisplacement for an offset, and
 * GetDisplacedCurvePoints intersects the offset edges to get corner points. CreateGeometry then
 * draws the outer polygon and subtracts each hole. Most steps swallow exceptions and hand back
 * empty lists or null.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using Fi2NG.Model.Classes;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Text.Json;
using System.Windows;
using System.Windows.Media;
using System.Xml.Serialization;
using Point = System.Windows.Point;
using Transform = Autodesk.Revit.DB.Transform;

namespace Fi2NG.Model
{
    /// <summary>
    /// Keeps no mutable state; the only fields are the length threshold and the zero tolerance
    /// below, so calls don't depend on one another.
    /// </summary>
    public static class Albenix_Utilities
    {
        #region Constants

        /// <summary>
        /// Threshold in millimetres below which two consecutive points count as the same point;
        /// only its foot conversion below is read.
        /// </summary>
        private static readonly double MINIMUM_LINE_LENGTH_MM = 0.780370000002;
        /// <summary>
        /// Dividing by 304.8 millimetres per foot gives about 0.00256 feet, the Revit internal
        /// length unit, used by CreateCurveListClosed and EliminateDuplicatePoints.
        /// </summary>
        private static readonly double MINIMUM_LINE_LENGTH_FEET = MINIMUM_LINE_LENGTH_MM / 304.8;

        #endregion Constants

        #region Fields

        /// <summary>
        /// Tolerance for IsZero, used to drop solids whose volume is effectively zero.
        /// </summary>
        private const double _eps = 1.0e-9;

        #endregion Fields

        #region Methods

        /// <summary>
        /// Returns null whenever anything throws, including a room with no boundary loops, so
        /// callers must check for null. Only the outer shell is thinned by
        /// EliminateDuplicatePoints; hole lists reach CreateGeometry as produced.
        /// </summary>
        public static PathGeometry GetRoomSolids(Document doc, Fi2Room fi2room, XmlAreaType areaType)
        {
            IList<XYZ> outerShell = null;
            IList<IList<XYZ>> innerlist = new List<IList<XYZ>>();
            try
            {
                IList<IList<BoundarySegment>> lstBS = fi2room.BoundarySegments;
                outerShell = null;

                innerlist.Clear();

                foreach (IList<BoundarySegment> boundarySegmentArray in lstBS)
                {
                    // GetPointsForAreaType never returns null, so the first loop always takes the
                    // outer slot, even when it yields no points.
                    if (outerShell == null)
                    {
                        outerShell = GetPointsForAreaType(boundarySegmentArray, areaType, false, fi2room, doc);
                    }
                    else
                    {
                        innerlist.Add(GetPointsForAreaType(boundarySegmentArray, areaType, false, fi2room, doc));
                    }
                }

                // The cast holds because GetPointsForAreaType builds a List<XYZ>. An empty outer
                // list makes EliminateDuplicatePoints return null, CreateGeometry then throws, and
                // the catch turns that into a null result.
                outerShell = EliminateDuplicatePoints((List<XYZ>)outerShell);
                return CreateGeometry(outerShell, innerlist);
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Builds the outer polygon from each point's X and Y (Z is dropped) and subtracts each
        /// non-empty inner loop, so holes are cut out of the outline. A null outerShell throws in
        /// CreateCurveLoop; an empty one throws on outerShellPoints[0].
        /// </summary>
        public static PathGeometry CreateGeometry(IList<XYZ> outerShell, IList<IList<XYZ>> innerList)
        {

            List<CurveLoop> curveLoops = new List<CurveLoop>();
            curveLoops.Add(CreateCurveLoop(outerShell));

            List<Point> outerShellPoints = GetWindowsPointList(outerShell);
            PathGeometry pathGeometry;
            // False marks the segment as not stroked; the true passed to PathFigure closes the
            // figure from the last point back to the first.
            PolyLineSegment polygon = new PolyLineSegment(
                   outerShellPoints, false);

            List<PathSegment> pathSegmentCollection = new List<PathSegment>();
            pathSegmentCollection.Add(polygon);

            PathFigure pathFigure = new PathFigure(outerShellPoints[0],
                pathSegmentCollection, true);

            List<PathFigure> pathFigureCollection = new List<PathFigure>();
            pathFigureCollection.Add(pathFigure);

            pathGeometry = new PathGeometry(pathFigureCollection);

            if (innerList.Count > 0)
            {
                foreach (IList<XYZ> elem in innerList)
                {
                    if (elem.Count == 0) continue;
                    List<PathSegment> pathSegmentCollectioninner = new List<PathSegment>();
                    List<PathFigure> pathFigureCollectioninner = new List<PathFigure>();

                    List<Point> innerShellPoints = GetWindowsPointList(elem);
                    PolyLineSegment polygoninner = new PolyLineSegment(
                           innerShellPoints, false);

                    pathSegmentCollectioninner.Add(polygoninner);
                    PathFigure pathFigureinner = new PathFigure(innerShellPoints[0],
                        pathSegmentCollectioninner, true);

                    pathFigureCollectioninner.Add(pathFigureinner);
                    PathGeometry pg = new PathGeometry(pathFigureCollectioninner);


                    // Each Exclude combine returns a new geometry, so the running result is
                    // replaced and holes accumulate one by one; the null transform leaves
                    // coordinates unchanged.
                    pathGeometry = Geometry.Combine(pathGeometry, pg,
                        System.Windows.Media.GeometryCombineMode.Exclude,
                        null);
                }
            }

            return pathGeometry;
        }
        private static CurveLoop CreateCurveLoop(IList<XYZ> pointList)
        {
            return CurveLoop.Create(CreateCurveListClosed(pointList));
        }
        /// <summary>
        /// Starts from the last point, so the first line closes the loop back to the first point. A
        /// point within MINIMUM_LINE_LENGTH_FEET of the last kept point is skipped without moving
        /// prevPoint. Example: A, B, C, D with B 0.001 from A gives D→A, A→C, C→D. If the last
        /// point equals the first, the first step is skipped; an empty list throws on Last().
        /// </summary>
        public static List<Curve> CreateCurveListClosed(IList<XYZ> pointList)
        {
            List<Curve> tmpCurveList = new List<Curve>();
            XYZ prevPoint = pointList.Last();


            //ignore points which are too near from another
            foreach (XYZ currPoint in pointList)
            {
                if (currPoint.DistanceTo(prevPoint) <= MINIMUM_LINE_LENGTH_FEET) continue;

                tmpCurveList.Add(Line.CreateBound(prevPoint, currPoint));
                prevPoint = currPoint;
            }

            return tmpCurveList;
        }

        /// <summary>
        /// Drops Z, mapping each point onto the WPF plane as X, Y.
        /// </summary>
        private static List<Point> GetWindowsPointList(IList<XYZ> curve)
        {
            List<Point> wpoints = new List<Point>();
            foreach (XYZ xyz in curve)
            {
                wpoints.Add(new Point(xyz.X, xyz.Y));
            }
            return wpoints;
        }


        /// <summary>
        /// Reverses GetWindowsPointList: each polyline point gets the given Z. Every segment is
        /// cast to PolyLineSegment, so any other segment type throws InvalidCastException. The
        /// figure's StartPoint is not added separately; figures from CreateGeometry repeat it as
        /// the first polyline point.
        /// </summary>
        public static List<XYZ> CreatePointList(PathFigure figure, double Z)
        {
            List<XYZ> returnXYZ = new List<XYZ>();
            foreach (PathSegment segment in figure.Segments)
            {
                foreach (Point point in ((PolyLineSegment)segment).Points)
                {
                    returnXYZ.Add(new XYZ(point.X, point.Y, Z));
                }
            }

            return returnXYZ;
        }

        /// <summary>
        /// Starts with the last segment as predecessor of the first, so the corner between the
        /// final and first segment is produced too. Any exception, including Last() on an empty
        /// loop, ends the walk and returns the points gathered so far.
        /// </summary>
        private static IList<XYZ> GetPointsForAreaType(IList<BoundarySegment> boundarySegmentArray, XmlAreaType type, bool outer, Fi2Room fi2Room, Document doc)
        {
            List<XYZ> lstPoints = new List<XYZ>();
            try
            {
                BoundarySegment prevSegment = boundarySegmentArray.Last();
                foreach (BoundarySegment currSegment in boundarySegmentArray)
                {
                    lstPoints.AddRange(GetDisplacedCoordinates(prevSegment, currSegment, type, outer, fi2Room, doc));
                    prevSegment = currSegment;
                }
            }
            catch
            {
            }
            return lstPoints;
        }

        /// <summary>
        /// Keeps the first point, then drops every point closer than MINIMUM_LINE_LENGTH_FEET to
        /// the last kept one; the first point is visited again but skipped at distance zero. The
        /// final point is not compared with the first. An empty or null list makes First() throw
        /// and the method return null.
        /// </summary>
        private static List<XYZ> EliminateDuplicatePoints(List<XYZ> lstPoints)
        {
            try
            {
                List<XYZ> returnLst = new List<XYZ>();
                XYZ prevPoint = lstPoints.First();
                returnLst.Add(prevPoint);
                foreach (XYZ currPoint in lstPoints)
                {
                    if ((prevPoint - currPoint).GetLength() < MINIMUM_LINE_LENGTH_FEET) continue;
                    returnLst.Add(currPoint);
                    prevPoint = currPoint;
                }

                return returnLst;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Produces the corner points for currSegment, with prevSegment fixing the corner at its
        /// start. A segment with InvalidElementId, such as a room separation line, keeps offset
        /// zero. CreateInnerBoundarySegmentList is rebuilt on every call. Any error returns an
        /// empty list.
        /// </summary>
        private static IList<XYZ> GetDisplacedCoordinates(BoundarySegment prevSegment, BoundarySegment currSegment, XmlAreaType areaType, bool outer, Fi2Room fi2Room, Document _doc)
        {
            List<XYZ> displacedPoints = new List<XYZ>();
            Element prevElem = null;
            Element currElem = null;
            try
            {
                IList<BoundarySegment> innerlist = CreateInnerBoundarySegmentList(fi2Room, _doc);
                Curve prevCurve = prevSegment.GetCurve();
                Curve currCurve = currSegment.GetCurve();

                // Membership decides whether a segment counts as internal, which changes the
                // offset for BRA and BTA.
                bool prevIntern = innerlist.Contains(prevSegment);
                bool currIntern = innerlist.Contains(currSegment);

                double prevDisplacement = 0;
                double currDisplacement = 0;

                if (prevSegment.ElementId != ElementId.InvalidElementId)
                {
                    // For a link instance the real element is fetched from the linked document via
                    // LinkElementId, and that element decides the width.
                    if (_doc.GetElement(prevSegment.ElementId).GetType() == typeof(RevitLinkInstance))
                    {
                        //wall in link
                        prevElem = (_doc.GetElement(prevSegment.ElementId) as RevitLinkInstance).GetLinkDocument().GetElement(prevSegment.LinkElementId);
                    }
                    else
                    {
                        prevElem = _doc.GetElement(prevSegment.ElementId);
                    }

                    prevDisplacement = CalculateDisplacement(areaType, prevIntern, prevElem, prevCurve); //displacement of boundary segment
                }

                if (currSegment.ElementId != ElementId.InvalidElementId)
                {
                    if (_doc.GetElement(currSegment.ElementId).GetType() == typeof(RevitLinkInstance))
                    {
                        //wall in link
                        currElem = (_doc.GetElement(currSegment.ElementId) as RevitLinkInstance).GetLinkDocument().GetElement(currSegment.LinkElementId);
                    }
                    else currElem = _doc.GetElement(currSegment.ElementId);

                    currDisplacement = CalculateDisplacement(areaType, currIntern, currElem, currCurve);
                }

                IList<XYZ> prevCurveList = prevCurve.Tessellate(); //get 3d points of the curve element
                IList<XYZ> currCurveList = currCurve.Tessellate();

                // For a straight previous segment, whose tessellation is its two endpoints, this
                // is its start point; it fixes the direction of the incoming edge at the shared
                // corner.
                XYZ prevPoint = prevCurveList.ElementAt(prevCurveList.Count - 2); //last ext point of the previous boundary segment 
                displacedPoints.AddRange(GetDisplacedCurvePoints(prevPoint, prevDisplacement, currCurveList, currDisplacement));
            }
            catch
            {
            }

            return displacedPoints;
        }

        /// <summary>
        /// Walls count as internal when their type's FUNCTION_PARAM is set and not 1, which is
        /// Exterior in Revit's WallFunction enumeration; model lines always count as internal. In
        /// linked documents, DirectShapes and family instances are internal when a Yes/No parameter
        /// IsExternal(Pset_WallCommon) or IsExternal exists and is not 1. Elements lacking a
        /// deciding parameter stay external, and segments without an element are skipped.
        /// </summary>
        private static IList<BoundarySegment> CreateInnerBoundarySegmentList(Fi2Room fi2Room, Document _doc)
        {
            IList<IList<BoundarySegment>> blist = fi2Room.BoundarySegments;
            IList<BoundarySegment> innerSegList = new List<BoundarySegment>();

            foreach (IList<BoundarySegment> list in blist)
            {
                foreach (BoundarySegment segment in list)
                {
                    if (innerSegList.Contains(segment)) continue;
                    if (segment.ElementId == ElementId.InvalidElementId) continue; //special segment:  room separation line

                    bool intern = false;

                    if (_doc.GetElement(segment.ElementId) is RevitLinkInstance)
                    {
                        //wall in link
                        Document linkDoc = (_doc.GetElement(segment.ElementId) as RevitLinkInstance).GetLinkDocument();
                        Element elemTmp = linkDoc.GetElement(segment.LinkElementId);

                        Wall w = linkDoc.GetElement(segment.LinkElementId) as Wall;
                        if (w == null)
                        {
                            intern = (elemTmp is ModelLine);
                        }

                        if (elemTmp is Wall)
                        {
                            ElementId typeId = elemTmp.GetTypeId();
                            // The function parameter is read from the wall type, not the instance.
                            Parameter structOption = (linkDoc.GetElement(typeId) as ElementType).get_Parameter(BuiltInParameter.FUNCTION_PARAM);
                            if (structOption != null && structOption.HasValue)
                            {
                                intern = (structOption.AsInteger() != 1);
                            }
                        }
                        else if (elemTmp is DirectShape)
                        {
                            Parameter structOption = elemTmp.LookupParameter("IsExternal(Pset_WallCommon)");
                            // Requiring the Yes/No data type ignores a same-named parameter of
                            // another type.
                            if (structOption != null
                                && structOption.Definition.GetDataType() == SpecTypeId.Boolean.YesNo)
                            {
                                intern = (structOption.AsInteger() != 1);
                            }
                        }
                        else if (elemTmp is FamilyInstance)
                        {
                            ElementId typeId = elemTmp.GetTypeId();
                            Parameter structOption = elemTmp.LookupParameter("IsExternal");
                            if (structOption != null
                                && structOption.Definition.GetDataType() == SpecTypeId.Boolean.YesNo)
                            {
                                intern = (structOption.AsInteger() != 1);
                            }
                        }
                    }
                    else
                    {
                        //wall in this document
                        Element elemTmp = _doc.GetElement(segment.ElementId);
                        Wall w = elemTmp as Wall;
                        if (w == null)
                        {
                            intern = (elemTmp is ModelLine);
                        }
                        else
                        {
                            ElementId typeId = elemTmp.GetTypeId();
                            Parameter structOption = (_doc.GetElement(typeId) as ElementType).get_Parameter(BuiltInParameter.FUNCTION_PARAM);
                            if (structOption != null && structOption.HasValue)
                            {
                                intern = (structOption.AsInteger() != 1);
                            }
                        }
                    }

                    // The second Contains keeps a segment seen in several loops from being added
                    // twice.
                    if (intern && !innerSegList.Contains(segment)) innerSegList.Add(segment);
                }
            }

            return innerSegList;
        }

        /// <summary>
        /// Each tessellated vertex curr becomes the crossing of the incoming edge from prev shifted
        /// by prevDisplacement and the outgoing edge toward next shifted by currDisplacement, both
        /// shifted along BasisZ × direction, which turns (x, y) into (−y, x). Example: prev (0,0),
        /// curr (10,0), next (10,10), offsets 0.5: l1 runs through (0,−0.5) along (−1,0), l2
        /// through (10.5,0) along (0,−1); they meet at (10.5,−0.5), stored as (3200.4,−152.4)
        /// millimetres.
        /// </summary>
        private static IList<XYZ> GetDisplacedCurvePoints(XYZ prevPoint, double prevDisplacement, IList<XYZ> currList, double currDisplacement)
        {
            List<XYZ> displacedPoints = new List<XYZ>();
            try
            {
                // Fewer than two points throws into the catch, returning an empty list.
                if (currList.Count < 2) throw new Exception("Not enough points in curve! (N < 2)");

                XYZ prev = prevPoint;
                XYZ curr = currList.ElementAt(0);

                foreach (XYZ next in currList.Skip(1))
                {
                    XYZ theCurve_dir_prev = (prev - curr).Normalize();
                    XYZ displacementDir_prev = (XYZ.BasisZ.CrossProduct(theCurve_dir_prev));

                    XYZ theCurve_dir = (curr - next).Normalize();
                    XYZ displacementDir = (XYZ.BasisZ.CrossProduct(theCurve_dir));

                    Line l1 = Line.CreateUnbound((prev) + (displacementDir_prev * prevDisplacement), theCurve_dir_prev);
                    Line l2 = Line.CreateUnbound((curr) + (displacementDir * currDisplacement), theCurve_dir);
                    IntersectionResultArray intersections = new IntersectionResultArray();

                    SetComparisonResult result = l1.Intersect(l2, out intersections);

                    // Overlap is the result when the unbound lines cross at one point; Disjoint
                    // means they never meet, as with parallel edges, so the shifted curr is used;
                    // any other result adds no point.
                    if (result.Equals(SetComparisonResult.Overlap))
                    {
                        XYZ resultXYZ = intersections[0].XYZPoint;
                        displacedPoints.Add(resultXYZ * 304.8);
                    }
                    else if (result.Equals(SetComparisonResult.Disjoint))
                    {
                        XYZ resultXYZ = ((curr) + (displacementDir * currDisplacement));
                        displacedPoints.Add(resultXYZ * 304.8);
                    }

                    // Only the start vertex of each edge is emitted, so n tessellation points
                    // yield at most n−1 points; the curve's end comes from the next call. After
                    // the first step the incoming edge lies on this curve, so its offset becomes
                    // currDisplacement.
                    prev = curr;
                    curr = next;

                    prevDisplacement = currDisplacement;
                }
            }
            catch
            {
            }

            return displacedPoints;
        }


        /// <summary>
        /// Returns a signed sideways offset in feet as a share of the element's width.
        /// Wall-category DirectShapes get their thickness by crossing their solid with a
        /// perpendicular line at 25%, then 50%, then 75% along the curve; other non-wall elements
        /// give 0. Example: an external wall 0.8 ft wide gives 0.4 for BTA and XLA, −0.4 for BRA
        /// and NTA, 0 for SLA; if internal, BRA and BTA give 0.
        /// </summary>
        private static double CalculateDisplacement(XmlAreaType areaType, bool intern, Element elem, Curve curve)
        {
            double elemWidth = 0;
            if (elem is Wall)
            {
                elemWidth = (elem as Wall).Width;
            }
            else if (elem is DirectShape && elem.Category.Id == new ElementId(BuiltInCategory.OST_Walls))
            {
                // Normalized evaluation, so 0.25 is a quarter of the way along the curve whatever
                // its length.
                XYZ point = curve.Evaluate(0.25, true);
                Line calcLine = GetCalculationLine(point, curve);
                Solid solid = null;

                try
                {
                    solid = (GetSolidsInElem(new Options(), elem));

                    if (solid != null)
                    {
                        elemWidth = GetIntersectionLength(calcLine, solid);
                    }
                    else
                    {
                        elemWidth = 0; ;
                    }
                }
                catch
                {
                    elemWidth = 0;
                }

                // −1 means the cross line missed the solid; an exception or a null solid leaves 0
                // instead, which skips these retries.
                if (elemWidth == -1)
                {
                    point = curve.Evaluate(0.5, true);

                    calcLine = GetCalculationLine(point, curve);

                    elemWidth = GetIntersectionLength(calcLine, solid);
                }

                if (elemWidth == -1)
                {
                    point = curve.Evaluate(0.75, true);

                    calcLine = GetCalculationLine(point, curve);

                    elemWidth = GetIntersectionLength(calcLine, solid);
                }

                if (elemWidth == -1)
                {
                    elemWidth = 0;
                }
            }
            else return 0d;

            switch (areaType)
            {
                case XmlAreaType.BRA:
                    return elemWidth * ((intern) ? 0 : -0.5);
                case XmlAreaType.BTA:
                    return elemWidth * ((intern) ? 0 : 0.5);
                case XmlAreaType.NTA:
                    return elemWidth * -0.5;
                case XmlAreaType.XLA:
                    return elemWidth * 0.5;
                case XmlAreaType.SLA:
                    return elemWidth * 0;
            }

            return 0;
        }

        /// <summary>
        /// Returns null when the element yields no geometry or no solid of nonzero volume,
        /// otherwise all its solids united into one.
        /// </summary>
        public static Solid GetSolidsInElem(Options geoOptCompRef, Element elem)
        {
            List<Solid> solidList = new List<Solid>();
            GeometryElement geomElem = elem.get_Geometry(geoOptCompRef);
            if (geomElem != null)
            {
                solidList = GetElementSolids(geomElem); //get solid from Element
            }

            if (solidList.Count == 0)
            {
                return null;
            }

            return UniteSolids(solidList);
        }

        /// <summary>
        /// Expands one level of geometry instances, reading their symbol geometry through the
        /// instance transform so solids land in model position. Null and near-zero-volume solids
        /// are dropped.
        /// </summary>
        public static List<Solid> GetElementSolids(GeometryElement geomElem)
        {
            List<Solid> solids = new List<Solid>();

            foreach (GeometryObject currSolid in geomElem)
            {
                GeometryInstance currInstance = currSolid as GeometryInstance;

                geomElem = geomElem.GetTransformed(Transform.Identity);
                if (null != currInstance)
                {
                    foreach (GeometryObject currSolid_inst in currInstance.GetSymbolGeometry(currInstance.Transform))
                    {
                        Solid solidTmp = currSolid_inst as Solid;
                        if (solidTmp == null || IsZero(solidTmp.Volume))
                        {
                            continue;
                        }

                        if (solidTmp != null)
                        {
                            solids.Add(solidTmp);
                        }
                    }
                    continue;
                }

                Solid solid = currSolid as Solid;
                if (solid == null || IsZero(solid.Volume))
                {
                    continue;
                }

                solids.Add(solid);
            }

            return solids;
        }

        /// <summary>
        /// True when |a| is below 1e-9.
        /// </summary>
        public static bool IsZero(double a)
        {
            return _eps > Math.Abs(a);
        }

        /// <summary>
        /// One solid is returned as is; otherwise the first two are united into a new solid and
        /// each further one is merged into it in place. An empty list throws, which GetSolidsInElem
        /// avoids by returning null first.
        /// </summary>
        public static Solid UniteSolids(List<Solid> solidsToMerge)
        {
            if (solidsToMerge.Count == 1)
            {
                return (solidsToMerge[0]);
            }

            Solid tmpSolid = BooleanOperation_Union(solidsToMerge[0], solidsToMerge[1]);

            if (solidsToMerge.Count > 2)
            {
                for (int iter = 2; iter < solidsToMerge.Count; iter++)
                {
                    BooleanOperation_Union(ref tmpSolid, solidsToMerge[iter]);
                }
            }

            return (tmpSolid);
        }
        /// <summary>
        /// Returns a new solid and leaves both inputs unchanged.
        /// </summary>
        private static Solid BooleanOperation_Union(Solid solid1, Solid solid2)
        {
            return BooleanOperationsUtils.ExecuteBooleanOperation(solid1, solid2, BooleanOperationsType.Union);
        }
        /// <summary>
        /// Merges solid2 into solid1 in place instead of creating a new result.
        /// </summary>
        private static void BooleanOperation_Union(ref Solid solid1, Solid solid2)
        {
            BooleanOperationsUtils.ExecuteBooleanOperationModifyingOriginalSolid(solid1, solid2, BooleanOperationsType.Union);
        }


        /// <summary>
        /// Builds a line through point perpendicular in plan to the chord between the curve's
        /// endpoints. The 2 ft line is extended 100 times its vector at each end, so it runs from
        /// 200 ft before point to 202 ft beyond, 402 ft in all.
        /// </summary>
        private static Line GetCalculationLine(XYZ point, Curve curve)
        {
            XYZ p1 = curve.GetEndPoint(0);
            XYZ p2 = curve.GetEndPoint(1);
            XYZ direction = (p2.Subtract(p1)).Normalize();

            direction = PerpendicularClockwise(direction);

            return ExtendedLine(Line.CreateBound(point, point + direction * 2), 100);
        }

        /// <summary>
        /// Maps (x, y, z) to (−y, x, z), e.g. (1,0,0) to (0,1,0); Z is kept.
        /// </summary>
        public static XYZ PerpendicularClockwise(XYZ vector) => new XYZ(-vector.Y, vector.X, vector.Z);

        /// <summary>
        /// Moves both ends out by factor times the line's vector, so the length becomes (1 +
        /// 2·factor) times the original.
        /// </summary>
        private static Line ExtendedLine(Line line, double factor)
        {
            XYZ pA = line.GetEndPoint(0);
            XYZ pE = line.GetEndPoint(1);
            XYZ v = (pE - pA) * factor;
            return Line.CreateBound(pA - v, pE + v);
        }

        /// <summary>
        /// Returns the length of the first part of the curve inside the solid, used as the wall
        /// thickness; 0 for a null solid and −1 when the curve misses it, which
        /// CalculateDisplacement reads as a miss. If the curve passes through in several pieces,
        /// only the first counts.
        /// </summary>
        private static double GetIntersectionLength(Curve curveServElem, Solid solid)
        {
            if (solid == null)
            {
                return 0;
            }
            SolidCurveIntersectionOptions intersectionOption = new SolidCurveIntersectionOptions();
            intersectionOption.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside;
            SolidCurveIntersection curveIntersection = solid.IntersectWithCurve(curveServElem, intersectionOption);

            if (curveIntersection == null || curveIntersection.Count() == 0)
            {
                return -1;
            }
            return curveIntersection.First().Length;
        }
        /// <summary>
        /// Selects the offset rule in CalculateDisplacement; XLA and SLA carry explicit values 9
        /// and 10, so numeric values skip 3 to 8.
        /// </summary>
        public enum XmlAreaType
        {
            BRA,
            BTA,
            NTA,
            XLA = 9,
            SLA = 10,
        }
        #endregion Methods
    }
}
