#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	/// <summary>
	/// This exception indicates a problem with processing a request on the UCUM XML Parser Library.
	/// Since it is derived from <code>UcumBusinessException</code>, this exception indicates a problem of
	/// imported data.
	/// </summary>
	[Guid("E09E6385-4834-43ec-8C06-2546A644CD1C")]
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class UcumParsingException : UcumBusinessException {
        #region constructors

		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumParsingException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumParsingException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumParsingException(string message, Exception causingException)
			: base(message, causingException)
        { }
        #endregion
    }
}
