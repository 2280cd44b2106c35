// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): IAstObject, an object of
// the model (beam, plate, bolt pattern, weld, hole pattern, feature), and IEqualPartObject, the part
// data of beams, plates and special parts. AstObjectClass is the common base of the stand-in's model
// objects: an id, the role that made it, its class for IsKindOf, and its kind name for listings.
using System;
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstObject
    {
        int Id { get; }
        eClassType Type { get; }
        bool IsKindOf(eClassType classType);
        IRole RoleObject { get; }
        astColor Color { get; set; }
    }

    public partial interface AstObject : IAstObject
    {
    }

    public partial interface IEqualPartObject : IAstObject
    {
        string Material { get; set; }
        string Coating { get; set; }
        string Denotation { get; set; }
        string Note { get; set; }
        string ItemNumber { get; set; }
        bool IsMainPart { get; set; }
        string MainPartPrefix { get; set; }
        string Assembly { get; set; }
        bool SinglePart { get; set; }
        bool MainPartUsedForBOM { get; set; }
        bool MainPartUsedForNumbering { get; set; }
        bool SinglePartUsedForBOM { get; set; }
        bool SinglePartUsedForNumbering { get; set; }
        bool Numbering { get; set; }
        double Weight { get; set; }
        eAssembleLocation AssemblyLocation { get; set; }
        AstObjectsArr GetConnectedObjects();
    }

    public abstract partial class AstObjectClass : AstObject
    {
        static int s_nextId;
        readonly int m_id = ++s_nextId;

        /// <summary>The joint that created the object (null for objects of the host's model file).</summary>
        public JointClass OwnerJoint { get; internal set; }

        /// <summary>Objects this one is joined to by bolts and welds.</summary>
        internal readonly List<IAstObject> Connections = new List<IAstObject>();

        public int Id { get { return m_id; } }
        public IRole RoleObject { get; set; }

        /// <summary>The colour the object is highlighted with (null: its layer's colour).</summary>
        public astColor Color { get; set; }

        /// <summary>Name of the object kind, as the host lists it.</summary>
        public abstract string KindName { get; }

        /// <summary>The classes the object belongs to (its own class and the more general ones).</summary>
        protected abstract int[] Kinds { get; }

        /// <summary>The object's own class.</summary>
        public eClassType Type { get { return (eClassType)Kinds[0]; } }

        public bool IsKindOf(eClassType classType)
        {
            if ((int)classType == (int)eClassType.kObject)
                return true;
            return Array.IndexOf(Kinds, (int)classType) >= 0;
        }

        internal static void Join(IAstObject a, IAstObject b)
        {
            AstObjectClass oa = a as AstObjectClass, ob = b as AstObjectClass;
            if (oa != null && !oa.Connections.Contains(b))
                oa.Connections.Add(b);
            if (ob != null && !ob.Connections.Contains(a))
                ob.Connections.Add(a);
        }

        public override string ToString()
        {
            return KindName + " #" + Id + (RoleObject != null ? " role " + RoleObject.Name : "");
        }
    }

    /// <summary>Part data of beams, plates and special parts.</summary>
    public abstract partial class EqualPartObjectClass : AstObjectClass, IEqualPartObject
    {
        protected EqualPartObjectClass()
        {
            Material = "";
            Coating = "";
            Denotation = "";
            Note = "";
            ItemNumber = "";
            MainPartPrefix = "";
            Assembly = "";
            Numbering = true;
            MainPartUsedForBOM = true;
            MainPartUsedForNumbering = true;
            SinglePartUsedForBOM = true;
            SinglePartUsedForNumbering = true;
        }

        public string Material { get; set; }
        public string Coating { get; set; }
        public string Denotation { get; set; }
        public string Note { get; set; }
        public string ItemNumber { get; set; }
        public bool IsMainPart { get; set; }
        public string MainPartPrefix { get; set; }
        public bool SinglePart { get; set; }
        public string Assembly { get; set; }
        public bool MainPartUsedForBOM { get; set; }
        public bool MainPartUsedForNumbering { get; set; }
        public bool SinglePartUsedForBOM { get; set; }
        public bool SinglePartUsedForNumbering { get; set; }
        public bool Numbering { get; set; }
        public eAssembleLocation AssemblyLocation { get; set; }

        /// <summary>Steel volume in mm3; the weight follows from it unless set.</summary>
        protected abstract double Volume { get; }

        double m_weight = double.NaN;

        /// <summary>Weight in kg (steel, 7850 kg/m3) unless the rule set one.</summary>
        public double Weight
        {
            get { return double.IsNaN(m_weight) ? Volume * 7.85e-6 : m_weight; }
            set { m_weight = value; }
        }

        public AstObjectsArr GetConnectedObjects()
        {
            AstObjectsArrClass result = new AstObjectsArrClass();
            foreach (IAstObject connection in Connections)
            {
                AstObjectClass joiner = connection as AstObjectClass;
                if (!result.Contains(connection))
                    result.Add(connection);
                // Bolts and welds are listed, and lead on to the parts they join.
                if (joiner is BoltClass || joiner is WeldClass)
                {
                    foreach (IAstObject other in joiner.Connections)
                        if (other != this && !result.Contains(other))
                            result.Add(other);
                }
            }
            return result;
        }
    }
}
