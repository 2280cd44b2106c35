// Stand-in for the host's DSCGEOMCOMLib type library: AugPolygonsArray, the polygons a polygon
// operation gives back. `new AugPolygonsArray()` creates an AugPolygonsArrayClass (CoClass).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace DSCGEOMCOMLib
{
    public partial interface IAugPolygonsArray : IEnumerable
    {
        int Count { get; }
        AugPolygon3d this[object index] { get; }
    }

    [ComImport, Guid("911C8F22-6B75-4619-9ECB-E80F847DC66B"), CoClass(typeof(AugPolygonsArrayClass))]
    public partial interface AugPolygonsArray : IAugPolygonsArray
    {
    }

    public partial class AugPolygonsArrayClass : AugPolygonsArray
    {
        internal readonly List<AugPolygon3d> polygons = new List<AugPolygon3d>();

        public int Count
        {
            get { return polygons.Count; }
        }

        public AugPolygon3d this[object index]
        {
            get { return polygons[Convert.ToInt32(index)]; }
        }

        public IEnumerator GetEnumerator()
        {
            return polygons.GetEnumerator();
        }
    }
}
