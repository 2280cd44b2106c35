// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): special parts (a named
// block placed at a coordinate system with a scale) and the structural box (a frame of given depth,
// length and width whose numbered vertices locate the parts placed in it).
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface ISpecialPart : IEqualPartObject
    {
        string BlockName { get; }
        bool UseBlockNameAsDennotation { get; set; }
        double Scale { get; }
        CS3d cs { get; }
    }

    public partial interface SpecialPart : ISpecialPart
    {
    }

    public partial class SpecialPartClass : EqualPartObjectClass, SpecialPart
    {
        readonly double[] m_origin;
        readonly double[][] m_axes;

        public SpecialPartClass(double scale, string blockName, ICS3d cs)
        {
            Scale = scale;
            BlockName = blockName ?? "";
            m_origin = M.Of(cs.Origin);
            m_axes = M.Frame(M.Of(cs.XAxis), M.Of(cs.ZAxis));
        }

        public override string KindName { get { return "SpecialPart"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kSpecialPart }; } }
        protected override double Volume { get { return 0.0; } }
        public string BlockName { get; private set; }
        public bool UseBlockNameAsDennotation { get; set; }
        public double Scale { get; private set; }
        public CS3d cs { get { return M.CS(m_origin, m_axes[0], m_axes[1], m_axes[2]); } }

        public override string ToString() { return base.ToString() + " " + BlockName; }
    }

    public partial interface IStructuralBox : IAstObject
    {
        double Width { get; }
        double Height { get; }
        double Length { get; }
        Point3d GetNumberedVertex(int number);
    }

    public partial interface StructuralBox : IStructuralBox
    {
    }

    /// <summary>A box on the x-y plane of its coordinate system: the length given at creation along
    /// x, which the box calls its Width, the width given along y, its Height, and the depth down
    /// along -z, its Length. Width and Height can be changed. Vertices 0..3 are the top corners
    /// counter-clockwise from the origin, 4..7 the bottom ones below them.</summary>
    public partial class StructuralBoxClass : AstObjectClass, StructuralBox
    {
        readonly double[] m_origin;
        readonly double[][] m_axes;

        public StructuralBoxClass(ICS3d cs, double depth, double length, double width)
        {
            Length = depth;
            Width = length;
            Height = width;
            m_origin = M.Of(cs.Origin);
            m_axes = M.Frame(M.Of(cs.XAxis), M.Of(cs.ZAxis));
        }

        public override string KindName { get { return "StructuralBox"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kStructuralBox }; } }
        public double Width { get; set; }
        public double Height { get; set; }
        public double Length { get; private set; }

        public Point3d GetNumberedVertex(int number)
        {
            int corner = ((number % 8) + 8) % 8;
            double[][] plan = { new[] { 0.0, 0.0 }, new[] { Width, 0.0 }, new[] { Width, Height }, new[] { 0.0, Height } };
            double[] uv = plan[corner % 4];
            return M.Point(M.ToWorld(m_origin, m_axes, uv[0], uv[1], corner < 4 ? 0.0 : -Length));
        }

        public override string ToString() { return base.ToString() + " " + Width + " x " + Height + " x " + Length; }
    }
}
