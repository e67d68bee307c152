#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	
	/// <summary>
	/// This exception indicates a problem with processing a request on the UCUM infrastructure.
	/// </summary>
    [Guid("C09876B3-C556-4d1c-BE7F-C0B0CB6FF949")]
    [SuppressMessage("Microsoft.Usage", "CA2237:MarkISerializableTypesWithSerializable")]
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
	public class UcumBusinessException : Exception
	{
		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumBusinessException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumBusinessException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumBusinessException(string message, Exception causingException)
            : base(message, causingException)
		{ }
	}
}
