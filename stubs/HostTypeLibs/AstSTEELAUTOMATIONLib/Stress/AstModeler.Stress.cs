// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part of the
// body modeler: where a line meets an object's body (the design modules measure heights and widths of
// members with it). The body is the box of the object (AstModeler.cs).
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstModeler
    {
        Point3dArray intersectWithLine(ILine3d line);
        ILineSeg3dArray intersectWithPlane(IPlane plane);
    }

    public partial class AstModelerClass
    {
        /// <summary>The points where the (unbounded) line enters and leaves the body, in the line's direction.</summary>
        public Point3dArray intersectWithLine(ILine3d line)
        {
            Point3dArray result = new Point3dArrayClass();
            // Corners are listed with the third box axis varying fastest: 0 origin, 1, 2, 4 the axis ends.
            List<double[]> c = new List<double[]>(m_corners);
            if (c.Count != 8)
                return result;
            double[] o = c[0], p = M.Of(line.Origin), d = M.Of(line.Direction);
            double[][] axes = { M.Sub(c[4], o), M.Sub(c[2], o), M.Sub(c[1], o) };
            const double tolerance = 1e-9;
            double tIn = double.NegativeInfinity, tOut = double.PositiveInfinity;
            foreach (double[] axis in axes)
            {
                double length2 = M.Dot(axis, axis);
                if (length2 < tolerance)
                    continue;
                double s = M.Dot(M.Sub(p, o), axis) / length2, ds = M.Dot(d, axis) / length2;
                if (Math.Abs(ds) < tolerance)
                {
                    if (s < -tolerance || s > 1.0 + tolerance)
                        return result;
                    continue;
                }
                double ta = -s / ds, tb = (1.0 - s) / ds;
                tIn = Math.Max(tIn, Math.Min(ta, tb));
                tOut = Math.Min(tOut, Math.Max(ta, tb));
            }
            if (double.IsInfinity(tIn) || tIn > tOut + tolerance)
                return result;
            result.Add(M.Point(M.Add(p, M.Mul(d, tIn))));
            if (tOut - tIn > tolerance)
                result.Add(M.Point(M.Add(p, M.Mul(d, tOut))));
            return result;
        }

        /// <summary>The outline where the plane cuts the body (or the body's face lying in the plane), as segments.</summary>
        public ILineSeg3dArray intersectWithPlane(IPlane plane)
        {
            LineSeg3dArrayClass result = new LineSeg3dArrayClass();
            List<double[]> c = new List<double[]>(m_corners);
            if (c.Count != 8)
                return result;
            double[] q = M.Of(plane.PointOnPlane), n = M.Unit(M.Of(plane.Normal));
            const double tolerance = 1e-6;
            // Box edges join corners whose indexes differ in one bit.
            List<double[]> points = new List<double[]>();
            for (int i = 0; i < 8; i++)
                for (int bit = 1; bit < 8; bit <<= 1)
                {
                    int j = i | bit;
                    if (j == i)
                        continue;
                    double di = M.Dot(M.Sub(c[i], q), n), dj = M.Dot(M.Sub(c[j], q), n);
                    if (Math.Abs(di) <= tolerance)
                        AddDistinct(points, c[i]);
                    if (Math.Abs(dj) <= tolerance)
                        AddDistinct(points, c[j]);
                    if ((di < -tolerance && dj > tolerance) || (di > tolerance && dj < -tolerance))
                        AddDistinct(points, M.Add(c[i], M.Mul(M.Sub(c[j], c[i]), di / (di - dj))));
                }
            if (points.Count < 3)
                return result;
            // Order the points around their centre in the plane.
            double[] centre = { 0.0, 0.0, 0.0 };
            foreach (double[] p in points)
                centre = M.Add(centre, M.Mul(p, 1.0 / points.Count));
            double[] u = M.Perpendicular(n), v = M.Cross(n, u);
            points.Sort((a, b) => Math.Atan2(M.Dot(M.Sub(a, centre), v), M.Dot(M.Sub(a, centre), u))
                .CompareTo(Math.Atan2(M.Dot(M.Sub(b, centre), v), M.Dot(M.Sub(b, centre), u))));
            for (int i = 0; i < points.Count; i++)
                result.Add(M.Point(points[i]), M.Point(points[(i + 1) % points.Count]));
            return result;
        }

        private static void AddDistinct(List<double[]> points, double[] p)
        {
            foreach (double[] known in points)
                if (M.Length(M.Sub(known, p)) < 1e-6)
                    return;
            points.Add(p);
        }
    }
}
