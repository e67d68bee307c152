/*
 * Answers UCUM requests over the embedded definitions: checking an expression, comparing two
 * expressions by base-unit exponents, converting a decimal value, and listing unit codes and
 * names. The constructor loads the model and the special-unit handlers and validates both. Only
 * after that does it build the canonicalizer that every later call shares. The validation methods
 * collect problems in a ValidationResult, while Convert throws. A special unit that stands alone
 * is converted through its handler: the handler maps the value, the ratio of the two canonical
 * factors scales it, and the destination handler maps it back.
 */
namespace Jalnoto.Ucum.Implementation
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using Jalnoto.Ucum.Exceptions;
    using Jalnoto.Ucum.Expression;
    using Jalnoto.Ucum.Model;
    using Jalnoto.Ucum.Parsers;
    using Jalnoto.Ucum.SpecialUnits;
    using Jalnoto.Ucum.Utilities;

    /// <summary>
    /// The UCUM service on the essence definitions embedded in this assembly: validates unit
    /// expressions, compares their canonical forms and converts values between them.
    /// </summary>
    [Guid("9C3E7A51-2B64-4F0D-8E19-6A5D3C7B2F80")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class UcumEssenceService : IUcumService
    {
        #region Attributes

        UcumModel m_Model;
        /// <summary>
        /// Special-unit handlers, looked up by unit code. The validator also receives them.
        /// </summary>
        Registry m_Handlers;
        Canonicalizer m_Canonicalizer;
        #endregion

        #region Constructors
        /// <summary>
        /// Loads and validates the embedded UCUM definitions; definitions that cannot be read or
        /// do not validate are a <see cref="UcumDefinitionException"/>.
        /// </summary>
        public UcumEssenceService()
        {
            m_Model = UcumEssenceReader.LoadEmbedded();
            m_Handlers = Registry.CreateDefault();
            // Validation runs before the canonicalizer is created, so a service whose definitions
            // fail never gets a usable instance.
            ValidationResult result = new UcumValidator(m_Model, m_Handlers).validate();
            if (!result.Success)
                throw new UcumDefinitionException("The UCUM definitions are invalid: " + String.Join("; ", result.GetValidationErrorsAsArray()));
            m_Canonicalizer = new Canonicalizer(m_Model);
        }
        #endregion

        #region IUcumService
        /// <inheritdoc/>
        public UcumVersionDetails UcumIdentification()
        {
            return m_Model.Version;
        }

        /// <inheritdoc/>
        public ValidationResult Validate(string unit)
        {
            ValidationResult result = new ValidationResult();
            // Only the errors matter here, so the canonical form itself is dropped.
            TryGetCanonical(unit, result);
            return result;
        }

        /// <inheritdoc/>
        public ValidationResult ValidateCanonicalsMatch(string unit1, string unit2)
        {
            ValidationResult result = new ValidationResult();
            // Both units are reduced even when the first one fails, so one call reports the
            // problems of both.
            Canonical canonical1 = TryGetCanonical(unit1, result);
            Canonical canonical2 = TryGetCanonical(unit2, result);
            // Factors are not compared, only base-unit exponents, so m and km match.
            if (canonical1 != null && canonical2 != null && !canonical1.IsCommensurable(canonical2))
                result.AddError(String.Format("The canonical units of {0} ({1}) and {2} ({3}) do not match",
                    unit1, canonical1.UnitsText, unit2, canonical2.UnitsText));
            return result;
        }

        /// <inheritdoc/>
        public decimal Convert(decimal value, string sourceUnit, string destUnit)
        {
            // Parse errors are not caught here and leave Convert as thrown.
            Term source = m_Canonicalizer.Parse(sourceUnit);
            Term dest = m_Canonicalizer.Parse(destUnit);
            ISpecialUnitHandler sourceHandler = GetSpecialHandler(sourceUnit, source);
            ISpecialUnitHandler destHandler = GetSpecialHandler(destUnit, dest);
            // For a special unit, the canonical form comes from the handler's base unit instead of
            // the canonicalizer's form of the special unit. The canonicalizer's form folds the
            // function value in as a plain factor.
            Canonical sourceCanonical = sourceHandler != null ? GetHandlerCanonical(sourceHandler) : m_Canonicalizer.GetCanonical(source);
            Canonical destCanonical = destHandler != null ? GetHandlerCanonical(destHandler) : m_Canonicalizer.GetCanonical(dest);
            // The units must have the same base-unit exponents before any arithmetic is done.
            if (!sourceCanonical.IsCommensurable(destCanonical))
                throw new UcumConversionException(String.Format("{0} ({1}) cannot be converted into {2} ({3})",
                    sourceUnit, sourceCanonical.UnitsText, destUnit, destCanonical.UnitsText));

            decimal result = value;
            if (sourceHandler != null)
                result = sourceHandler.ConvertTo(result);
            // The linear step multiplies by the source factor and divides by the destination
            // factor. Converting 5 km to m without handlers gives 5 × 1000 / 1 = 5000.
            result = ToDecimal((double)result * sourceCanonical.Value / destCanonical.Value, value, sourceUnit, destUnit);
            if (destHandler != null)
                result = destHandler.ConvertFrom(result);
            // through double, so the result keeps 15 significant digits (212, not 211.99…)
            return ToDecimal((double)result, value, sourceUnit, destUnit);
        }

        /// <inheritdoc/>
        public List<string> GetAllKnownUnits()
        {
            // Codes and names come from the same walk over AllUnits, so the nth name belongs to
            // the nth code. A unit without a name is listed by its code.
            List<string> codes = new List<string>();
            foreach (UnitConcept unit in AllUnits())
                codes.Add(unit.Code);
            return codes;
        }

        /// <inheritdoc/>
        public string[] GetAllKnownUnitsAsArray()
        {
            return GetAllKnownUnits().ToArray();
        }

        /// <inheritdoc/>
        public List<string> GetAllKnownUnitNames()
        {
            List<string> names = new List<string>();
            foreach (UnitConcept unit in AllUnits())
                names.Add(unit.Name);
            return names;
        }

        /// <inheritdoc/>
        public string[] GetAllKnownUnitNamesAsArray()
        {
            return GetAllKnownUnitNames().ToArray();
        }
        #endregion

        #region Methods
        /// <summary>
        /// The base units, defined units and special units in the order of the definitions.
        /// </summary>
        private IEnumerable<UnitConcept> AllUnits()
        {
            // Base units come first, then defined units, then special units, each in definition
            // order.
            foreach (BaseUnit unit in m_Model.BaseUnits.Items)
                yield return unit;
            foreach (DefinedUnit unit in m_Model.DefinedUnits.Items)
                yield return unit;
            foreach (AbstractSpecialUnit unit in m_Model.SpecialUnits.Items)
                yield return unit;
        }

        /// <summary>
        /// The canonical form of a unit, or null with the problem added to the result.
        /// </summary>
        private Canonical TryGetCanonical(string unit, ValidationResult result)
        {
            // Only UcumBusinessException is turned into an error entry. Any other exception leaves
            // this method.
            try {
                return m_Canonicalizer.GetCanonical(m_Canonicalizer.Parse(unit));
            }
            catch (UcumBusinessException ex) {
                result.AddError(ex.Message);
                return null;
            }
        }

        /// <summary>
        /// The handler when the expression is a special unit on its own (e.g. Cel); null when the
        /// expression has no special unit. A special unit inside a larger expression, with a
        /// prefix or exponent, or without a handler is a UcumHandlerException.
        /// </summary>
        private ISpecialUnitHandler GetSpecialHandler(string text, Term term)
        {
            List<Symbol> specials = m_Canonicalizer.FindSpecialSymbols(term);
            // An expression without a special unit is converted by factors alone.
            if (specials.Count == 0)
                return null;
            Symbol symbol = specials[0];
            // The special unit must be the whole expression. There can be no leading solidus, no
            // parentheses, nothing after it, no prefix, and the exponent must be 1. The parser
            // drops an annotation attached to the symbol, so Cel{x} still passes.
            if (term.Component != symbol || term.Next != null || symbol.Prefix != null || symbol.Exponent != 1)
                throw new UcumHandlerException(String.Format("The special unit {0} can only be converted on its own, not as part of '{1}'", symbol.Unit.Code, text));
            // The handler is found by the code of the unit, not by the text of the expression.
            ISpecialUnitHandler handler = m_Handlers.Get(symbol.Unit.Code);
            if (handler == null)
                throw new UcumHandlerException(String.Format("There is no conversion for the special unit {0}", symbol.Unit.Code));
            return handler;
        }

        private Canonical GetHandlerCanonical(ISpecialUnitHandler handler)
        {
            try {
                // The handler's base unit is reduced like any expression, but only its parse
                // errors are rewrapped as handler errors that name the special unit.
                return m_Canonicalizer.GetCanonical(m_Canonicalizer.Parse(handler.BaseUnit));
            }
            catch (UcumParsingException ex) {
                throw new UcumHandlerException(String.Format("The base unit {0} of the special unit {1} is invalid: {2}", handler.BaseUnit, handler.Code, ex.Message), ex);
            }
        }

        private static decimal ToDecimal(double number, decimal value, string sourceUnit, string destUnit)
        {
            // Converting NaN, infinity or a magnitude beyond the decimal range to decimal would
            // throw. These cases become a conversion error that names the input value and both
            // units.
            if (Double.IsNaN(number) || Double.IsInfinity(number) || Math.Abs(number) >= (double)Decimal.MaxValue)
                throw new UcumConversionException(String.Format("{0} {1} in {2} is out of range", value, sourceUnit, destUnit));
            return (decimal)number;
        }
        #endregion
    }
}
