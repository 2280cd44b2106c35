// Stand-in for the host's DSCGEOMCOMLib type library: Extents, an axis-aligned box given by its
// minimum and maximum corners. `new Extents()` creates an empty ExtentsClass (CoClass).
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("4781C5AA-FB62-4C94-89D5-24B6E8526B1B"), CoClass(typeof(ExtentsClass))]
    public partial interface Extents
    {
        Point3d MinPoint { get; }
        Point3d MaxPoint { get; }
    }

    public partial class ExtentsClass : Extents
    {
        private double[] min = { double.PositiveInfinity, double.PositiveInfinity, double.PositiveInfinity };
        private double[] max = { double.NegativeInfinity, double.NegativeInfinity, double.NegativeInfinity };

        public Point3d MinPoint
        {
            get { return Geom.Point(min); }
        }

        public Point3d MaxPoint
        {
            get { return Geom.Point(max); }
        }

        // Grows the box to hold the point (for the other stand-ins, which build extents of bodies).
        internal void Add(IPoint3d point)
        {
            double[] p = Geom.Of(point);
            for (int i = 0; i < 3; i++)
            {
                min[i] = Math.Min(min[i], p[i]);
                max[i] = Math.Max(max[i], p[i]);
            }
        }
    }
}
