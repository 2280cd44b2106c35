// Stand-in for the host's DSCGEOMCOMLib type library: AugPolygon3d, a closed planar polygon of
// straight edges (the last vertex joins the first). `new AugPolygon3d()` creates an
// AugPolygon3dClass (CoClass); it also serves AstSTEELAUTOMATIONLib.IAugPolygon3d.
// Area and section properties are exact polygon integrals; Subtract and SeparateByPolyline hand
// the polygon clipping to the Clipper2 package, in the polygon's plane.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
using Clipper2Lib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("9ACEEB33-6B21-48B2-97D3-37E5E0DBDB54"), CoClass(typeof(AugPolygon3dClass))]
    public partial interface AugPolygon3d : IAugPolygon3d
    {
    }

    public partial class AugPolygon3dClass : AugPolygon3d
    {
        internal readonly List<Point3dClass> vertices = new List<Point3dClass>();

        public void AppendVertex(IPoint3d vertex)
        {
            var copy = new Point3dClass();
            copy.setFrom(vertex);
            vertices.Add(copy);
        }

        // Only straight edges are held: no caller passes an arc centre.
        public void AppendNewVertex(IPoint3d vertex, object arcCenter, bool clockwise)
        {
            if (arcCenter != null)
                throw new NotSupportedException("Arc edges are not available in this polygon.");
            AppendVertex(vertex);
        }

        // Properties are computed from the vertices on each call; with removeDuplicates, vertices
        // that repeat their predecessor (or the first vertex, at the end) are dropped.
        public void Reinitialize(bool removeDuplicates)
        {
            if (!removeDuplicates)
                return;
            for (int i = vertices.Count - 1; i > 0; i--)
                if (vertices[i].DistanceTo(vertices[i - 1]) <= Geom.LengthTolerance)
                    vertices.RemoveAt(i);
            if (vertices.Count > 1 && vertices[vertices.Count - 1].DistanceTo(vertices[0]) <= Geom.LengthTolerance)
                vertices.RemoveAt(vertices.Count - 1);
        }

        public Point3dArray Vertices
        {
            get
            {
                var result = new Point3dArrayClass();
                foreach (Point3dClass v in vertices)
                    result.Add(v);
                return result;
            }
        }

        public Extents Extents
        {
            get
            {
                var result = new ExtentsClass();
                foreach (Point3dClass v in vertices)
                    result.Add(v);
                return result;
            }
        }

        public double Area
        {
            get { return Geom.Length(NewellNormal()) / 2; }
        }

        public double Perimeter
        {
            get
            {
                double sum = 0.0;
                for (int i = 0; i < vertices.Count; i++)
                    sum += vertices[i].DistanceTo(vertices[(i + 1) % vertices.Count]);
                return sum;
            }
        }

        // Valid: at least three distinct vertices, an area, and no two edges crossing each other.
        public ePolyValidity Validity
        {
            get
            {
                var frame = new Frame(this);
                List<double[]> p = frame.Flat(vertices);
                if (p.Count < 3 || Area <= Geom.LengthTolerance * Geom.LengthTolerance)
                    return ePolyValidity.ePV_Invalid;
                int n = p.Count;
                for (int i = 0; i < n; i++)
                    for (int j = i + 2; j < n; j++)
                    {
                        if (i == 0 && j == n - 1)
                            continue;
                        if (Cross(p[i], p[(i + 1) % n], p[j], p[(j + 1) % n]))
                            return ePolyValidity.ePV_Invalid;
                    }
                return ePolyValidity.ePV_Valid;
            }
        }

        // The unit normal; counterclockwise vertices seen from its tip.
        public Vector3d Normal()
        {
            return Geom.Vector(Geom.Unit(NewellNormal()));
        }

        // Second moments of area about axes through the centroid, parallel to the model X and Y axes
        // for a polygon in a plane parallel to XY (else to the plane axes of Frame): ix = ∫(y-yc)² dA,
        // iy = ∫(x-xc)² dA, ixy = ∫(x-xc)(y-yc) dA. Vertex order does not matter.
        public void GetMomentsOfInertia(out double ix, out double iy, out double ixy, out Point3d centroid)
        {
            var frame = new Frame(this);
            List<double[]> p = frame.Flat(vertices);
            ix = iy = ixy = 0.0;
            centroid = new Point3dClass();
            if (p.Count < 3)
                return;
            // Integrals over the edges (Green's theorem), relative to the first vertex.
            double x0 = p[0][0], y0 = p[0][1];
            double a = 0, sx = 0, sy = 0, sxx = 0, syy = 0, sxy = 0;
            for (int i = 0; i < p.Count; i++)
            {
                double xa = p[i][0] - x0, ya = p[i][1] - y0;
                double xb = p[(i + 1) % p.Count][0] - x0, yb = p[(i + 1) % p.Count][1] - y0;
                double c = xa * yb - xb * ya;
                a += c;
                sx += (xa + xb) * c;
                sy += (ya + yb) * c;
                sxx += (xa * xa + xa * xb + xb * xb) * c;
                syy += (ya * ya + ya * yb + yb * yb) * c;
                sxy += (xa * yb + 2 * xa * ya + 2 * xb * yb + xb * ya) * c;
            }
            a /= 2;
            if (a == 0.0)
                return;
            double cx = sx / (6 * a), cy = sy / (6 * a);
            double sign = Math.Sign(a);
            a = Math.Abs(a);
            ix = sign * syy / 12 - a * cy * cy;
            iy = sign * sxx / 12 - a * cx * cx;
            ixy = sign * sxy / 24 - a * cx * cy;
            centroid = Geom.Point(frame.Back(cx + x0, cy + y0));
        }

        // This polygon less the other one (taken into this polygon's plane), as the pieces left over,
        // largest first.
        public AugPolygonsArray Subtract(IAugPolygon3d polygon, double tolerance)
        {
            var frame = new Frame(this);
            PathsD subject = new PathsD { Path(frame.Flat(vertices)) };
            PathsD clip = new PathsD { Path(frame.Flat(((AugPolygon3dClass)polygon).vertices)) };
            int precision = Precision(tolerance);
            return Pieces(frame, new[] { Clipper.Difference(subject, clip, FillRule.NonZero, precision) });
        }

        // The pieces into which the polyline (taken into this polygon's plane, its end segments
        // prolonged without end) cuts the polygon: first those on its left, then those on its right.
        public AugPolygonsArray SeparateByPolyline(AugPolyline3d polyline, double tolerance)
        {
            var frame = new Frame(this);
            List<double[]> flat = frame.Flat(vertices);
            List<double[]> line = ((AugPolyline3dClass)polyline).vertices.Select(v => frame.Flat(v)).ToList();
            PathsD subject = new PathsD { Path(flat) };
            int precision = Precision(tolerance);
            if (line.Count < 2)
                return Pieces(frame, new[] { subject });
            // The region left of the polyline: the polyline, prolonged far past the polygon at both
            // ends, closed by two points far off to its left.
            double reach = 1.0;
            foreach (double[] q in flat.Concat(line))
                reach = Math.Max(reach, Math.Abs(q[0]) + Math.Abs(q[1]));
            reach *= 10;
            int last = line.Count - 1;
            double[] d0 = Unit2(line[1][0] - line[0][0], line[1][1] - line[0][1]);
            double[] d1 = Unit2(line[last][0] - line[last - 1][0], line[last][1] - line[last - 1][1]);
            var left = new PathD();
            left.Add(new PointD(line[0][0] - d0[0] * reach, line[0][1] - d0[1] * reach));
            for (int i = 1; i < last; i++)
                left.Add(new PointD(line[i][0], line[i][1]));
            var end = new PointD(line[last][0] + d1[0] * reach, line[last][1] + d1[1] * reach);
            left.Add(end);
            left.Add(new PointD(end.x - d1[1] * reach, end.y + d1[0] * reach));
            left.Add(new PointD(left[0].x - d0[1] * reach, left[0].y + d0[0] * reach));
            PathsD leftRegion = new PathsD { left };
            return Pieces(frame, new[]
            {
                Clipper.Intersect(subject, leftRegion, FillRule.NonZero, precision),
                Clipper.Difference(subject, leftRegion, FillRule.NonZero, precision),
            });
        }

        // The points where the polygon's edges meet a line, a line segment or an arc, in edge order.
        public Point3dArray IntersectWithCurve(ICurve3d curve)
        {
            var result = new Point3dArrayClass();
            for (int i = 0; i < vertices.Count; i++)
            {
                var edge = new LineSeg3dClass();
                edge.CreateFromPoints(vertices[i], vertices[(i + 1) % vertices.Count]);
                if (edge.Length == 0.0)
                    continue;
                foreach (double[] p in edge.Intersect(curve))
                {
                    Point3dClass point = Geom.Point(p);
                    bool known = false;
                    foreach (Point3d q in result.points)
                        known |= q.DistanceTo(point) <= Geom.LengthTolerance * 1000;
                    if (!known)
                        result.Add(point);
                }
            }
            return result;
        }

        public void TransformBy(IMatrix3d matrix)
        {
            foreach (Point3dClass v in vertices)
                v.TransformBy(matrix);
        }

        public void orthoProject(IPlane plane)
        {
            foreach (Point3dClass v in vertices)
                v.orthoProject(plane);
        }

        public void Project(IPlane plane, IVector3d direction)
        {
            foreach (Point3dClass v in vertices)
                v.Project(plane, direction);
        }

        // Newell's normal: twice the vector area of the polygon.
        private double[] NewellNormal()
        {
            var n = new double[3];
            for (int i = 0; i < vertices.Count; i++)
            {
                Point3dClass a = vertices[i], b = vertices[(i + 1) % vertices.Count];
                n[0] += (a.y - b.y) * (a.z + b.z);
                n[1] += (a.z - b.z) * (a.x + b.x);
                n[2] += (a.x - b.x) * (a.y + b.y);
            }
            return n;
        }

        // True when segments ab and cd cross at a point inside both.
        private static bool Cross(double[] a, double[] b, double[] c, double[] d)
        {
            double d1 = Orient(c, d, a), d2 = Orient(c, d, b), d3 = Orient(a, b, c), d4 = Orient(a, b, d);
            return d1 * d2 < 0 && d3 * d4 < 0;
        }

        private static double Orient(double[] a, double[] b, double[] c)
        {
            return (b[0] - a[0]) * (c[1] - a[1]) - (b[1] - a[1]) * (c[0] - a[0]);
        }

        private static double[] Unit2(double x, double y)
        {
            double l = Math.Sqrt(x * x + y * y);
            return l > 0 ? new[] { x / l, y / l } : new[] { 1.0, 0.0 };
        }

        private static int Precision(double tolerance)
        {
            return tolerance > 0 ? Math.Max(0, Math.Min(8, (int)Math.Ceiling(-Math.Log10(tolerance)))) : 6;
        }

        private static PathD Path(List<double[]> points)
        {
            var path = new PathD();
            foreach (double[] p in points)
                path.Add(new PointD(p[0], p[1]));
            return path;
        }

        // Polygons from clipping results: each hole is joined to the outline around it by a
        // two-way bridge, which leaves area and moments unchanged. Largest pieces first per result.
        private AugPolygonsArray Pieces(Frame frame, IEnumerable<PathsD> results)
        {
            var array = new AugPolygonsArrayClass();
            bool positive = frame.SignedArea(vertices) >= 0;
            foreach (PathsD paths in results)
            {
                var outlines = paths.Where(Clipper.IsPositive).ToList();
                foreach (PathD hole in paths.Where(p => !Clipper.IsPositive(p)))
                {
                    int k = outlines.FindIndex(o => Clipper.PointInPolygon(hole[0], o) != PointInPolygonResult.IsOutside);
                    if (k >= 0)
                        outlines[k] = Bridge(outlines[k], hole);
                }
                foreach (PathD outline in outlines.OrderByDescending(o => Math.Abs(Clipper.Area(o))))
                {
                    var polygon = new AugPolygon3dClass();
                    IEnumerable<PointD> points = positive ? outline : Enumerable.Reverse(outline);
                    foreach (PointD p in points)
                        polygon.AppendVertex(Geom.Point(frame.Back(p.x, p.y)));
                    array.polygons.Add(polygon);
                }
            }
            return array;
        }

        private static PathD Bridge(PathD outline, PathD hole)
        {
            int bi = 0, bj = 0;
            double best = double.MaxValue;
            for (int i = 0; i < outline.Count; i++)
                for (int j = 0; j < hole.Count; j++)
                {
                    double dx = outline[i].x - hole[j].x, dy = outline[i].y - hole[j].y;
                    if (dx * dx + dy * dy < best)
                    {
                        best = dx * dx + dy * dy;
                        bi = i;
                        bj = j;
                    }
                }
            var result = new PathD();
            for (int i = 0; i <= bi; i++)
                result.Add(outline[i]);
            for (int j = 0; j <= hole.Count; j++)
                result.Add(hole[(bj + j) % hole.Count]);
            for (int i = bi; i < outline.Count; i++)
                result.Add(outline[i]);
            return result;
        }

        // Plane coordinates of the polygon: model x and y when the polygon lies parallel to XY,
        // else two unit axes in its plane from its first vertex.
        private sealed partial class Frame
        {
            private readonly double[] origin, u, v;

            internal Frame(AugPolygon3dClass polygon)
            {
                double[] n = Geom.Unit(polygon.NewellNormal());
                double z = polygon.vertices.Count > 0 ? polygon.vertices[0].z : 0.0;
                if (Geom.Length(n) == 0.0 || Math.Abs(n[2]) >= Math.Cos(Geom.AngleTolerance))
                {
                    origin = new[] { 0.0, 0.0, z };
                    u = new[] { 1.0, 0.0, 0.0 };
                    v = new[] { 0.0, 1.0, 0.0 };
                }
                else
                {
                    origin = Geom.Of(polygon.vertices[0]);
                    u = Geom.Perpendicular(n);
                    v = Geom.Cross(n, u);
                }
            }

            internal double[] Flat(double[] p)
            {
                double[] w = Geom.Sub(p, origin);
                return new[] { Geom.Dot(w, u), Geom.Dot(w, v) };
            }

            internal List<double[]> Flat(IEnumerable<Point3dClass> points)
            {
                return points.Select(p => Flat(Geom.Of(p))).ToList();
            }

            internal double[] Back(double a, double b)
            {
                return Geom.Add(origin, Geom.Add(Geom.Mul(u, a), Geom.Mul(v, b)));
            }

            internal double SignedArea(IEnumerable<Point3dClass> points)
            {
                List<double[]> p = Flat(points);
                double a = 0.0;
                for (int i = 0; i < p.Count; i++)
                    a += p[i][0] * p[(i + 1) % p.Count][1] - p[(i + 1) % p.Count][0] * p[i][1];
                return a / 2;
            }
        }
    }
}
