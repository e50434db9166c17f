// Stand-in for Revit (RevitAPI.dll): plain geometry in feet - points, lines, arcs, loops, transforms.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public class XYZ
    {
        public static XYZ Zero { get; } = new XYZ(0, 0, 0);
        public static XYZ BasisX { get; } = new XYZ(1, 0, 0);
        public static XYZ BasisY { get; } = new XYZ(0, 1, 0);
        public static XYZ BasisZ { get; } = new XYZ(0, 0, 1);

        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; }
        public double Y { get; }
        public double Z { get; }

        public static XYZ operator +(XYZ a, XYZ b) => new XYZ(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        public static XYZ operator -(XYZ a, XYZ b) => new XYZ(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static XYZ operator -(XYZ a) => a.Negate();
        public static XYZ operator *(XYZ a, double f) => new XYZ(a.X * f, a.Y * f, a.Z * f);
        public static XYZ operator *(double f, XYZ a) => a * f;
        public static XYZ operator /(XYZ a, double f) => new XYZ(a.X / f, a.Y / f, a.Z / f);

        public XYZ Subtract(XYZ other) => this - other;
        public XYZ Negate() => new XYZ(-X, -Y, -Z);
        public double GetLength() => Math.Sqrt(DotProduct(this));
        public XYZ Normalize() => this / GetLength();
        public double DistanceTo(XYZ other) => (this - other).GetLength();
        /// <summary>
        /// DotProduct is internal here, while Revit's XYZ.DotProduct is public.
        /// </summary>
        internal double DotProduct(XYZ o) => X * o.X + Y * o.Y + Z * o.Z;
        public XYZ CrossProduct(XYZ o) => new XYZ(Y * o.Z - Z * o.Y, Z * o.X - X * o.Z, X * o.Y - Y * o.X);
        public bool IsAlmostEqualTo(XYZ other) => DistanceTo(other) < 1e-9;
    }

    public class UV
    {
        public UV(double u, double v) { U = u; V = v; }

        public double U { get; }
        public double V { get; }
    }

    public abstract class GeometryObject { }

    public abstract class Curve : GeometryObject
    {
        public abstract double Length { get; }
        public abstract XYZ GetEndPoint(int index);
        public abstract XYZ Evaluate(double parameter, bool normalized);
        public abstract IList<XYZ> Tessellate();
        public abstract Curve CreateReversed();

        /// <summary>
        /// The offset goes along the curve direction crossed with referenceVector, so a
        /// counter-clockwise arc about +Z grows by a positive distance.
        /// </summary>
        public abstract Curve CreateOffset(double distance, XYZ referenceVector);

        public SetComparisonResult Intersect(Curve curve, out IntersectionResultArray resultArray)
        {
            resultArray = new IntersectionResultArray();
            if (!(this is Line a && curve is Line b))
            {
                throw new NotSupportedException("The stand-in intersects lines only.");
            }
            XYZ w = a.Origin - b.Origin, n = a.Direction.CrossProduct(b.Direction);
            if (n.GetLength() < 1e-9)
            {
                // Any two collinear lines give Equal, even bound ones whose spans do not meet,
                // while Revit tells apart lines that are disjoint from lines that partly overlap.
                return w.CrossProduct(a.Direction).GetLength() < 1e-9 ? SetComparisonResult.Equal : SetComparisonResult.Disjoint;
            }
            // Closest points of the two carrier lines; they meet where those points coincide.
            double s = b.Direction.CrossProduct(w).DotProduct(n) / n.DotProduct(n);
            double t = a.Direction.CrossProduct(w).DotProduct(n) / n.DotProduct(n);
            XYZ p = a.Origin + a.Direction * s;
            if (p.DistanceTo(b.Origin + b.Direction * t) > 1e-9 || !a.Contains(s) || !b.Contains(t))
            {
                return SetComparisonResult.Disjoint;
            }
            resultArray.Add(new IntersectionResult(p));
            return SetComparisonResult.Overlap;
        }
    }

    public class Line : Curve
    {
        Line(XYZ origin, XYZ direction, double length) { Origin = origin; Direction = direction; length_ = length; }

        readonly double length_;

        /// <summary>
        /// Coincident endpoints give a zero length and a NaN direction here, while Revit throws
        /// when the points are too close to form a line.
        /// </summary>
        public static Line CreateBound(XYZ endpoint1, XYZ endpoint2) =>
            new Line(endpoint1, (endpoint2 - endpoint1).Normalize(), endpoint1.DistanceTo(endpoint2));

        public static Line CreateUnbound(XYZ origin, XYZ direction) => new Line(origin, direction.Normalize(), double.PositiveInfinity);

        /// <summary>
        /// Origin is internal here, while Revit's Line.Origin is public.
        /// </summary>
        internal XYZ Origin { get; }
        public XYZ Direction { get; }
        bool IsBound => !double.IsInfinity(length_);
        public override double Length => length_;

        internal bool Contains(double distance) => !IsBound || (distance > -1e-9 && distance < length_ + 1e-9);

        public override XYZ GetEndPoint(int index)
        {
            if (!IsBound) throw new Exceptions.InvalidOperationException("An unbound line has no end points.");
            return index == 0 ? Origin : Origin + Direction * length_;
        }

        public override XYZ Evaluate(double parameter, bool normalized) => Origin + Direction * (normalized ? parameter * length_ : parameter);
        public override IList<XYZ> Tessellate() => new List<XYZ> { GetEndPoint(0), GetEndPoint(1) };
        public override Curve CreateReversed() => CreateBound(GetEndPoint(1), GetEndPoint(0));

        public override Curve CreateOffset(double distance, XYZ referenceVector)
        {
            XYZ shift = Direction.CrossProduct(referenceVector).Normalize() * distance;
            return IsBound ? CreateBound(GetEndPoint(0) + shift, GetEndPoint(1) + shift) : CreateUnbound(Origin + shift, Direction);
        }
    }

    public class Arc : Curve
    {
        Arc(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis)
        {
            Center = center; Radius = radius; start = startAngle; end = endAngle; XDirection = xAxis.Normalize(); YDirection = yAxis.Normalize();
        }

        readonly double start, end;

        public static Arc Create(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis) =>
            new Arc(center, radius, startAngle, endAngle, xAxis, yAxis);

        /// <summary>
        /// The arc from end0 to end1 through pointOnArc.
        /// </summary>
        internal static Arc Create(XYZ end0, XYZ end1, XYZ pointOnArc)
        {
            // This overload is internal here, while Revit's Arc.Create from two ends and a point
            // on the arc is public, and three collinear points divide by zero here instead of
            // throwing as in Revit.
            XYZ a = pointOnArc - end0, b = end1 - end0, axb = a.CrossProduct(b);
            XYZ center = end0 + (b * a.DotProduct(a) - a * b.DotProduct(b)).CrossProduct(axb) / (2 * axb.DotProduct(axb));
            XYZ normal = axb.Normalize(), x = (end0 - center).Normalize(), y = normal.CrossProduct(x);
            XYZ e = end1 - center;
            double angle = Math.Atan2(e.DotProduct(y), e.DotProduct(x));
            return new Arc(center, end0.DistanceTo(center), 0, angle <= 0 ? angle + 2 * Math.PI : angle, x, y);
        }

        /// <summary>
        /// Center, Radius and the axes are private here, while Revit exposes them as public Arc
        /// properties.
        /// </summary>
        XYZ Center { get; }
        double Radius { get; }
        XYZ XDirection { get; }
        XYZ YDirection { get; }
        XYZ Normal => XDirection.CrossProduct(YDirection);
        public override double Length => Radius * (end - start);

        XYZ At(double angle) => Center + (XDirection * Math.Cos(angle) + YDirection * Math.Sin(angle)) * Radius;

        public override XYZ GetEndPoint(int index) => At(index == 0 ? start : end);
        public override XYZ Evaluate(double parameter, bool normalized) => At(normalized ? start + parameter * (end - start) : parameter);

        /// <summary>
        /// One point per degree of sweep, ends included.
        /// </summary>
        public override IList<XYZ> Tessellate()
        {
            int n = Math.Max(2, (int)Math.Ceiling((end - start) * 180 / Math.PI));
            return Enumerable.Range(0, n + 1).Select(i => At(start + (end - start) * i / n)).ToList();
        }

        public override Curve CreateReversed() => new Arc(Center, Radius, -end, -start, XDirection, YDirection.Negate());

        public override Curve CreateOffset(double distance, XYZ referenceVector)
        {
            double grow = Normal.DotProduct(referenceVector) >= 0 ? distance : -distance;
            return new Arc(Center, Radius + grow, start, end, XDirection, YDirection);
        }
    }

    public class IntersectionResult
    {
        internal IntersectionResult(XYZ point) { XYZPoint = point; }

        public XYZ XYZPoint { get; }
    }

    public class IntersectionResultArray
    {
        readonly List<IntersectionResult> results = new List<IntersectionResult>();

        internal void Add(IntersectionResult result) => results.Add(result);
        public IntersectionResult this[int index] => results[index];
    }

    public enum SetComparisonResult { Disjoint, Overlap, Equal }

    public class CurveLoop : IEnumerable<Curve>
    {
        readonly List<Curve> curves = new List<Curve>();

        /// <summary>
        /// Ends closer than this count as joined.
        /// </summary>
        internal const double Tolerance = 1e-6;

        public static CurveLoop Create(IList<Curve> curves)
        {
            var loop = new CurveLoop();
            foreach (Curve curve in curves) loop.Append(curve);
            return loop;
        }

        public void Append(Curve curve)
        {
            if (curves.Count > 0 && curves.Last().GetEndPoint(1).DistanceTo(curve.GetEndPoint(0)) > Tolerance)
            {
                throw new Exceptions.ArgumentException("The curve does not start where the loop ends.");
            }
            curves.Add(curve);
        }

        public bool IsOpen() => curves.Count == 0 || curves.Last().GetEndPoint(1).DistanceTo(curves[0].GetEndPoint(0)) > Tolerance;

        /// <summary>
        /// Shoelace area in the XY plane, positive when counter-clockwise.
        /// </summary>
        internal double SignedArea()
        {
            var points = curves.SelectMany(c => c.Tessellate().Skip(1)).ToList();
            double area = 0;
            for (int i = 0; i < points.Count; i++)
            {
                XYZ p = points[i], q = points[(i + 1) % points.Count];
                area += p.X * q.Y - q.X * p.Y;
            }
            return area / 2;
        }

        /// <summary>
        /// The largest loop less the others, which lie inside it as holes.
        /// </summary>
        internal static double Area(IEnumerable<CurveLoop> loops)
        {
            var areas = loops.Select(l => Math.Abs(l.SignedArea())).OrderByDescending(a => a).ToList();
            return areas.Count == 0 ? 0 : areas[0] - areas.Skip(1).Sum();
        }

        public IEnumerator<Curve> GetEnumerator() => curves.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Transform
    {
        Transform(XYZ origin, XYZ x, XYZ y, XYZ z) { Origin = origin; BasisX = x; BasisY = y; BasisZ = z; }

        public static Transform Identity => new Transform(XYZ.Zero, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ);

        public static Transform CreateTranslation(XYZ vector) => new Transform(vector, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ);

        /// <summary>
        /// Turns counter-clockwise about axis by angle (radians), around point.
        /// </summary>
        public static Transform CreateRotationAtPoint(XYZ axis, double angle, XYZ point)
        {
            XYZ k = axis.Normalize();
            XYZ Turn(XYZ v) => v * Math.Cos(angle) + k.CrossProduct(v) * Math.Sin(angle) + k * (k.DotProduct(v) * (1 - Math.Cos(angle)));
            return new Transform(point - Turn(point), Turn(XYZ.BasisX), Turn(XYZ.BasisY), Turn(XYZ.BasisZ));
        }

        /// <summary>
        /// Origin and the bases are internal and read-only here, and OfVector is private, while
        /// Revit's Transform exposes all of them publicly and lets callers set the origin and
        /// bases.
        /// </summary>
        internal XYZ Origin { get; }
        internal XYZ BasisX { get; }
        internal XYZ BasisY { get; }
        internal XYZ BasisZ { get; }

        XYZ OfVector(XYZ v) => BasisX * v.X + BasisY * v.Y + BasisZ * v.Z;
        public XYZ OfPoint(XYZ p) => Origin + OfVector(p);
    }

    public class BoundingBoxXYZ
    {
        public XYZ Min { get; set; } = XYZ.Zero;
        public XYZ Max { get; set; } = XYZ.Zero;
        /// <summary>
        /// Transform is internal here, while Revit's BoundingBoxXYZ.Transform is public.
        /// </summary>
        internal Transform Transform { get; set; } = Transform.Identity;
    }

    public class Outline
    {
        Outline() { }

        /// <summary>
        /// MinimumPoint throws here, while Revit's Outline returns its minimum point.
        /// </summary>
        public XYZ MinimumPoint => throw new NotSupportedException();
    }

    public abstract class Location { }

    public class LocationPoint : Location
    {
        internal LocationPoint(XYZ point) { Point = point; }

        public XYZ Point { get; }
    }

    public class LocationCurve : Location
    {
        internal LocationCurve(Curve curve) { Curve = curve; }

        public Curve Curve { get; }
    }

    // The stand-in's elements carry no solids or faces (Element.get_Geometry gives null), so the
    // types below only let their callers compile.

    public class Options { }

    public class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        GeometryElement() { }

        public GeometryElement GetTransformed(Transform transform) => throw new NotSupportedException();
        public IEnumerator<GeometryObject> GetEnumerator() => throw new NotSupportedException();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class GeometryInstance : GeometryObject
    {
        GeometryInstance() { }

        public Transform Transform => throw new NotSupportedException();
        public GeometryElement GetSymbolGeometry(Transform transform) => throw new NotSupportedException();
    }

    public class Solid : GeometryObject
    {
        Solid() { }

        public double Volume => throw new NotSupportedException();
        public SolidCurveIntersection IntersectWithCurve(Curve curve, SolidCurveIntersectionOptions options) => throw new NotSupportedException();
    }

    public enum BooleanOperationsType { Union }

    public static class BooleanOperationsUtils
    {
        public static Solid ExecuteBooleanOperation(Solid solid0, Solid solid1, BooleanOperationsType type) => throw new NotSupportedException();
        public static void ExecuteBooleanOperationModifyingOriginalSolid(Solid solid0, Solid solid1, BooleanOperationsType type) => throw new NotSupportedException();
    }

    public enum SolidCurveIntersectionMode { CurveSegmentsInside }

    public class SolidCurveIntersectionOptions
    {
        public SolidCurveIntersectionMode ResultType { get; set; }
    }

    public class SolidCurveIntersection : IEnumerable<Curve>
    {
        SolidCurveIntersection() { }

        public IEnumerator<Curve> GetEnumerator() => throw new NotSupportedException();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Face : GeometryObject
    {
        internal Face() { }
    }

    public class PlanarFace : Face
    {
        PlanarFace() { }

        public XYZ FaceNormal => throw new NotSupportedException();
    }

    public class FaceArray : IEnumerable<Face>
    {
        FaceArray() { }

        public IEnumerator<Face> GetEnumerator() => throw new NotSupportedException();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
