// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the features of a beam or
// plate — shortenings (a cut at a plane), contour notches, hole patterns — and the array getFeatures
// hands out. A hole pattern keeps its arrangement and gives the centre of each hole.
using System;
using System.Collections;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstFeaturesArray : IEnumerable
    {
        int Count { get; }
        dynamic this[object index] { get; }
    }

    public partial class AstFeaturesArrayClass : IAstFeaturesArray
    {
        readonly List<IAstObject> m_items;

        public AstFeaturesArrayClass(IEnumerable<IAstObject> items) { m_items = new List<IAstObject>(items); }
        public int Count { get { return m_items.Count; } }
        public dynamic this[object index] { get { return m_items[Convert.ToInt32(index)]; } }
        public IEnumerator GetEnumerator() { return m_items.GetEnumerator(); }
    }

    /// <summary>A feature of a beam or plate.</summary>
    public abstract partial class FeatureClass : AstObjectClass
    {
        protected FeatureClass(IAstObject owner, IRole role, eBeamEnd end)
        {
            Owner = owner;
            RoleObject = role;
            BeamEnd = end;
        }

        /// <summary>The beam or plate the feature belongs to.</summary>
        public IAstObject Owner { get; private set; }
        public eBeamEnd BeamEnd { get; set; }
    }

    public partial interface IBeamShortening : IAstObject
    {
        eBeamEnd BeamEnd { get; }
        Vector3d Normal { get; }
        CS3d cs { get; }
    }

    public partial interface BeamShortening : IBeamShortening
    {
    }

    public partial class BeamShorteningClass : FeatureClass, BeamShortening
    {
        readonly double[] m_point, m_normal;

        public BeamShorteningClass(StraightBeamClass beam, eBeamEnd end, IPlane plane) : base(beam, null, end)
        {
            m_point = M.Of(plane.PointOnPlane);
            m_normal = M.Unit(M.Of(plane.Normal));
            double[][] a = beam.Axes;
            double t = M.LinePlane(beam.StartArray, a[0], m_point, m_normal);
            if (!double.IsNaN(t))
                m_point = M.Add(beam.StartArray, M.Mul(a[0], t));
        }

        public override string KindName { get { return "BeamShortening"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kBeamShortening }; } }
        public Vector3d Normal { get { return M.Vector(m_normal); } }

        /// <summary>Origin where the beam axis meets the cut plane, z the plane normal.</summary>
        public CS3d cs
        {
            get
            {
                double[][] f = M.Frame(M.Perpendicular(m_normal), m_normal);
                return M.CS(m_point, f[0], f[1], f[2]);
            }
        }
    }

    public partial interface IBeamContourNotch : IAstObject
    {
        eBeamEnd BeamEnd { get; }
    }

    public partial interface BeamContourNotch : IBeamContourNotch
    {
    }

    public partial class BeamContourNotchClass : FeatureClass, BeamContourNotch
    {
        public BeamContourNotchClass(IAstObject owner, IRole role, eBeamEnd end, object contour, IVector3d normal)
            : base(owner, role, end)
        {
            Contour = contour;
            Normal = normal == null ? null : M.Vector(M.Of(normal));
        }

        /// <summary>The notch contour as the rule gave it (points or polygon).</summary>
        public object Contour { get; private set; }
        public Vector3d Normal { get; private set; }
        public override string KindName { get { return "BeamContourNotch"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kContourNotch }; } }
    }

    public partial interface IHole : IAstObject
    {
        void SetRectangularArrangerInfo(double distanceX, double distanceY, int countX, int countY);
        void SetCircularArrangerInfo(double radius, int count);
        void SetHoleSlotLength(double length);
        void SetHoleSlotDirection(eAxisDirection direction);
        double HoleSlotLength { get; }
        eAxisDirection HoleDirection { get; }
        double HoleOffset { get; set; }
        eHoleType HoleType { get; }
        double Diameter { get; }
        Point3dArray HoleCenters { get; }
    }

    public partial interface Hole : IHole
    {
    }

    /// <summary>A hole pattern in a beam or plate, placed in a coordinate system: rectangular
    /// patterns are centred on its origin in its x-y plane, circular ones lie on a circle around it.</summary>
    public partial class HoleClass : FeatureClass, Hole
    {
        readonly double[] m_origin;
        readonly double[][] m_axes;
        double m_dx, m_dy, m_radius;
        int m_nx = 1, m_ny = 1, m_nCircle;

        public HoleClass(IAstObject owner, IRole role, eHoleType holeType, ePatternArranger arranger, double diameter, eBeamEnd end, ICS3d cs)
            : base(owner, role, end)
        {
            HoleType = holeType;
            Arranger = arranger;
            Diameter = diameter;
            m_origin = M.Of(cs.Origin);
            m_axes = new[] { M.Of(cs.XAxis), M.Of(cs.YAxis), M.Of(cs.ZAxis) };
        }

        public override string KindName { get { return "HolePattern"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kHole }; } }
        public eHoleType HoleType { get; private set; }
        public ePatternArranger Arranger { get; private set; }
        public double Diameter { get; private set; }
        public double HoleSlotLength { get; private set; }
        public eAxisDirection HoleDirection { get; private set; }
        public double HoleOffset { get; set; }

        public void SetRectangularArrangerInfo(double distanceX, double distanceY, int countX, int countY)
        {
            m_dx = distanceX;
            m_dy = distanceY;
            m_nx = Math.Max(1, countX);
            m_ny = Math.Max(1, countY);
            m_nCircle = 0;
        }

        public void SetCircularArrangerInfo(double radius, int count)
        {
            m_radius = radius;
            m_nCircle = Math.Max(1, count);
        }

        public void SetHoleSlotLength(double length) { HoleSlotLength = length; }
        public void SetHoleSlotDirection(eAxisDirection direction) { HoleDirection = direction; }

        public Point3dArray HoleCenters
        {
            get
            {
                Point3dArray result = new Point3dArrayClass();
                foreach (double[] p in Centers())
                    result.Add(M.Point(p));
                return result;
            }
        }

        internal IEnumerable<double[]> Centers()
        {
            if (m_nCircle > 0)
            {
                for (int i = 0; i < m_nCircle; i++)
                {
                    double a = 2.0 * Math.PI * i / m_nCircle;
                    yield return M.ToWorld(m_origin, m_axes, m_radius * Math.Cos(a), m_radius * Math.Sin(a), 0.0);
                }
                yield break;
            }
            for (int i = 0; i < m_nx; i++)
                for (int j = 0; j < m_ny; j++)
                    yield return M.ToWorld(m_origin, m_axes, (i - (m_nx - 1) / 2.0) * m_dx, (j - (m_ny - 1) / 2.0) * m_dy, 0.0);
        }

        public int Count { get { return m_nCircle > 0 ? m_nCircle : m_nx * m_ny; } }
    }
}
