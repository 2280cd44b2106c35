// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): plates. A rectangular
// plate lies in the x-y plane of its coordinate system, centred on its origin, its thickness along z.
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IPlate : IEqualPartObject
    {
        double Thickness { get; set; }
        double Length { get; }
        double Width { get; }
        CS3d cs { get; }
        CS3d PhysicalCS { get; }
        IAstModeler getAstModeler(eBodyContext context = eBodyContext.kNormal);
        Hole CreateHolePattern(IRole role, eHoleType holeType, ePatternArranger arranger, double diameter, ICS3d cs);
    }

    public partial interface Plate : IPlate
    {
    }

    public partial class PlateClass : EqualPartObjectClass, Plate
    {
        readonly double[] m_origin;
        readonly double[][] m_axes;

        public PlateClass(double length, double width, double thickness, ICS3d cs)
        {
            Length = length;
            Width = width;
            Thickness = thickness;
            m_origin = M.Of(cs.Origin);
            m_axes = M.Frame(M.Of(cs.XAxis), M.Of(cs.ZAxis));
        }

        public override string KindName { get { return "Plate"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kPlate }; } }
        protected override double Volume { get { return Length * Width * Thickness; } }
        public double Thickness { get; set; }
        public double Length { get; private set; }
        public double Width { get; private set; }
        public CS3d cs { get { return M.CS(m_origin, m_axes[0], m_axes[1], m_axes[2]); } }
        public CS3d PhysicalCS { get { return cs; } }
        /// <summary>
        /// The context argument is ignored in this stub: every context gets a modeler over the same
        /// plain box of the plate, whereas the host builds the body for the context it is given.
        /// </summary>
        public IAstModeler getAstModeler(eBodyContext context = eBodyContext.kNormal) { return new AstModelerClass(this); }

        public Hole CreateHolePattern(IRole role, eHoleType holeType, ePatternArranger arranger, double diameter, ICS3d cs)
        {
            HoleClass hole = new HoleClass(this, role, holeType, arranger, diameter, eBeamEnd.kEndUnknown, cs);
            JointClass joint = JointClass.Building ?? OwnerJoint;
            if (joint != null)
                joint.Record(hole);
            return hole;
        }

        internal IEnumerable<double[]> Corners()
        {
            foreach (double u in new[] { -Length / 2.0, Length / 2.0 })
                foreach (double v in new[] { -Width / 2.0, Width / 2.0 })
                    foreach (double w in new[] { 0.0, Thickness })
                        yield return M.ToWorld(m_origin, m_axes, u, v, w);
        }

        public override string ToString()
        {
            return base.ToString() + " " + Length + " x " + Width + " x " + Thickness;
        }
    }
}
