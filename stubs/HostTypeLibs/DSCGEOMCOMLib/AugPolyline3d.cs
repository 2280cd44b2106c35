// Stand-in for the host's DSCGEOMCOMLib type library: AugPolyline3d, an open polyline (straight
// segments). `new AugPolyline3d()` creates an AugPolyline3dClass (CoClass).
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("CF259C2A-3FCB-4F44-BE10-785F144CCB17"), CoClass(typeof(AugPolyline3dClass))]
    public partial interface AugPolyline3d
    {
        void AppendVertex(IPoint3d vertex);
    }

    public partial class AugPolyline3dClass : AugPolyline3d
    {
        internal readonly List<double[]> vertices = new List<double[]>();

        public void AppendVertex(IPoint3d vertex)
        {
            vertices.Add(Geom.Of(vertex));
        }
    }
}
