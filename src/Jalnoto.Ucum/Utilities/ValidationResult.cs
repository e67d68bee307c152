namespace Jalnoto.Ucum.Utilities
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    /// <summary>
    /// This class stores the result of a validation performed on an <code>UcumModel</code> 
    /// instance or parts of it.
    /// </summary>
    [Guid("08AC6360-37FB-4db4-98FA-831206F94254")]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    public class ValidationResult
	{
		#region Attributes

		List<string> m_Errors = new List<string>();
        #endregion

        #region Getter/Setter
        /// <summary>
		/// Gets the error description of all errors found within the 
		/// <code>UcumModel</code> being actually validated as a list of strings.
		/// </summary>
		public List<string> ValidationErrors {
			// The live list is returned, so callers can add or remove errors and change Success.
			get { return m_Errors; }
		}
		/// <summary>
		/// Gets the success state of validation. If the result is <code>true</code>
		/// then no error details are available, otherwise the result is <code>false</code>.
		/// </summary>
		public bool Success {
			// Success is true whenever the list is empty, so a result with no checks run also
			// reports success.
			get { return ((m_Errors == null) || (m_Errors.Count == 0)); }
		}
        #endregion

		#region Methods
		/// <summary>
		/// Converts the <code>ValidationErrors</code> property of the current instance into a string array.
		/// </summary>
		/// <returns>A string array containing all validation errors.</returns>
		public string[] GetValidationErrorsAsArray() {
			// Returns a copy; changes to the array do not affect the stored errors.
			return m_Errors.ToArray();
		}

		/// <summary>
		/// Convenience method to add a error to the validation errors list
		/// </summary>
		/// <param name="error"> New error to be reported </param>
		internal void AddError(string error) {
			m_Errors.Add(error);
		}

		/// <summary>
		/// Convenience method to add a list of errors to the validation errors list
		/// </summary>
		/// <param name="errors"> New errors to be reported </param>
		internal void AddErrorList(List<string> errors) {
			// A null list is ignored rather than treated as an error, and duplicate messages are
			// kept as they are.
			if (errors != null)
				m_Errors.AddRange(errors);
		}
		#endregion
	}
}
