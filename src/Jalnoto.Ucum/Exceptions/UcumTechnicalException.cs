#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	/// <summary>
	/// This exception indicates a technical problem with processing a request on the UCUM XML Parser Library.
	/// </summary>
	[Guid("C58CC752-F930-4086-B6F0-E85A628135CA")]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	[SuppressMessage("Microsoft.Usage", "CA2237:MarkISerializableTypesWithSerializable")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class UcumTechnicalException : Exception
	{
		#region constructors
		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumTechnicalException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumTechnicalException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumTechnicalException(string message, Exception causingException)
			: base(message, causingException)
        { }
        #endregion
	}
}
