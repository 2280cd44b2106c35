// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): bolt patterns and the
// hole definition they make in the parts they join. A pattern created "infinite, mid" is a
// rectangle of bolts centred on the origin of its coordinate system (x, y pitches), each bolt along
// z; Connect joins it to the parts, whose total thickness is the binding length.
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IBoltHoleDefinition
    {
        eHoleType HoleType { get; set; }
        double HoleTolerance { get; set; }
        double HoleHeadDiameter { get; set; }
        double HoleSunkDepth { get; set; }
        double HoleAlpha_e { get; set; }
        eAxisDirection HoleDirection { get; set; }
        double HoleSlotLength { get; set; }
        double HoleOffset { get; set; }
    }

    public partial interface BoltHoleDefinition : IBoltHoleDefinition
    {
    }

    public partial class BoltHoleDefinitionClass : BoltHoleDefinition
    {
        public BoltHoleDefinitionClass()
        {
            HoleType = eHoleType.kHRound;
        }

        public eHoleType HoleType { get; set; }
        public double HoleTolerance { get; set; }
        public double HoleHeadDiameter { get; set; }
        public double HoleSunkDepth { get; set; }
        public double HoleAlpha_e { get; set; }
        public eAxisDirection HoleDirection { get; set; }
        public double HoleSlotLength { get; set; }
        public double HoleOffset { get; set; }
    }

    public partial interface IBolt : IAstObject
    {
        string BoltSet { get; set; }
        string Grade { get; set; }
        string BoltType { get; set; }
        double Diameter { get; }
        string Coating { get; set; }
        string Material { get; set; }
        eAssembleLocation AssemblyLocation { get; set; }
        double BindingLength { get; set; }
        double BindingLengthAddition { get; set; }
        double ScrewLength { get; set; }
        CS3d cs { get; }
        Vector3d Normal { get; }
        bool FinishCalculationAtGap { get; set; }
        AstObjectsArr GetConnectedObjects();
        Point3dArray MidPoints { get; }
        int NumberOfBolts { get; }
        void SetHoleTolerance(double tolerance, bool roundUp);
        void Connect(IAstObjectsArr objects);
        void Connect(IAstObjectsArr objects, eAssembleLocation location);
        void ChangeHole(IAstObject connectedObject, IBoltHoleDefinition holeDefinition);
    }

    public partial interface Bolt : IBolt
    {
    }

    public partial class BoltClass : AstObjectClass, Bolt
    {
        readonly double[] m_origin;
        readonly double[][] m_axes;
        readonly double m_dx, m_dy;
        readonly int m_nx, m_ny;
        double m_bindingLength = double.NaN;

        public BoltClass(string grade, string boltType, double dx, double dy, int nx, int ny, double diameter, ICS3d cs)
        {
            Grade = grade ?? "";
            BoltType = boltType ?? "";
            BoltSet = "";
            Coating = "";
            Material = Grade;
            m_dx = dx;
            m_dy = dy;
            m_nx = Math.Max(1, nx);
            m_ny = Math.Max(1, ny);
            Diameter = diameter;
            m_origin = M.Of(cs.Origin);
            m_axes = new[] { M.Of(cs.XAxis), M.Of(cs.YAxis), M.Of(cs.ZAxis) };
            HoleTolerance = 2.0;
            AssemblyLocation = eAssembleLocation.kOnSite;
        }

        public override string KindName { get { return "BoltPattern"; } }
        protected override int[] Kinds { get { return new[] { (int)eClassType.kBolt, (int)eClassType.kBoltPattern }; } }

        public string BoltSet { get; set; }
        public string Grade { get; set; }
        public string BoltType { get; set; }
        public double Diameter { get; private set; }
        public string Coating { get; set; }
        public string Material { get; set; }
        public eAssembleLocation AssemblyLocation { get; set; }
        public double BindingLengthAddition { get; set; }
        public double ScrewLength { get; set; }
        public double HoleTolerance { get; private set; }
        public bool HoleToleranceRoundUp { get; private set; }
        public int NumberOfBolts { get { return m_nx * m_ny; } }

        /// <summary>The parts the pattern joins, and the hole it makes in each.</summary>
        public readonly List<IAstObject> ConnectedParts = new List<IAstObject>();
        public readonly Dictionary<IAstObject, IBoltHoleDefinition> Holes = new Dictionary<IAstObject, IBoltHoleDefinition>();

        /// <summary>Clamped thickness: set by the rule, else the sum of the joined parts' thicknesses.</summary>
        public double BindingLength
        {
            get
            {
                if (!double.IsNaN(m_bindingLength))
                    return m_bindingLength;
                double sum = 0.0;
                foreach (IAstObject part in ConnectedParts)
                    sum += ThicknessAlongBolt(part);
                return sum;
            }
            set { m_bindingLength = value; }
        }

        // Thickness of a part the bolt passes through: a plate's thickness, a beam's flange or web
        // thickness according to whether the bolt runs along the section's height.
        double ThicknessAlongBolt(IAstObject part)
        {
            PlateClass plate = part as PlateClass;
            if (plate != null)
                return plate.Thickness;
            StraightBeamClass beam = part as StraightBeamClass;
            if (beam == null)
                return 0.0;
            double[][] a = beam.Axes;
            IProfType section = beam.getProfType();
            bool alongHeight = Math.Abs(M.Dot(M.Unit(m_axes[2]), a[2])) > Math.Abs(M.Dot(M.Unit(m_axes[2]), a[1]));
            return section.getGeometricalData(alongHeight ? eProfCommonData.kFlangeThickness : eProfCommonData.kWebThickness);
        }

        public CS3d cs
        {
            get
            {
                double[][] f = M.Frame(m_axes[0], m_axes[2]);
                return M.CS(m_origin, f[0], f[1], f[2]);
            }
        }

        /// <summary>Direction of the bolts' axes.</summary>
        public Vector3d Normal { get { return M.Vector(M.Unit(m_axes[2])); } }

        /// <summary>Whether the binding length stops at a gap between the parts.</summary>
        public bool FinishCalculationAtGap { get; set; }

        public AstObjectsArr GetConnectedObjects() { return new AstObjectsArrClass(ConnectedParts); }

        /// <summary>The centre of each bolt of the pattern.</summary>
        public Point3dArray MidPoints
        {
            get
            {
                Point3dArray result = new Point3dArrayClass();
                for (int i = 0; i < m_nx; i++)
                    for (int j = 0; j < m_ny; j++)
                        result.Add(M.Point(M.ToWorld(m_origin, m_axes, (i - (m_nx - 1) / 2.0) * m_dx, (j - (m_ny - 1) / 2.0) * m_dy, 0.0)));
                return result;
            }
        }

        public void SetHoleTolerance(double tolerance, bool roundUp)
        {
            HoleTolerance = tolerance;
            HoleToleranceRoundUp = roundUp;
        }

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

        public void ChangeHole(IAstObject connectedObject, IBoltHoleDefinition holeDefinition)
        {
            Holes[connectedObject] = holeDefinition;
        }

        public override string ToString()
        {
            return base.ToString() + " " + NumberOfBolts + " x M" + Diameter + " " + Grade;
        }
    }
}
