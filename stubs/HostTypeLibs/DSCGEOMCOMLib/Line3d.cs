// Stand-in for the host's DSCGEOMCOMLib type library: Line3d, an infinite line through a point along
// a unit direction. `new Line3d()` creates a Line3dClass (CoClass); it also serves
// AstSTEELAUTOMATIONLib.ILine3d and ICurve3d.
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("350F7BF6-540A-4593-947D-3D05889C21BD"), CoClass(typeof(Line3dClass))]
    public partial interface Line3d : ILine3d
    {
    }

    public partial class Line3dClass : Line3d
    {
        protected double[] origin = { 0.0, 0.0, 0.0 };
        protected double[] direction = { 1.0, 0.0, 0.0 };

        public IPoint3d Origin
        {
            get { return Geom.Point(origin); }
        }

        public IVector3d Direction
        {
            get { return Geom.Vector(direction); }
        }

        public virtual void CreateFromVectorAndPoint(IPoint3d point, IVector3d direction)
        {
            origin = Geom.Of(point);
            this.direction = Geom.Unit(Geom.Of(direction));
        }

        public virtual void CreateFromPoints(IPoint3d point1, IPoint3d point2)
        {
            origin = Geom.Of(point1);
            direction = Geom.Unit(Geom.Sub(Geom.Of(point2), origin));
        }

        // Bounds of the line parameter (distance from the origin along the direction).
        internal virtual double MinParameter { get { return double.NegativeInfinity; } }
        internal virtual double MaxParameter { get { return double.PositiveInfinity; } }

        internal bool Contains(double t)
        {
            return t >= MinParameter - Geom.LengthTolerance && t <= MaxParameter + Geom.LengthTolerance;
        }

        internal double[] At(double t)
        {
            return Geom.Add(origin, Geom.Mul(direction, t));
        }

        // The points this line shares with another line or an arc.
        public Point3dArray IntersectCurve(ICurve3d curve)
        {
            var result = new Point3dArrayClass();
            foreach (double[] p in Intersect(curve))
                result.Add(Geom.Point(p));
            return result;
        }

        internal List<double[]> Intersect(ICurve3d curve)
        {
            var points = new List<double[]>();
            var line = curve as Line3dClass;
            if (line != null)
            {
                double s, t;
                if (Geom.ClosestParameters(origin, direction, line.origin, line.direction, out s, out t)
                    && Contains(s) && line.Contains(t)
                    && Geom.Length(Geom.Sub(At(s), line.At(t))) <= Geom.LengthTolerance * 1000)
                    points.Add(Geom.Mul(Geom.Add(At(s), line.At(t)), 0.5));
                return points;
            }
            var arc = curve as Arc3dClass;
            if (arc != null)
            {
                foreach (double t in arc.IntersectLineParameters(origin, direction))
                    if (Contains(t))
                        points.Add(At(t));
                return points;
            }
            throw new System.NotSupportedException("Intersection with " + curve.GetType().Name + " is not available.");
        }
    }
}
