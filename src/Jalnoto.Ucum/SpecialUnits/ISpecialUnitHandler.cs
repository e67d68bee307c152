using System;

namespace Jalnoto.Ucum.SpecialUnits
{
    /// <summary>
    /// interface for special 'units' like Celcius or pH.
    /// </summary>
    interface ISpecialUnitHandler
    {
        /// <summary>
        /// the custom ucum code for this special unit, like [pH]
        /// </summary>
        string Code { get; }
        
        /// <summary>
        ///  the UCUM unit to which this special unit corrsponding to, like mol/l for pH
        /// </summary>
        string BaseUnit { get; }
        /// <summary>
        /// Conversion factor from this custom code into the original UCUM code
        /// </summary>
        decimal ConvFactor { get; }
        /// <summary>
        /// Conversion method chosen to do conversion
        /// </summary>
        ConversionMethod ConvMethod { get; }
        /// <summary>
        /// required only when the ConvMethod is set to Add
        /// </summary>
        decimal ConvMethodIdentity { get; }
        /// <summary>
        /// Convert the value in this Special unit into value in specific unit
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        decimal ConvertTo(decimal value);
        /// <summary>
        /// convert to the value into this special unit from specific unit
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        decimal ConvertFrom(decimal value);

    }
}
