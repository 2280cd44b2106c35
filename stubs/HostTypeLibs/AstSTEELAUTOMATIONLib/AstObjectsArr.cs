// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): AstObjectsArr, the array
// of model objects a joint takes as input and hands back as created objects. Items come back as the
// host's VARIANTs do (dynamic), indexes from 0.
using System.Collections;
using System.Collections.Generic;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAstObjectsArr : IEnumerable
    {
        int Count { get; }
        dynamic this[object index] { get; }
        void Add(object item);
    }

    public partial interface AstObjectsArr : IAstObjectsArr
    {
    }

    public partial class AstObjectsArrClass : AstObjectsArr
    {
        readonly List<object> m_items = new List<object>();

        public AstObjectsArrClass()
        {
        }

        public AstObjectsArrClass(IEnumerable items)
        {
            if (items != null)
                foreach (object item in items)
                    m_items.Add(item);
        }

        public int Count { get { return m_items.Count; } }

        public dynamic this[object index]
        {
            get { return m_items[System.Convert.ToInt32(index)]; }
        }

        public void Add(object item)
        {
            m_items.Add(item);
        }

        public bool Contains(object item)
        {
            return m_items.Contains(item);
        }

        public IEnumerator GetEnumerator()
        {
            return m_items.GetEnumerator();
        }
    }
}
