namespace Jalnoto.Ucum.Model
{
    using Jalnoto.Ucum.SpecialUnits;

    /// <summary>
    /// The UCUM definitions loaded from an essence file: prefixes, base units, defined units
    /// and special units.
    /// </summary>
    internal class UcumModel
    {
        ConceptCollection<Prefix> m_Prefixes = new ConceptCollection<Prefix>();
        ConceptCollection<BaseUnit> m_BaseUnits = new ConceptCollection<BaseUnit>();
        ConceptCollection<DefinedUnit> m_DefinedUnits = new ConceptCollection<DefinedUnit>();
        ConceptCollection<AbstractSpecialUnit> m_SpecialUnits = new ConceptCollection<AbstractSpecialUnit>();

        public UcumModel(UcumVersionDetails version)
        {
            Version = version;
        }

        /// <summary>Version, revision and revision date of the definitions.</summary>
        public UcumVersionDetails Version { get; private set; }
        /// <summary>The prefixes, e.g. k.</summary>
        public ConceptCollection<Prefix> Prefixes {
            get { return m_Prefixes; }
        }
        /// <summary>The seven base units.</summary>
        public ConceptCollection<BaseUnit> BaseUnits {
            get { return m_BaseUnits; }
        }
        /// <summary>The units defined by a value and a unit expression (not special).</summary>
        public ConceptCollection<DefinedUnit> DefinedUnits {
            get { return m_DefinedUnits; }
        }
        /// <summary>The special units, converted by a function rather than a factor.</summary>
        public ConceptCollection<AbstractSpecialUnit> SpecialUnits {
            get { return m_SpecialUnits; }
        }

        /// <summary>
        /// Finds a unit (base, defined or special) by its exact code; null when there is none.
        /// </summary>
        public UnitConcept FindUnit(string code)
        {
            UnitConcept unit = m_BaseUnits.GetByCode(code);
            if (unit == null)
                unit = m_DefinedUnits.GetByCode(code);
            if (unit == null)
                unit = m_SpecialUnits.GetByCode(code);
            return unit;
        }
    }
}
