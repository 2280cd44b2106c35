// Stand-in for the host's DSCGEOMCOMLib type library: Point3dArray, an ordered list of points.
// Add stores a copy; the indexer hands out the stored point itself, so changing it changes the
// array. `new Point3dArray()` creates a Point3dArrayClass (CoClass).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("6B9C27F8-FDB6-43B7-825D-C9923014C1EC"), CoClass(typeof(Point3dArrayClass))]
    public partial interface Point3dArray : IPoint3dArray
    {
    }

    public partial class Point3dArrayClass : Point3dArray
    {
        internal readonly List<Point3d> points = new List<Point3d>();

        public int Count
        {
            get { return points.Count; }
        }

        public Point3d this[object index]
        {
            get { return points[Convert.ToInt32(index)]; }
        }

        public void Add(IPoint3d point)
        {
            var copy = new Point3dClass();
            copy.setFrom(point);
            points.Add(copy);
        }

        public void Clear()
        {
            points.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return points.GetEnumerator();
        }
    }
}
