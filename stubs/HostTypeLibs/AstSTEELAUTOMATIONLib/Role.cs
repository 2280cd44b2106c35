// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): Role, the name and class
// a joint gives the objects it creates, with the edit state of each attribute (Role.Attribute(code)).
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IRole
    {
        string Name { get; set; }
        eClassType ClassType { get; set; }
        RoleAttributes Attribute { get; }
    }

    public partial interface Role : IRole
    {
    }

    public partial class RoleClass : Role
    {
        readonly RoleAttributes m_attributes = new RoleAttributes();

        public RoleClass(string name)
        {
            Name = name;
        }

        public string Name { get; set; }
        public eClassType ClassType { get; set; }
        public RoleAttributes Attribute { get { return m_attributes; } }

        public override string ToString() { return Name; }
    }

    /// <summary>The attribute values of a role, by attribute code (0 when never set).</summary>
    public partial class RoleAttributes
    {
        readonly Dictionary<eAttributeCodes, int> m_values = new Dictionary<eAttributeCodes, int>();

        public int this[eAttributeCodes code]
        {
            get { int value; m_values.TryGetValue(code, out value); return value; }
            set { m_values[code] = value; }
        }

        public int Count { get { return m_values.Count; } }
    }
}
