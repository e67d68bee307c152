#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	/// <summary>
	/// Signals in an abstract way a problem with converting a term into another based on magnitudes or function conversions.
	/// </summary>
	[Guid("B9FE03C0-5F35-48bc-8348-48A56A902633")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	public class UcumConversionException : UcumBusinessException
	{
		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumConversionException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumConversionException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumConversionException(string message, Exception causingException)
			: base(message, causingException)
        { }
	}
}
