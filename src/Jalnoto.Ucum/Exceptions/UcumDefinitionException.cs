#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	/// <summary>
	/// This exception indicates a general problem with handling an UCUM definition
	/// or a UCUM object model due to a definition error.
	/// </summary>
	/// <description>This exception indicates a general problem with handling the UCUM object model,
	/// other than within the borders of business exceptions (<code>UcumBusinessException</code>).</description>
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	[Guid("2F80FB25-9A6B-49d8-A1B7-E9A90750B750")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class UcumDefinitionException : UcumTechnicalException {
		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumDefinitionException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumDefinitionException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumDefinitionException(string message, Exception causingException)
			: base(message, causingException)
		{ }
	}
}
