// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): weld points. A weld sits at
// a point with a coordinate system, joins the parts given to Connect, and keeps per seam its type,
// surface shape, preparation, size and distance, and its length data and text.
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IWeld : IAstObject
    {
        eAssembleLocation AssemblyLocation { get; set; }
        CS3d cs { get; }
        Point3d Point { get; }
        void Connect(IAstObjectsArr objects);
        void Connect(IAstObjectsArr objects, eAssembleLocation location);
        void ChangeSeamType(eWeldSeam seam, eWeldType type, eWeldSurface surface, eWeldSeamExecType preparation, double size, double distance);
        void ChangeWeldInfos(double singleLength, int continuous, string text);
        eWeldType GetWeldType(eWeldSeam seam);
        double GetWeldSize(eWeldSeam seam);
    }

    public partial interface Weld : IWeld
    {
    }

    public partial class WeldClass : AstObjectClass, Weld
    {
        /// <summary>What a seam of the weld is.</summary>
        public sealed class Seam
        {
            public eWeldType Type;
            public eWeldSurface Surface;
            public eWeldSeamExecType Preparation;
            public double Size;
            public double Distance;
        }

        readonly double[] m_point;
        readonly double[][] m_axes;
        readonly Dictionary<eWeldSeam, Seam> m_seams = new Dictionary<eWeldSeam, Seam>();

        public WeldClass(eWeldType type, double size, IPoint3d point, ICS3d cs)
        {
            m_point = M.Of(point);
            m_axes = M.Frame(M.Of(cs.XAxis), M.Of(cs.ZAxis));
            m_seams[eWeldSeam.kFirstSeam] = new Seam { Type = type, Size = size };
            Text = "";
            Continuous = 1;
            AssemblyLocation = eAssembleLocation.kInShop;
        }

        public override string KindName { get { return "Weld"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kWeld }; } }
        public eAssembleLocation AssemblyLocation { get; set; }
        public double SingleLength { get; private set; }
        public int Continuous { get; private set; }
        public string Text { get; private set; }
        public readonly List<IAstObject> ConnectedParts = new List<IAstObject>();
        public CS3d cs { get { return M.CS(m_point, m_axes[0], m_axes[1], m_axes[2]); } }
        public Point3d Point { get { return M.Point(m_point); } }

        /// <summary>Joins the parts, assembled where the location says.</summary>
        public void Connect(IAstObjectsArr objects, eAssembleLocation location)
        {
            AssemblyLocation = location;
            Connect(objects);
        }

        /// <summary>Joins the parts (the assembly location stays as it is).</summary>
        public void Connect(IAstObjectsArr objects)
        {
            foreach (object item in objects)
            {
                IAstObject part = item as IAstObject;
                if (part == null || ConnectedParts.Contains(part))
                    continue;
                ConnectedParts.Add(part);
                Join(this, part);
            }
        }

        public void ChangeSeamType(eWeldSeam seam, eWeldType type, eWeldSurface surface, eWeldSeamExecType preparation, double size, double distance)
        {
            m_seams[seam] = new Seam { Type = type, Surface = surface, Preparation = preparation, Size = size, Distance = distance };
        }

        public void ChangeWeldInfos(double singleLength, int continuous, string text)
        {
            SingleLength = singleLength;
            Continuous = continuous;
            Text = text ?? "";
        }

        public Seam GetSeam(eWeldSeam seam)
        {
            Seam s;
            return m_seams.TryGetValue(seam, out s) ? s : null;
        }

        public eWeldType GetWeldType(eWeldSeam seam)
        {
            Seam s = GetSeam(seam);
            return s == null ? eWeldType.kWeldTypeNone : s.Type;
        }

        public double GetWeldSize(eWeldSeam seam)
        {
            Seam s = GetSeam(seam);
            return s == null ? 0.0 : s.Size;
        }

        public override string ToString()
        {
            Seam first = GetSeam(eWeldSeam.kFirstSeam);
            return base.ToString() + " a" + (first != null ? first.Size : 0.0);
        }
    }
}
