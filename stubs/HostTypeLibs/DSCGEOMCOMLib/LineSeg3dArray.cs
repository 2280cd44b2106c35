// Stand-in for the host's DSCGEOMCOMLib type library: the list of line segments behind
// AstSTEELAUTOMATIONLib.ILineSeg3dArray (e.g. a body cut by a plane). The other stand-ins fill it.
using System;
using System.Collections;
using System.Collections.Generic;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    public partial class LineSeg3dArrayClass : ILineSeg3dArray
    {
        internal readonly List<LineSeg3d> segments = new List<LineSeg3d>();

        public int Count
        {
            get { return segments.Count; }
        }

        public LineSeg3d this[object index]
        {
            get { return segments[Convert.ToInt32(index)]; }
        }

        internal void Add(IPoint3d startPoint, IPoint3d endPoint)
        {
            var segment = new LineSeg3dClass();
            segment.CreateFromPoints(startPoint, endPoint);
            segments.Add(segment);
        }

        public IEnumerator GetEnumerator()
        {
            return segments.GetEnumerator();
        }
    }
}
