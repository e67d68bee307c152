namespace Jalnoto.Ucum.SpecialUnits
{
    using System.Collections.Generic;
    using Jalnoto.Ucum.Model;

    /// <summary>
    /// A special unit: a unit converted by a function (e.g. Cel, [pH]) rather than by a factor.
    /// The function names its unit (e.g. K) and value as given in the essence file.
    /// </summary>
    internal abstract class AbstractSpecialUnit : DefinedUnit
    {
        List<SpecialUnit> m_UnitTerms = new List<SpecialUnit>();

        protected AbstractSpecialUnit(string code, bool isMetric) : base(code, isMetric)
        {
            Primary = true;
        }

        /// <summary>The name of the conversion function, e.g. Cel.</summary>
        public string FunctionName { get; set; }
        /// <summary>The value of the function's unit, e.g. 5 for [degF] (5 K/9).</summary>
        public double FunctionValue { get; set; }
        /// <summary>The unit of the function, e.g. K.</summary>
        public string FunctionUnit { get; set; }

        /// <summary>
        /// Whether the unit is defined directly (true for every special unit of an essence file).
        /// </summary>
        public bool Primary { get; set; }

        /// <summary>
        /// Whether the function unit itself refers to other special units.
        /// </summary>
        public bool Iterative {
            get { return m_UnitTerms.Count > 0; }
        }

        /// <summary>
        /// The special units the function unit refers to.
        /// </summary>
        public List<SpecialUnit> AsUnitTermList {
            get { return m_UnitTerms; }
        }
    }
}
