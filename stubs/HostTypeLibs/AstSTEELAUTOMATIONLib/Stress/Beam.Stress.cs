// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib), stress area's part of the
// beams: the members only the design modules call (section plane to beam system, the coordinate
// system at a point, the system line length and closest point, the bounding box). Beam axes as in
// Beam.cs: x along the beam, y across the section, z its height.
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IBeam
    {
        double SystemlineLength { get; }
        IMatrix3d getMatSysAsXY2Sys();
        CS3d getCSAtPoint(IPoint3d point);
        Point3d getClosestPointToSystemline(IPoint3d point);
        Extents BoundingBox { get; }
        void getCutMiterCS(int mode, IBeam otherBeam, ref ICS3d cutCS, ref ICS3d templateCS, ref eBeamEnd thisEnd, ref eBeamEnd otherEnd);
    }

    public partial interface StraightBeam
    {
        CS3d PhysicalCS { get; }
    }

    public partial class StraightBeamClass
    {
        public double SystemlineLength { get { return SysLength; } }

        /// <summary>The physical coordinate system at the middle of the beam.</summary>
        public CS3d PhysicalCS { get { return PhysicalCSMid; } }

        /// <summary>From the section plane (x width, y height; IProfType.getOuterAugPolygon) to the
        /// beam's own axes (x along, y width, z height), as a physical coordinate system takes them on.</summary>
        public IMatrix3d getMatSysAsXY2Sys()
        {
            double mirror = CrossSectionMirrored ? -1.0 : 1.0;
            return Matrix3dClass.FromColumns(new[] { 0.0, mirror, 0.0 }, new[] { 0.0, 0.0, 1.0 }, new[] { 1.0, 0.0, 0.0 }, new[] { 0.0, 0.0, 0.0 });
        }

        /// <summary>The physical coordinate system of the cross section through the point.</summary>
        public CS3d getCSAtPoint(IPoint3d point)
        {
            double[][] a = Axes;
            double[] origin = M.Of(PhysicalCSStart.Origin);
            double s = M.Dot(M.Sub(M.Of(point), origin), a[0]);
            return M.CS(M.Add(origin, M.Mul(a[0], s)), a[0], a[1], a[2]);
        }

        /// <summary>The point of the system line (between its ends) nearest to the point.</summary>
        public Point3d getClosestPointToSystemline(IPoint3d point)
        {
            double[] along = M.Sub(m_end, m_start);
            double length2 = M.Dot(along, along);
            double t = length2 > 0.0 ? M.Dot(M.Sub(M.Of(point), m_start), along) / length2 : 0.0;
            t = System.Math.Max(0.0, System.Math.Min(1.0, t));
            return M.Point(M.Add(m_start, M.Mul(along, t)));
        }

        public Extents BoundingBox { get { return getAstModeler().GeomExtens; } }

        /// <summary>The mitre cut between this beam and the other (getMiterCS) at the ends that meet;
        /// the template coordinate system is the same cut.</summary>
        public void getCutMiterCS(int mode, IBeam otherBeam, ref ICS3d cutCS, ref ICS3d templateCS, ref eBeamEnd thisEnd, ref eBeamEnd otherEnd)
        {
            StraightBeamClass other = (StraightBeamClass)otherBeam;
            double[] here, there;
            Closest(other, out here, out there);
            thisEnd = NearerEnd(here);
            otherEnd = other.NearerEnd(there);
            cutCS = getMiterCS(otherBeam, thisEnd);
            templateCS = getMiterCS(otherBeam, thisEnd);
        }
    }
}
