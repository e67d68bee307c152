namespace Jalnoto.Ucum.Model
{
    using System.Collections.Generic;

    /// <summary>
    /// The concepts of one kind of a <see cref="UcumModel"/>, kept in the order of the
    /// definitions and found by their case sensitive code.
    /// </summary>
    internal class ConceptCollection<T> where T : Concept
    {
        Dictionary<string, T> m_ByCode = new Dictionary<string, T>();
        List<T> m_Items = new List<T>();

        /// <summary>The codes of all concepts (a live collection).</summary>
        public IEnumerable<string> UnitCodes {
            get { return m_ByCode.Keys; }
        }

        /// <summary>All concepts in definition order.</summary>
        public IList<T> Items {
            get { return m_Items; }
        }

        /// <summary>Whether a concept with the code exists.</summary>
        public bool ContainsCode(string code)
        {
            return code != null && m_ByCode.ContainsKey(code);
        }

        /// <summary>The concept with the code, or null.</summary>
        public T GetByCode(string code)
        {
            T item;
            if (code != null && m_ByCode.TryGetValue(code, out item))
                return item;
            return null;
        }

        /// <summary>Adds a concept; a code may only occur once.</summary>
        public void Add(T item)
        {
            m_ByCode.Add(item.Code, item);
            m_Items.Add(item);
        }
    }
}
