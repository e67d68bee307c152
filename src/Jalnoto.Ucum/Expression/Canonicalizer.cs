/*
 * Turns parsed unit expressions into one factor and a set of base-unit exponents. GetCanonical
 * walks a term chain from left to right and folds each component into a single running Canonical.
 * Symbols bring in their unit's form through GetUnitCanonical. That method parses the unit's
 * definition text with the same parser and recurses until only base units remain. Resolved unit
 * forms are cached by code. The list of codes being resolved turns a definition that leads back to
 * itself into an error instead of endless recursion.
 */
namespace Jalnoto.Ucum.Expression
{
    using System;
    using System.Collections.Generic;
    using Jalnoto.Ucum.Exceptions;
    using Jalnoto.Ucum.Model;
    using Jalnoto.Ucum.Parsers;
    using Jalnoto.Ucum.SpecialUnits;

    /// <summary>
    /// Reduces parsed unit expressions to their <see cref="Canonical"/> form: prefixes and defined
    /// units are resolved recursively down to the base units. A special unit counts as its
    /// function unit times the function value (e.g. [degF] as 5 K/9), which is right for
    /// comparing units but not for converting values (see the special unit handlers).
    /// </summary>
    internal class Canonicalizer
    {
        UcumModel m_Model;
        ExpressionParser m_Parser;
        /// <summary>
        /// Forms of defined and special units, by code. An entry is written only after its
        /// definition has fully resolved, and callers share it, so they combine it into a new form
        /// instead of changing it.
        /// </summary>
        Dictionary<string, Canonical> m_UnitCache = new Dictionary<string, Canonical>();
        /// <summary>
        /// Codes whose definitions are being resolved at this moment, used only to detect a unit
        /// that refers to itself.
        /// </summary>
        List<string> m_Resolving = new List<string>();

        public Canonicalizer(UcumModel model)
        {
            m_Model = model;
            m_Parser = new ExpressionParser(model);
        }

        /// <summary>Parses an expression (UcumParsingException on failure).</summary>
        public Term Parse(string expression)
        {
            return m_Parser.Parse(expression);
        }

        /// <summary>The canonical form of a parsed expression.</summary>
        public Canonical GetCanonical(Term term)
        {
            Canonical result = new Canonical(1.0);
            // The operator stored on a term applies to the next term's component, so the flag is
            // set after each step. For m/s2 the first term holds m and Division, so s2 is divided
            // out. Operators bind left to right: kg/m.s divides by m and then multiplies s back
            // in. A leading solidus is a term without a component, so only its Division flag takes
            // effect.
            bool divide = false;
            for (Term t = term; t != null; t = t.Next) {
                if (t.Component != null)
                    result.Combine(GetCanonical(t.Component), divide);
                divide = t.Op == Operator.Division;
            }
            return result;
        }

        /// <summary>The special unit symbols of a parsed expression, parentheses included.</summary>
        public List<Symbol> FindSpecialSymbols(Term term)
        {
            List<Symbol> found = new List<Symbol>();
            for (Term t = term; t != null; t = t.Next) {
                // Only symbols and parenthesized terms are searched, and the list keeps the order
                // of the expression.
                Symbol symbol = t.Component as Symbol;
                if (symbol != null && symbol.Unit is AbstractSpecialUnit)
                    found.Add(symbol);
                else if (t.Component is Term)
                    found.AddRange(FindSpecialSymbols((Term)t.Component));
            }
            return found;
        }

        private Canonical GetCanonical(Component component)
        {
            if (component is Term)
                return GetCanonical((Term)component);
            if (component is Factor)
                return new Canonical(((Factor)component).Value);
            // An annotation standing alone counts as the unitless 1.
            if (component is Annotation)
                return new Canonical(1.0);
            Symbol symbol = (Symbol)component;
            Canonical unit = GetUnitCanonical(symbol.Unit);
            // The prefix factor goes in before the power, so both are raised. For km2 with a
            // prefix value of 1000, the Value becomes 1000^2 = 1e6 and m gets exponent 2.
            Canonical result = new Canonical(symbol.Prefix != null ? symbol.Prefix.Value : 1.0);
            result.Combine(unit, false);
            result.Power(symbol.Exponent);
            return result;
        }

        private Canonical GetUnitCanonical(UnitConcept unit)
        {
            // A base unit is its own canonical form, so it is built fresh each time and never
            // cached.
            if (unit is BaseUnit)
                return Canonical.ForBaseUnit(unit.Code);
            Canonical cached;
            if (m_UnitCache.TryGetValue(unit.Code, out cached))
                return cached;
            // Reaching a code that is already on the resolving list means its definition leads
            // back to it.
            if (m_Resolving.Contains(unit.Code))
                throw new UcumDefinitionException(String.Format("The definition of unit {0} refers to itself", unit.Code));
            m_Resolving.Add(unit.Code);
            try {
                AbstractSpecialUnit special = unit as AbstractSpecialUnit;
                DefinedUnit defined = (DefinedUnit)unit;
                // A special unit is reduced through its function unit and function value. A
                // defined unit is reduced through its definition expression and factor.
                string expression = special != null ? special.FunctionUnit : defined.Unit;
                double value = special != null ? special.FunctionValue : defined.Value;
                Term term;
                try {
                    term = m_Parser.Parse(expression);
                }
                catch (UcumParsingException ex) {
                    // A parse failure inside a definition is reported as a definition error that
                    // names the unit being resolved.
                    throw new UcumDefinitionException(String.Format("The definition of unit {0} is invalid: {1}", unit.Code, ex.Message), ex);
                }
                Canonical result = GetCanonical(term);
                // The definition's factor scales the form of its expression. A unit defined as
                // 1000 times m gets Value 1000 and m with exponent 1.
                result.Value *= value;
                m_UnitCache[unit.Code] = result;
                return result;
            }
            finally {
                // The code is removed in finally, so a failed resolution does not leave it marked
                // and cause a later lookup to report a false self-reference.
                m_Resolving.Remove(unit.Code);
            }
        }
    }
}
