// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the body modeler of a bent
// beam. Its body is the section swept along the arc about the arc's axis: between two circles about
// the centre (the section's extent across the arc) and two planes along the arc's normal, within the
// angle of the physical length, or all round the circle for the infinite body. The other questions
// of the modeler are answered from the box as for a straight beam (AstModeler.cs).
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial class BentBeamClass
    {
        /// <summary>The modeler of the bent body (through the beam's interfaces).</summary>
        public new IAstModeler getAstModeler(eBodyContext context = eBodyContext.kNormal)
        {
            return new BentBeamModelerClass(this, context == eBodyContext.eInfiniteBody);
        }

        /// <summary>The line parameters (along d from p) where the line enters and leaves the body, in order.</summary>
        internal List<double> LineCrossings(double[] p, double[] d, bool infinite)
        {
            // The section centre's place in the turning frame: out from the axis and along it.
            double[][] a = AxesAt(0.0);
            double[] u = U, w = W, n = Normal, offset = Sys2Phys(a);
            double centre = Radius + M.Dot(offset, u), level = M.Dot(offset, n);
            double across = (Math.Abs(M.Dot(a[1], u)) * Width + Math.Abs(M.Dot(a[2], u)) * Height) / 2.0;
            double along = (Math.Abs(M.Dot(a[1], n)) * Width + Math.Abs(M.Dot(a[2], n)) * Height) / 2.0;
            double from = -StartLengthOffset / Radius, to = Sweep + EndLengthOffset / Radius;

            double[] q = M.Sub(p, m_center);
            double qu = M.Dot(q, u), qw = M.Dot(q, w), qn = M.Dot(q, n);
            double du = M.Dot(d, u), dw = M.Dot(d, w), dn = M.Dot(d, n);
            Func<double, bool> inside = t =>
            {
                double x = qu + t * du, y = qw + t * dw, r = Math.Sqrt(x * x + y * y), angle = Math.Atan2(y, x);
                return Math.Abs(qn + t * dn - level) <= along && Math.Abs(r - centre) <= across
                    && (infinite || (angle >= from && angle <= to));
            };

            // Every parameter where the line crosses a face of the body, then the pieces inside.
            List<double> cuts = new List<double>();
            const double tolerance = 1e-9;
            if (Math.Abs(dn) > tolerance)
            {
                cuts.Add((level - along - qn) / dn);
                cuts.Add((level + along - qn) / dn);
            }
            double qa = du * du + dw * dw, qb = 2.0 * (qu * du + qw * dw), qc = qu * qu + qw * qw;
            foreach (double radius in new[] { centre - across, centre + across })
            {
                double disc = qb * qb - 4.0 * qa * (qc - radius * radius);
                if (qa > tolerance && disc >= 0.0)
                {
                    cuts.Add((-qb - Math.Sqrt(disc)) / (2.0 * qa));
                    cuts.Add((-qb + Math.Sqrt(disc)) / (2.0 * qa));
                }
            }
            foreach (double angle in new[] { from, to })
            {
                // The half plane through the axis at that angle: sin * u - cos * w = 0.
                double rate = Math.Sin(angle) * du - Math.Cos(angle) * dw;
                if (!infinite && Math.Abs(rate) > tolerance)
                    cuts.Add(-(Math.Sin(angle) * qu - Math.Cos(angle) * qw) / rate);
            }
            cuts.Sort();
            List<double> result = new List<double>();
            for (int i = 0; i + 1 < cuts.Count; i++)
            {
                if (cuts[i + 1] - cuts[i] <= tolerance || !inside((cuts[i] + cuts[i + 1]) / 2.0))
                    continue;
                if (result.Count > 0 && Math.Abs(result[result.Count - 1] - cuts[i]) <= tolerance)
                    result[result.Count - 1] = cuts[i + 1];
                else
                {
                    result.Add(cuts[i]);
                    result.Add(cuts[i + 1]);
                }
            }
            return result;
        }
    }

    /// <summary>The modeler of a bent beam's body.</summary>
    public partial class BentBeamModelerClass : AstModelerClass, IAstModeler
    {
        readonly BentBeamClass m_beam;
        readonly bool m_infinite;

        public BentBeamModelerClass(BentBeamClass beam, bool infinite) : base(beam)
        {
            m_beam = beam;
            m_infinite = infinite;
        }

        /// <summary>The points where the (unbounded) line enters and leaves the bent body, in the line's direction.</summary>
        public new Point3dArray intersectWithLine(ILine3d line)
        {
            Point3dArray result = new Point3dArrayClass();
            double[] p = M.Of(line.Origin), d = M.Unit(M.Of(line.Direction));
            foreach (double t in m_beam.LineCrossings(p, d, m_infinite))
                result.Add(M.Point(M.Add(p, M.Mul(d, t))));
            return result;
        }
    }
}
