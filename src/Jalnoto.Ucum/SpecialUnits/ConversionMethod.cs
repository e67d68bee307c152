namespace Jalnoto.Ucum.SpecialUnits
{
    /// <summary>
    /// How a special unit handler converts a value into its base unit.
    /// </summary>
    enum ConversionMethod
    {
        /// <summary>
        /// base value = value * ConvFactor
        /// </summary>
        Multiply,
        /// <summary>
        /// base value = (value + ConvMethodIdentity) * ConvFactor, e.g. Celsius to Kelvin
        /// </summary>
        Add,
        /// <summary>
        /// base value = 10^(-value) * ConvFactor, e.g. pH to mol/l
        /// </summary>
        NegativeLog10
    }
}
