#define CODE_ANALYSIS

namespace Jalnoto.Ucum.Exceptions
{
	using System;
	using System.Diagnostics.CodeAnalysis;
	using System.Runtime.InteropServices;
	/// <summary>
	/// This exception indicates a problem with a handler which is to perform a manipulation on a special unit.
	/// </summary>
	[Guid("AE15260F-E26A-43a0-BC1B-3A99B1ECCC3E")]
	[SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
	public class UcumHandlerException : UcumBusinessException {
		#region constructors

		/// <summary>
		/// Constructs an instance of the current class.
		/// </summary>
		public UcumHandlerException()
			: base()
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		public UcumHandlerException(string message)
			: base(message)
		{ }
		/// <summary>
		/// Constructs an instance of the current class with a specified message string
		/// and reference to the causing exception.
		/// </summary>
		/// <param name="message">The message string of the exception.</param>
		/// <param name="causingException">The exception which caused the current exception.</param>
		public UcumHandlerException(string message, Exception causingException)
			: base(message, causingException)
        { }
        #endregion
	}
}
