using System.Diagnostics.CodeAnalysis;

namespace Jalnoto.Ucum.Model
{
    /// <summary>
    /// Defines the type of concept a UCUM element represents.
    /// </summary>
	public enum ConceptKind
	{
        /// <summary>
        /// The concept is a 'Prefix'
        /// </summary>
		Prefix,
        /// <summary>
        /// The concept is a 'Base Unit'
        /// </summary>
        [SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
		Baseunit,
        /// <summary>
        /// The concept is simply a 'Unit'
        /// </summary>
		Unit
	}
}
