// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): Joint, what the host hands
// a rule. It holds the joint's input objects and the objects the rule created, creates model objects
// on the rule's behalf (and records every one), keeps the rule's saved data (SaveData/LoadData run the
// rule's OutField/InField through an in-memory filer), and rebuilds the construction by running the
// rule's CreateObjects again (UpdateDrivenConstruction; a request made while the rule is building is
// served once it has finished).
using System;
using System.Collections.Generic;
using DSCGEOMCOMLib;
using M = AstSTEELAUTOMATIONLib.ModelMath;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IJoint
    {
        AstObjectsArr InputObjects { get; set; }
        AstObjectsArr CreatedObjects { get; set; }
        bool Updateable { get; set; }
        AstObjectsArr CreateObjectsArray();
        Role CreateRole(string name);
        StraightBeam CreateStraightBeam(string sectionClass, string sectionName, IRole role, IPoint3d startPoint, IPoint3d endPoint, ICS3d cs);
        Bolt CreateBoltInfinitMid(IRole role, string grade, string boltType, double distanceX, double distanceY, int countX, int countY, double diameter, ICS3d cs);
        BoltHoleDefinition CreateBoltHoleParameter();
        Weld CreateWeld(IRole role, eWeldType weldType, double size, IPoint3d point, ICS3d cs);
        Plate CreatePlateRectangular(IRole role, double length, double width, double thickness, ICS3d cs);
        SpecialPart CreateSpecialPart(IRole role, double scale, string blockName, ICS3d cs);
        StructuralBox CreateStructuralBox(ICS3d cs, double depth, double length, double width);
        CS3d GetUCS();
        astColor CreateAstColor(eAstColorMethod method);
        void FocusToAcad();
        RulePage CreateRulePage();
        void SaveData(IRule rule);
        void LoadData(IRule rule);
        void UpdateDrivenConstruction();
    }

    public partial interface Joint : IJoint
    {
    }

    public partial class JointClass : Joint
    {
        readonly List<AstObjectClass> m_construction = new List<AstObjectClass>();
        FilerClass m_data;
        bool m_building;
        bool m_updateRequested;

        public JointClass()
        {
            InputObjects = new AstObjectsArrClass();
            CreatedObjects = new AstObjectsArrClass();
            Updateable = true;
            Ucs = M.CS(new[] { 0.0, 0.0, 0.0 }, new[] { 1.0, 0.0, 0.0 }, new[] { 0.0, 1.0, 0.0 }, new[] { 0.0, 0.0, 1.0 });
        }

        /// <summary>The joint whose rule is building now: features added to any beam belong to it.</summary>
        [ThreadStatic] static JointClass s_building;
        internal static JointClass Building { get { return s_building; } }

        /// <summary>The rule that drives the joint (set by the host).</summary>
        public IRule Rule { get; set; }

        /// <summary>The user coordinate system GetUCS answers (the world's unless the host sets one).</summary>
        public CS3d Ucs { get; set; }

        public AstObjectsArr InputObjects { get; set; }
        public AstObjectsArr CreatedObjects { get; set; }
        public bool Updateable { get; set; }

        /// <summary>Every object the rule created in its last build, features included, in order.</summary>
        public IList<AstObjectClass> Construction { get { return m_construction.AsReadOnly(); } }

        /// <summary>Number of times the construction was (re)built.</summary>
        public int BuildCount { get; private set; }

        /// <summary>The rule's saved data (null before the first SaveData).</summary>
        public FilerClass SavedData { get { return m_data; } set { m_data = value; } }

        /// <summary>Set when the rule asked the host to bring the CAD window to the front.</summary>
        public bool Focused { get; private set; }

        internal void Record(AstObjectClass obj)
        {
            obj.OwnerJoint = this;
            m_construction.Add(obj);
        }

        T Created<T>(T obj, IRole role) where T : AstObjectClass
        {
            obj.RoleObject = role;
            Record(obj);
            return obj;
        }

        public AstObjectsArr CreateObjectsArray() { return new AstObjectsArrClass(); }
        public Role CreateRole(string name) { return new RoleClass(name); }
        public BoltHoleDefinition CreateBoltHoleParameter() { return new BoltHoleDefinitionClass(); }
        public astColor CreateAstColor(eAstColorMethod method) { return new astColorClass(method); }
        public RulePage CreateRulePage() { return new RulePageClass(); }
        public void FocusToAcad() { Focused = true; }

        public CS3d GetUCS()
        {
            CS3d cs = new CS3dClass();
            cs.setFrom(Ucs);
            return cs;
        }

        public StraightBeam CreateStraightBeam(string sectionClass, string sectionName, IRole role, IPoint3d startPoint, IPoint3d endPoint, ICS3d cs)
        {
            return Created(new StraightBeamClass(sectionClass, sectionName, startPoint, endPoint, cs), role);
        }

        public Bolt CreateBoltInfinitMid(IRole role, string grade, string boltType, double distanceX, double distanceY, int countX, int countY, double diameter, ICS3d cs)
        {
            return Created(new BoltClass(grade, boltType, distanceX, distanceY, countX, countY, diameter, cs), role);
        }

        public Weld CreateWeld(IRole role, eWeldType weldType, double size, IPoint3d point, ICS3d cs)
        {
            return Created(new WeldClass(weldType, size, point, cs), role);
        }

        public Plate CreatePlateRectangular(IRole role, double length, double width, double thickness, ICS3d cs)
        {
            return Created(new PlateClass(length, width, thickness, cs), role);
        }

        public SpecialPart CreateSpecialPart(IRole role, double scale, string blockName, ICS3d cs)
        {
            return Created(new SpecialPartClass(scale, blockName, cs), role);
        }

        public StructuralBox CreateStructuralBox(ICS3d cs, double depth, double length, double width)
        {
            return Created(new StructuralBoxClass(cs, depth, length, width), null);
        }

        public void SaveData(IRule rule)
        {
            FilerClass data = new FilerClass();
            rule.OutField(data);
            m_data = data;
        }

        /// <summary>Gives the rule its saved data again (nothing when none was saved).</summary>
        public void LoadData(IRule rule)
        {
            if (m_data == null)
                return;
            m_data.Rewind();
            rule.InField(m_data);
        }

        /// <summary>Rebuilds the construction, unless the rule made the joint not updateable.</summary>
        public void UpdateDrivenConstruction()
        {
            if (!Updateable)
                return;
            if (m_building)
            {
                m_updateRequested = true;
                return;
            }
            Build();
        }

        /// <summary>The host's (re)build: drops the previous construction (objects and the features
        /// it added to other objects) and runs the rule's CreateObjects, again when the rule asked
        /// for an update while it was building.</summary>
        public void Build()
        {
            if (Rule == null)
                throw new InvalidOperationException("The joint has no rule.");
            m_building = true;
            JointClass outer = s_building;
            s_building = this;
            try
            {
                int passes = 0;
                do
                {
                    m_updateRequested = false;
                    ClearConstruction();
                    BuildCount++;
                    Rule.CreateObjects();
                }
                while (m_updateRequested && ++passes < 3);
            }
            finally
            {
                m_building = false;
                s_building = outer;
            }
        }

        void ClearConstruction()
        {
            foreach (AstObjectClass obj in m_construction)
            {
                FeatureClass feature = obj as FeatureClass;
                StraightBeamClass beam = feature != null ? feature.Owner as StraightBeamClass : null;
                if (beam != null)
                    beam.RemoveFeature(feature);
                foreach (IAstObject other in obj.Connections)
                {
                    AstObjectClass o = other as AstObjectClass;
                    if (o != null)
                        o.Connections.Remove(obj);
                }
            }
            m_construction.Clear();
            CreatedObjects = new AstObjectsArrClass();
        }
    }
}
