// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part of the
// plates: centre point, contour and the planes of its two faces, which the design modules call.
// Plate as in Plate.cs: a rectangle in the x-y plane of its system, thickness along z from 0.
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IPlate
    {
        Point3d CenterPoint { get; }
        AugPolygon3d getBaseContour();
        AugPolygon3d getOuterAugPolygon();
        void getUpperAndLowerPlane(ref IPlane upper, ref IPlane lower);
    }

    public partial class PlateClass
    {
        /// <summary>The middle of the plate body.</summary>
        public Point3d CenterPoint { get { return M.Point(M.Add(m_origin, M.Mul(m_axes[2], Thickness / 2.0))); } }

        /// <summary>The plate's outline on its base face, in world coordinates.</summary>
        public AugPolygon3d getBaseContour()
        {
            AugPolygon3d contour = new AugPolygon3dClass();
            foreach (double[] uv in new[] { new[] { -1.0, -1.0 }, new[] { 1.0, -1.0 }, new[] { 1.0, 1.0 }, new[] { -1.0, 1.0 } })
                contour.AppendVertex(M.Point(M.ToWorld(m_origin, m_axes, uv[0] * Length / 2.0, uv[1] * Width / 2.0, 0.0)));
            return contour;
        }

        public AugPolygon3d getOuterAugPolygon() { return getBaseContour(); }

        /// <summary>The plane of the face at z = thickness (normal +z) and of the base face (normal -z).</summary>
        public void getUpperAndLowerPlane(ref IPlane upper, ref IPlane lower)
        {
            upper = new planeClass();
            upper.CreateFromPointAndNormal(M.Point(M.Add(m_origin, M.Mul(m_axes[2], Thickness))), M.Vector(m_axes[2]));
            lower = new planeClass();
            lower.CreateFromPointAndNormal(M.Point(m_origin), M.Vector(M.Mul(m_axes[2], -1.0)));
        }
    }
}
