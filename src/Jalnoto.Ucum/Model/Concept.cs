namespace Jalnoto.Ucum.Model
{
    using System.Collections.Generic;

    /// <summary>
    /// A concept of the UCUM definitions: a prefix, a base unit or a (defined) unit.
    /// </summary>
    internal abstract class Concept
    {
        List<string> m_Names = new List<string>();

        /// <summary>
        /// Creates a concept of the given kind and case sensitive code.
        /// </summary>
        protected Concept(ConceptKind kind, string code)
        {
            Kind = kind;
            Code = code;
        }

        /// <summary>The kind of the concept.</summary>
        public ConceptKind Kind { get; private set; }
        /// <summary>The case sensitive code (c/s), e.g. "mol".</summary>
        public string Code { get; private set; }
        /// <summary>The case insensitive code (c/i), e.g. "MOL".</summary>
        public string CodeUC { get; set; }
        /// <summary>The print symbol, if any.</summary>
        public string PrintSymbol { get; set; }
        /// <summary>All names of the concept.</summary>
        public List<string> Names {
            get { return m_Names; }
        }
        /// <summary>The first name, or the code when the concept has no name.</summary>
        public string Name {
            get { return m_Names.Count > 0 ? m_Names[0] : Code; }
        }
    }

    /// <summary>
    /// A prefix such as k (kilo) with its value.
    /// </summary>
    internal class Prefix : Concept
    {
        public Prefix(string code, double value) : base(ConceptKind.Prefix, code)
        {
            Value = value;
        }

        /// <summary>The factor the prefix stands for, e.g. 1000 for k.</summary>
        public double Value { get; private set; }
    }

    /// <summary>
    /// Common part of base units and defined units: the units a symbol of an expression refers to.
    /// </summary>
    internal abstract class UnitConcept : Concept
    {
        protected UnitConcept(ConceptKind kind, string code) : base(kind, code) { }

        /// <summary>The property measured, e.g. length.</summary>
        public string Property { get; set; }
        /// <summary>Whether the unit may carry a prefix.</summary>
        public abstract bool IsMetric { get; }
    }

    /// <summary>
    /// One of the seven base units, e.g. m for the dimension L.
    /// </summary>
    internal class BaseUnit : UnitConcept
    {
        public BaseUnit(string code, string dim) : base(ConceptKind.Baseunit, code)
        {
            Dim = dim;
        }

        /// <summary>The dimension symbol, e.g. L.</summary>
        public string Dim { get; private set; }

        public override bool IsMetric {
            get { return true; }
        }
    }

    /// <summary>
    /// A unit defined by a value and a unit expression, e.g. N = 1 kg.m/s2.
    /// </summary>
    internal class DefinedUnit : UnitConcept
    {
        bool m_Metric;

        public DefinedUnit(string code, bool isMetric) : base(ConceptKind.Unit, code)
        {
            m_Metric = isMetric;
        }

        public override bool IsMetric {
            get { return m_Metric; }
        }
        /// <summary>The class of the unit, e.g. si or customary.</summary>
        public string Class { get; set; }
        /// <summary>The unit expression the unit is defined by.</summary>
        public string Unit { get; set; }
        /// <summary>The factor applied to <see cref="Unit"/>.</summary>
        public double Value { get; set; }
    }
}
