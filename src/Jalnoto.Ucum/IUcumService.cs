using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Jalnoto.Ucum.Model;
using Jalnoto.Ucum.Utilities;

namespace Jalnoto.Ucum
{
    /// <summary>
    /// Defines the contract for any consuming (client) project that can parse UCUM into a typed set of UCUM objects.
    /// </summary>
    [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
    [Guid("1DE89878-C80B-49b5-8A9B-888FBC02E90C")]
    public interface IUcumService
    {
        /// <summary>
        /// Returns version, last revision date and revision history of the underlying UCUM (http://unitsofmeasure.org/ucum.html)
        /// </summary>
        /// <returns>UcumVersionDetails object containing all required identification information</returns>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
        UcumVersionDetails UcumIdentification();

        /// <summary>
        /// Validates that the supplied unit is known to the underlying UCUM (http://unitsofmeasure.org/ucum.html)
        /// </summary>
        /// <param name="unit">UCUM code to validate</param>
        /// <returns>ValidationResult object, where a IsValid property value of true indicates a successful validation</returns>
        ValidationResult Validate(string unit);

        /// <summary>
        /// Determines if the canonical forms of the two supplied UCUM codes match - meaning they are commensurable.
        /// </summary>
        /// <param name="unit1">First UCUM code</param>
        /// <param name="unit2">Second UCUM code</param>
        /// <returns>ValidationResult object, where a IsValid property value of true indicates the codes are commensurable</returns>
        ValidationResult ValidateCanonicalsMatch(string unit1, string unit2);

        /// <summary>
        /// Attempts a conversion of the supplied value, which is assumed to be in the supplied source unit,
        /// into the target unit.
        /// </summary>
        /// <param name="value">Value to convert</param>
        /// <param name="sourceUnit">Valid UCUM code that identifies the unit of the value to convert</param>
        /// <param name="destUnit">Valid UCUM code that identifies the unit into which to convert the supplied value</param>
        /// <returns>The converted value</returns>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
        decimal Convert(decimal value, string sourceUnit, string destUnit);

        /// <summary>
        /// Returns a collection of all supported/known UCUM codes. Use this method when the
        /// returned collection will be iterated over using a "foreach" loop
        /// </summary>
        /// <returns>All known UCUM codes as a <see cref="List{T}">List&lt;string&gt;</see></returns>
        List<string> GetAllKnownUnits();

        /// <summary>
        /// Returns an array of all supported/known UCUM codes. Use this method when you require an array
        /// to allow assignment to Excel cells or similar.
        /// </summary>
        /// <returns>All known UCUM codes as an array of strings</returns>
        string[] GetAllKnownUnitsAsArray();

        /// <summary>
        /// Returns a collection of all supported/known UCUM unit names. Use this method when the
        /// returned collection will be iterated over using a "foreach" loop
        /// </summary>
        /// <returns>All known UCUM unit names as a <see cref="List{T}">List&lt;string&gt;</see></returns>
        List<string> GetAllKnownUnitNames();

        /// <summary>
        /// Returns an array of all supported/known UCUM unit names.
        /// </summary>
        /// <returns>All known UCUM unit names as an array of strings</returns>
        string[] GetAllKnownUnitNamesAsArray();

    }
}
