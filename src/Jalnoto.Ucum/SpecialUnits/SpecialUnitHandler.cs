/*
 * Converts numbers between one special unit and its base unit using a factor, a conversion method
 * and an additive identity set once in the constructor. ConvertTo maps a special-unit value to the
 * base unit, and ConvertFrom applies the inverse. Decimal overflow in either direction becomes a
 * UcumHandlerException.
 */
namespace Jalnoto.Ucum.SpecialUnits
{
    using System;
    using Jalnoto.Ucum.Exceptions;

    /// <summary>
    /// Converts between a special unit and its base unit by one of the <see cref="ConversionMethod"/>s.
    /// </summary>
    internal class SpecialUnitHandler : ISpecialUnitHandler
    {
        public SpecialUnitHandler(string code, string baseUnit, decimal factor, ConversionMethod method, decimal identity)
        {
            Code = code;
            BaseUnit = baseUnit;
            ConvFactor = factor;
            ConvMethod = method;
            ConvMethodIdentity = identity;
        }

        public string Code { get; private set; }
        public string BaseUnit { get; private set; }
        public decimal ConvFactor { get; private set; }
        public ConversionMethod ConvMethod { get; private set; }
        public decimal ConvMethodIdentity { get; private set; }

        public decimal ConvertTo(decimal value)
        {
            try {
                switch (ConvMethod) {
                    case ConversionMethod.Add:
                        // For Cel, 37 gives (37 + 273.15) * 1 = 310.15. For [degF], 98.6 gives
                        // (98.6 + 459.67) * 5/9 = 310.15.
                        return (value + ConvMethodIdentity) * ConvFactor;
                    case ConversionMethod.NegativeLog10:
                        // The power is computed in double. For [pH], 7 gives 1e-7. A result too
                        // large for decimal, such as 10^400 (infinity as a double), makes the cast
                        // throw OverflowException.
                        return (decimal)Math.Pow(10.0, -(double)value) * ConvFactor;
                    default:
                        return value * ConvFactor;
                }
            }
            catch (OverflowException ex) {
                throw new UcumHandlerException(String.Format("The value {0} {1} cannot be converted into {2}", value, Code, BaseUnit), ex);
            }
        }

        public decimal ConvertFrom(decimal value)
        {
            try {
                switch (ConvMethod) {
                    case ConversionMethod.Add:
                        // This inverts the Add case: 310.15 / 1 - 273.15 = 37 for Cel.
                        return value / ConvFactor - ConvMethodIdentity;
                    case ConversionMethod.NegativeLog10:
                        // The logarithm has no real value at zero or below, so such values are
                        // rejected before the cast.
                        if (value <= 0)
                            throw new UcumHandlerException(String.Format("{0} is only defined for values above 0 {1}, not {2}", Code, BaseUnit, value));
                        // This inverts the NegativeLog10 case: 1e-7 / 1 gives -log10 = 7.
                        return (decimal)(-Math.Log10((double)(value / ConvFactor)));
                    default:
                        return value / ConvFactor;
                }
            }
            catch (OverflowException ex) {
                throw new UcumHandlerException(String.Format("The value {0} {1} cannot be converted into {2}", value, BaseUnit, Code), ex);
            }
        }
    }
}
