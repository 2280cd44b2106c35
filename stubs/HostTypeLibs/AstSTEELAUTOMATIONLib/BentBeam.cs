// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the bent beam. Its system
// line is a circular arc about a centre, from the start point the short way round to the end point;
// the section comes from the profile database as for a straight beam, whose code it shares. At each
// point of the arc the x axis is the tangent, and the section keeps the attitude it has at the middle
// of the arc, where the tangent runs along the chord (start to end).
using System;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    /// <summary>A bent beam of the model.</summary>
    public partial class BentBeamClass : StraightBeamClass, BentBeam
    {
        readonly double[] m_center;

        public BentBeamClass(string sectionClass, string sectionName, IPoint3d start, IPoint3d end, IPoint3d center, ICS3d cs)
            : base(sectionClass, sectionName, start, end, cs)
        {
            m_center = M.Of(center);
        }

        public override string KindName { get { return "BentBeam"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kBentBeam, (int)eClassType.kStraightBeamObject }; } }

        double Radius { get { return M.Length(M.Sub(StartArray, m_center)); } }

        // Unit vectors of the arc plane: from the centre to the start, and a quarter turn on.
        double[] U { get { return M.Unit(M.Sub(StartArray, m_center)); } }
        double[] Normal { get { return M.Unit(M.Cross(M.Sub(StartArray, m_center), M.Sub(EndArray, m_center))); } }
        double[] W { get { return M.Cross(Normal, U); } }

        /// <summary>The angle the arc sweeps.</summary>
        double Sweep
        {
            get
            {
                double c = M.Dot(U, M.Unit(M.Sub(EndArray, m_center)));
                return Math.Acos(Math.Max(-1.0, Math.Min(1.0, c)));
            }
        }

        public override double SysLength { get { return Radius * Sweep; } }

        internal override double[] PointAt(double s)
        {
            double a = s / Radius;
            return M.Add(m_center, M.Mul(M.Add(M.Mul(U, Math.Cos(a)), M.Mul(W, Math.Sin(a))), Radius));
        }

        internal override double[][] AxesAt(double s)
        {
            double a = s / Radius;
            double[] tangent = M.Add(M.Mul(U, -Math.Sin(a)), M.Mul(W, Math.Cos(a)));
            // The height direction turns with the tangent about the arc's normal.
            double[] n = Normal, z = ZHint;
            double turn = a - Sweep / 2.0;
            double[] turned = M.Add(M.Add(M.Mul(z, Math.Cos(turn)), M.Mul(M.Cross(n, z), Math.Sin(turn))),
                                    M.Mul(n, M.Dot(n, z) * (1.0 - Math.Cos(turn))));
            return M.Frame(tangent, turned);
        }

        internal override double Nearest(double[] p)
        {
            double[] v = M.Sub(p, m_center);
            return Math.Atan2(M.Dot(v, W), M.Dot(v, U)) * Radius;
        }

        /// <summary>The centre of the system line's arc, or of the physical axis's arc (the section
        /// centre's offset out of the arc plane moves it).</summary>
        public Point3d ArcCenter(bool atSystemLine)
        {
            if (atSystemLine)
                return M.Point(m_center);
            double[] n = Normal;
            return M.Point(M.Add(m_center, M.Mul(n, M.Dot(Sys2Phys(AxesAt(0.0)), n))));
        }

        /// <summary>The system line as an arc, or the physical axis (through the section centres).</summary>
        public IArc3d get_SystemlineArc3d(bool physical)
        {
            Arc3dClass arc = new Arc3dClass();
            double[] start = physical ? M.Add(StartArray, Sys2Phys(AxesAt(0.0))) : StartArray;
            arc.CreateFromStartPoint(ArcCenter(!physical), M.Vector(Normal), M.Point(start), Sweep);
            return arc;
        }
    }
}
