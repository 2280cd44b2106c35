// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): beams. A straight beam has
// a system line (start and end point), a section from the profile database, and a local coordinate
// system: x along the system line, z the height direction of the section (from the coordinate system
// the beam was created with), y across it. The reference axis says which point of the cross section
// lies on the system line. Shortenings cut the physical beam back to a plane; notches and hole
// patterns are kept as features.
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IBeam : IEqualPartObject
    {
        IProfType getProfType();
        CS3d getSysCSStart();
        CS3d getSysCSMid();
        CS3d getSysCSEnd();
        CS3d getSysCSAt(eBeamEnd end);
        CS3d PhysicalCSStart { get; }
        CS3d PhysicalCSMid { get; }
        CS3d PhysicalCSEnd { get; }
        CS3d PhysicalCSAt(eBeamEnd end);
        CS3d get_PhysicalCSAt(eBeamEnd end);
        string Name { get; }
        CS3d cs { get; }
        Point3d CenterPoint { get; }
        eBeamEnd EndAt(IPoint3d point);
        Point3d StartPoint { get; set; }
        Point3d EndPoint { get; set; }
        double SysLength { get; }
        double Rotation { get; }
        eProfRefAxis refAxis { get; set; }
        void SetBeamRefAxis(eProfRefAxis axis);
        Point3d BeamRefAxis(eProfRefAxis axis, ref object pointOrVector);
        void getRefAxisWCS(eProfRefAxis axis, ref IPoint3d point, ref IVector3d direction);
        double BeamOffsetX { get; set; }
        double BeamOffsetY { get; set; }
        bool CrossSectionMirrored { get; set; }
        double StartLengthOffset { get; }
        double EndLengthOffset { get; }
        Vector3d GetCurrentSys2Phys3dOffset();
        ICS3d GetOuterCS(IBeam otherBeam, ref eBeamEnd nearEnd);
        void getCutOuterCS(bool atPhysicalEnd, IBeam otherBeam, ref ICS3d cutCS, ref ICS3d otherFaceCS, ref eBeamEnd thisEnd, ref eBeamEnd otherEnd, bool outerFace = true);
        CS3d getMiterCS(IBeam otherBeam, eBeamEnd end);
        BeamShortening addBeamShortening(eBeamEnd end, IPlane cutPlane);
        BeamContourNotch addBeamContourNotch(IRole role, eBeamEnd end, object contourPoints, IVector3d normal);
        BeamContourNotch addBeamMultiContourNotch(IRole role, eBeamEnd end, object contour);
        Hole CreateHolePattern(IRole role, eHoleType holeType, ePatternArranger arranger, double diameter, eBeamEnd end, ICS3d cs);
        IAstFeaturesArray getFeatures();
        IAstModeler getAstModeler(eBodyContext context = eBodyContext.kNormal);
    }

    public partial interface Beam : IBeam
    {
    }

    public partial interface IStraightBeam : IBeam
    {
    }

    public partial interface StraightBeam : IStraightBeam, Beam
    {
    }

    public partial interface IBentBeam : IBeam
    {
        Point3d ArcCenter(bool atSystemLine);
    }

    public partial interface BentBeam : IBentBeam, Beam
    {
    }

    /// <summary>A straight beam of the model.</summary>
    public partial class StraightBeamClass : EqualPartObjectClass, StraightBeam
    {
        double[] m_start, m_end, m_zHint;
        readonly HostProfType m_section;
        readonly List<IAstObject> m_features = new List<IAstObject>();

        public StraightBeamClass(string sectionClass, string sectionName, IPoint3d start, IPoint3d end, ICS3d cs)
        {
            m_section = new HostProfType(sectionClass, sectionName);
            SectionClass = sectionClass;
            SectionName = sectionName;
            m_start = M.Of(start);
            m_end = M.Of(end);
            // The section's height follows the z axis of the coordinate system it was placed with;
            // when that axis runs along the beam, its x axis gives the height instead, so 021's and
            // 018's rail cleats placed in a system turned a quarter round about z stand as the mirror
            // of their partner cleats.
            double[] along = M.Unit(M.Sub(m_end, m_start));
            double[] z = cs != null ? M.Of(cs.ZAxis) : new[] { 0.0, 0.0, 1.0 };
            if (M.Length(M.Cross(M.Unit(z), along)) < 1e-6 && cs != null)
                z = M.Of(cs.XAxis);
            m_zHint = z;
        }

        public string SectionClass { get; private set; }
        public string SectionName { get; private set; }
        public override string KindName { get { return "StraightBeam"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kStraightBeamObject }; } }
        protected override double Volume { get { return m_section.Area * PhysicalLength; } }

        /// <summary>A new section object each time (a caller may switch it to another section).</summary>
        public IProfType getProfType() { return new HostProfType(SectionClass, SectionName); }

        internal double[] StartArray { get { return m_start; } }
        internal double[] EndArray { get { return m_end; } }
        internal double[][] Axes { get { return M.Frame(M.Sub(m_end, m_start), m_zHint); } }
        internal double Height { get { return m_section.Height; } }
        internal double Width { get { return m_section.Width; } }
        internal double PhysicalLength { get { return SysLength + m_startOffset + m_endOffset; } }

        // Physical extension beyond the system line at each end (negative: shortened), from the
        // last shortening at that end.
        double m_startOffset { get { return Extension(eBeamEnd.kStart); } }
        double m_endOffset { get { return Extension(eBeamEnd.kEnd); } }

        double Extension(eBeamEnd end)
        {
            double extension = 0.0;
            foreach (IAstObject feature in m_features)
            {
                BeamShorteningClass shortening = feature as BeamShorteningClass;
                if (shortening == null || shortening.BeamEnd != end)
                    continue;
                double t = M.Dot(M.Sub(M.Of(shortening.cs.Origin), m_start), Axes[0]);
                extension = end == eBeamEnd.kStart ? -t : t - SysLength;
            }
            return extension;
        }

        public Point3d StartPoint
        {
            get { return M.Point(m_start); }
            set { m_start = M.Of(value); }
        }

        public Point3d EndPoint
        {
            get { return M.Point(m_end); }
            set { m_end = M.Of(value); }
        }

        public virtual double SysLength { get { return M.Length(M.Sub(m_end, m_start)); } }

        /// <summary>The point of the system line at distance s from its start.</summary>
        internal virtual double[] PointAt(double s) { return M.Add(m_start, M.Mul(Axes[0], s)); }

        /// <summary>The beam's axes at distance s from the start of its system line.</summary>
        internal virtual double[][] AxesAt(double s) { return Axes; }

        /// <summary>The distance from the start of the system line to its point nearest p.</summary>
        internal virtual double Nearest(double[] p) { return M.Dot(M.Sub(p, m_start), Axes[0]); }

        internal double[] ZHint { get { return m_zHint; } }

        /// <summary>The beam's name as the host lists it: its section.</summary>
        public string Name { get { return SectionName; } }

        public CS3d cs { get { return getSysCSStart(); } }
        public Point3d CenterPoint { get { return M.Point(M.Mul(M.Add(m_start, m_end), 0.5)); } }

        /// <summary>The end of the beam nearer the point.</summary>
        public eBeamEnd EndAt(IPoint3d point) { return NearerEnd(M.Of(point)); }

        /// <summary>Angle of the section's z axis about the beam axis, from the vertical plane through the axis.</summary>
        public double Rotation
        {
            get
            {
                double[][] a = Axes;
                double[][] reference = M.Frame(a[0], new[] { 0.0, 0.0, 1.0 });
                return Math.Atan2(M.Dot(a[2], reference[1]) * -1.0, M.Dot(a[2], reference[2]));
            }
        }

        CS3d SysCS(double t)
        {
            double s = t * SysLength;
            double[][] a = AxesAt(s);
            return M.CS(PointAt(s), a[0], a[1], a[2]);
        }

        public CS3d getSysCSStart() { return SysCS(0.0); }
        public CS3d getSysCSMid() { return SysCS(0.5); }

        /// <summary>The system at the end looks back into the beam: the start's axes turned half round
        /// about y (x from the end towards the start, z reversed, y kept), as the rules step into the
        /// beam from either end along it (022's cleats and cuts, 017's top hat sleeve, 021's strut holes)
        /// and turn the start's system about y to match it (007's sag bar ends).</summary>
        public CS3d getSysCSEnd()
        {
            CS3d cs = SysCS(1.0);
            cs.RotateCSAroundY(Math.PI);
            return cs;
        }

        public CS3d getSysCSAt(eBeamEnd end)
        {
            return end == eBeamEnd.kStart ? getSysCSStart() : end == eBeamEnd.kEnd ? getSysCSEnd() : getSysCSMid();
        }

        // The point of the section (local y, z) the reference axis names, from the middle of its box.
        double[] RefPoint(eProfRefAxis axis)
        {
            double h = Height / 2.0, b = Width / 2.0;
            switch ((int)axis)
            {
                case 1: return new[] { b, h };
                case 0:
                case 2: return new[] { 0.0, h };
                case 3: return new[] { -b, h };
                case 4: return new[] { b, 0.0 };
                case 5: return new[] { -b, 0.0 };
                case 6: return new[] { b, -h };
                case 7: return new[] { 0.0, -h };
                case 8: return new[] { -b, -h };
                // The member's own axis, as 022's base cleat reads it: the back of a channel's web at its top.
                case (int)eProfRefAxis.eRefAxis: return new[] { m_section.IsChannel ? -b : 0.0, h };
                // The bottom flange: of an angle the free edge of its flat leg.
                case (int)eProfRefAxis.eProfBottomFlange: return new[] { m_section.IsAngle ? b : 0.0, -h };
                case 9:
                    if (!m_section.IsAngle)
                        goto default;
                    // An angle's centre is its centre of gravity, off the middle of its box.
                    double ix, iy, ixy;
                    Point3d g;
                    m_section.getOuterAugPolygon(false).GetMomentsOfInertia(out ix, out iy, out ixy, out g);
                    return new[] { g.x, g.y };
                default: return new[] { 0.0, 0.0 };
            }
        }

        /// <summary>From the system line to the section centre, in world coordinates.</summary>
        double[] Sys2Phys() { return Sys2Phys(Axes); }

        /// <summary>From the system line to the section centre, for the beam's axes at a point.</summary>
        internal double[] Sys2Phys(double[][] a)
        {
            double[] r = RefPoint(refAxis);
            double mirror = CrossSectionMirrored ? -1.0 : 1.0;
            return M.Add(M.Mul(a[1], mirror * -r[0] + BeamOffsetX), M.Mul(a[2], -r[1] + BeamOffsetY));
        }

        CS3d PhysCS(double s)
        {
            double[][] a = AxesAt(s);
            double[] o = M.Add(PointAt(s), Sys2Phys(a));
            return M.CS(o, a[0], a[1], a[2]);
        }

        public CS3d PhysicalCSStart { get { return PhysCS(-m_startOffset); } }
        public CS3d PhysicalCSEnd { get { return PhysCS(SysLength + m_endOffset); } }
        public CS3d PhysicalCSMid { get { return PhysCS((SysLength + m_endOffset - m_startOffset) / 2.0); } }

        public CS3d PhysicalCSAt(eBeamEnd end)
        {
            return end == eBeamEnd.kStart ? PhysicalCSStart : end == eBeamEnd.kEnd ? PhysicalCSEnd : PhysicalCSMid;
        }

        public CS3d get_PhysicalCSAt(eBeamEnd end) { return PhysicalCSAt(end); }

        public Vector3d GetCurrentSys2Phys3dOffset() { return M.Vector(Sys2Phys()); }

        public eProfRefAxis refAxis { get; set; } = eProfRefAxis.kRefAxisCenter;
        public void SetBeamRefAxis(eProfRefAxis axis) { refAxis = axis; }
        public double BeamOffsetX { get; set; }
        public double BeamOffsetY { get; set; }
        public bool CrossSectionMirrored { get; set; }
        public double StartLengthOffset { get { return m_startOffset; } }
        public double EndLengthOffset { get { return m_endOffset; } }

        /// <summary>The point of the named reference axis at the start, and the axis itself: the
        /// vector from its start to its end (as long as the system line).</summary>
        public void getRefAxisWCS(eProfRefAxis axis, ref IPoint3d point, ref IVector3d direction)
        {
            double[][] a = Axes;
            double[] r = RefPoint(axis);
            double mirror = CrossSectionMirrored ? -1.0 : 1.0;
            double[] p = M.Add(M.Add(m_start, Sys2Phys()), M.Add(M.Mul(a[1], mirror * r[0]), M.Mul(a[2], r[1])));
            if (point == null) point = new Point3dClass();
            point.Create(p[0], p[1], p[2]);
            double[] line = M.Sub(m_end, m_start);
            if (direction == null) direction = new Vector3dClass();
            direction.Create(line[0], line[1], line[2]);
        }

        /// <summary>With a point: its foot on the system line. With a vector: sets it to the
        /// reference line from start to end, and gives the start point.</summary>
        public Point3d BeamRefAxis(eProfRefAxis axis, ref object pointOrVector)
        {
            double[][] a = Axes;
            IPoint3d point = pointOrVector as IPoint3d;
            if (point != null)
            {
                double t = M.Dot(M.Sub(M.Of(point), m_start), a[0]);
                return M.Point(M.Add(m_start, M.Mul(a[0], t)));
            }
            IVector3d vector = pointOrVector as IVector3d;
            if (vector != null)
            {
                double[] d = M.Sub(m_end, m_start);
                vector.Create(d[0], d[1], d[2]);
            }
            return M.Point(m_start);
        }

        // The end of this beam nearer a point.
        eBeamEnd NearerEnd(double[] p)
        {
            return M.Length(M.Sub(p, m_start)) <= M.Length(M.Sub(p, m_end)) ? eBeamEnd.kStart : eBeamEnd.kEnd;
        }

        // The closest points of the two system lines (this beam's parameter s along its unit axis).
        void Closest(StraightBeamClass other, out double[] here, out double[] there)
        {
            double[] u = M.Sub(m_end, m_start), v = M.Sub(other.m_end, other.m_start);
            double s, t;
            M.ClosestParameters(m_start, u, other.m_start, v, out s, out t);
            here = M.Add(m_start, M.Mul(u, s));
            there = M.Add(other.m_start, M.Mul(v, t));
            // A bent system line: from the chord's point on to the arc, in turns.
            for (int i = 0; i < 8 && other is BentBeamClass; i++)
            {
                there = other.PointAt(other.Nearest(here));
                here = M.Add(m_start, M.Mul(Axes[0], M.Dot(M.Sub(there, m_start), Axes[0])));
            }
        }

        // Unit outward normal of this beam's face that looks towards a direction (for the beam's
        // axes a there), and the face's distance from the section centre.
        void FaceTowards(double[] direction, double[][] a, out double[] normal, out double distance)
        {
            double dy = M.Dot(direction, a[1]), dz = M.Dot(direction, a[2]);
            if (Math.Abs(dz) >= Math.Abs(dy))
            {
                normal = M.Mul(a[2], dz >= 0 ? 1.0 : -1.0);
                distance = Height / 2.0;
            }
            else
            {
                normal = M.Mul(a[1], dy >= 0 ? 1.0 : -1.0);
                distance = Width / 2.0;
            }
        }

        /// <summary>The outer cross section of this beam at its end nearer the other beam: origin
        /// the section centre at the physical end, z along the beam out of that end, y the
        /// section's height (up the web), x = y × z.</summary>
        public ICS3d GetOuterCS(IBeam otherBeam, ref eBeamEnd nearEnd)
        {
            StraightBeamClass other = (StraightBeamClass)otherBeam;
            double[] here, there;
            Closest(other, out here, out there);
            nearEnd = NearerEnd(there);
            double[][] a = Axes;
            double[] z = nearEnd == eBeamEnd.kStart ? M.Mul(a[0], -1.0) : a[0];
            return M.CS(M.Of(PhysicalCSAt(nearEnd).Origin), M.Cross(a[2], z), a[2], z);
        }

        /// <summary>Where this beam meets the other one: the coordinate system of this beam's cut at
        /// the other beam's face (origin where this beam's axis, system or physical, meets the face;
        /// z the normal of the cut plane, pointing out of this beam into the other one; y this
        /// beam's section height in the cut plane; x = y × z), the other beam's face there (z its
        /// outward normal, x the other beam's axis), and the ends concerned.</summary>
        public void getCutOuterCS(bool atPhysicalEnd, IBeam otherBeam, ref ICS3d cutCS, ref ICS3d otherFaceCS,
                                  ref eBeamEnd thisEnd, ref eBeamEnd otherEnd, bool outerFace = true)
        {
            StraightBeamClass other = (StraightBeamClass)otherBeam;
            double[] here, there;
            Closest(other, out here, out there);
            thisEnd = NearerEnd(here);
            otherEnd = other.NearerEnd(there);
            double[][] a = Axes;
            double[] endPoint = thisEnd == eBeamEnd.kStart ? m_start : m_end;
            double[] into = thisEnd == eBeamEnd.kStart ? a[0] : M.Mul(a[0], -1.0);
            // The other beam's face turned towards this end, where the end lies clear of the other
            // beam (a beam that runs past it), else towards this beam's far end.
            double[] n;
            double d;
            double[] side = M.Sub(endPoint, there);
            if (M.Length(side) <= Math.Max(other.Height, other.Width) / 2.0)
                side = M.Sub(M.Add(endPoint, M.Mul(into, SysLength)), there);
            double[][] otherAxes = other.AxesAt(other.Nearest(there));
            other.FaceTowards(side, otherAxes, out n, out d);
            double[] facePoint = M.Add(M.Add(there, other.Sys2Phys(otherAxes)), M.Mul(n, outerFace ? d : 0.0));
            if (atPhysicalEnd)
                endPoint = M.Add(endPoint, Sys2Phys());
            double t = M.LinePlane(endPoint, into, facePoint, n);
            double[] cut = double.IsNaN(t) ? endPoint : M.Add(endPoint, M.Mul(into, t));
            double[] z = M.Mul(n, -1.0);
            double[] y = M.Sub(a[2], M.Mul(z, M.Dot(a[2], z)));
            if (M.Length(y) < 1e-9)
                y = M.Sub(a[1], M.Mul(z, M.Dot(a[1], z)));
            y = M.Unit(y);
            cutCS = M.CS(cut, M.Cross(y, z), y, z);
            double[][] g = M.Frame(otherAxes[0], n);
            otherFaceCS = M.CS(cut, g[0], g[1], g[2]);
        }

        /// <summary>The mitre between this beam's end and the other beam: origin where the axes meet,
        /// z the normal of the plane that halves the angle between them.</summary>
        public CS3d getMiterCS(IBeam otherBeam, eBeamEnd end)
        {
            StraightBeamClass other = (StraightBeamClass)otherBeam;
            double[] here, there;
            Closest(other, out here, out there);
            double[] p = M.Mul(M.Add(here, there), 0.5);
            // Directions from the meeting point along each beam, away from the joint.
            double[] a = M.Unit(M.Sub(M.Mul(M.Add(m_start, m_end), 0.5), p));
            double[] b = M.Unit(M.Sub(M.Mul(M.Add(other.m_start, other.m_end), 0.5), p));
            double[] z = M.Unit(M.Sub(a, b));
            if (M.Length(z) < 1e-9)
                z = Axes[0];
            // a + b lies in the mitre plane (a and b are unit vectors).
            double[] x = M.Length(M.Add(a, b)) > 1e-9 ? M.Unit(M.Add(a, b)) : M.Perpendicular(z);
            return M.CS(p, x, M.Cross(z, x), z);
        }

        public CS3d GetMiterCS(IBeam otherBeam, eBeamEnd end) { return getMiterCS(otherBeam, end); }

        /// <summary>Cuts the physical beam at the plane (the end's length follows the plane).</summary>
        public BeamShortening addBeamShortening(eBeamEnd end, IPlane cutPlane)
        {
            BeamShorteningClass shortening = new BeamShorteningClass(this, end, cutPlane);
            AddFeature(shortening);
            return shortening;
        }

        public BeamContourNotch addBeamContourNotch(IRole role, eBeamEnd end, object contourPoints, IVector3d normal)
        {
            BeamContourNotchClass notch = new BeamContourNotchClass(this, role, end, contourPoints, normal);
            AddFeature(notch);
            return notch;
        }

        public BeamContourNotch AddBeamContourNotch(IRole role, eBeamEnd end, object contourPoints, IVector3d normal)
        {
            return addBeamContourNotch(role, end, contourPoints, normal);
        }

        public BeamContourNotch addBeamMultiContourNotch(IRole role, eBeamEnd end, object contour)
        {
            BeamContourNotchClass notch = new BeamContourNotchClass(this, role, end, contour, null);
            AddFeature(notch);
            return notch;
        }

        public Hole CreateHolePattern(IRole role, eHoleType holeType, ePatternArranger arranger, double diameter, eBeamEnd end, ICS3d cs)
        {
            HoleClass hole = new HoleClass(this, role, holeType, arranger, diameter, end, cs);
            AddFeature(hole);
            return hole;
        }

        // A feature belongs to the joint whose rule is building (else to the beam's own joint).
        internal void AddFeature(FeatureClass feature)
        {
            m_features.Add(feature);
            JointClass joint = JointClass.Building ?? OwnerJoint;
            if (joint != null)
                joint.Record(feature);
        }

        internal void RemoveFeature(FeatureClass feature)
        {
            m_features.Remove(feature);
        }

        public IAstFeaturesArray getFeatures() { return new AstFeaturesArrayClass(m_features); }

        public IAstModeler getAstModeler(eBodyContext context = eBodyContext.kNormal)
        {
            return new AstModelerClass(this);
        }

        /// <summary>The eight corners of the physical beam (section box along the physical length).</summary>
        internal IEnumerable<double[]> Corners()
        {
            double[][] a = Axes;
            double[] c0 = M.Add(M.Add(m_start, Sys2Phys()), M.Mul(a[0], -m_startOffset));
            double h = Height / 2.0, b = Width / 2.0, l = PhysicalLength;
            foreach (double u in new[] { 0.0, l })
                foreach (double v in new[] { -b, b })
                    foreach (double w in new[] { -h, h })
                        yield return M.ToWorld(c0, a, u, v, w);
        }

        public override string ToString()
        {
            return base.ToString() + " " + SectionClass + " " + SectionName;
        }
    }
}
