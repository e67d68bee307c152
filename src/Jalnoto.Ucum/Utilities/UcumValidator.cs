namespace Jalnoto.Ucum.Utilities
{
    using System;
    using System.Collections.Generic;
	using Jalnoto.Ucum.Model;
	using Jalnoto.Ucum.SpecialUnits;
 
    /// <summary>
    /// This class validates the integrity of a UcumModel loaded from one or more source files.
    /// </summary>
    internal class UcumValidator {
		#region Attributes

		UcumModel m_Model;
		Registry m_Handlers;
		ValidationResult m_Result = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Creates a new <code>UcumValidator</code> for the specified <code>UcumModel</code>.
		/// </summary>
		/// <param name="model">The model on which validation will be performed.</param>
		/// <param name="handlers">The registry of special unit handlers.</param>
		public UcumValidator(UcumModel model, Registry handlers) {
			m_Model = model;
			m_Handlers = handlers;
		}
		#endregion

		#region Methods

		/// <summary>
		/// Performs validation of a loaded <code>UcumModel</code>. The result is computed on the
		/// first call and returned unchanged on later calls.
		/// </summary>
		public ValidationResult validate() {
			// The result is cached, so later calls neither repeat the checks nor reflect changes
			// made to the model afterwards.
			if (m_Result == null) {
				System.Diagnostics.Trace.WriteLine(String.Format("{0} validating model.", this.GetType().Name));

				m_Result = new ValidationResult();
				// Prefix codes are checked before units, which fixes the order in which errors
				// appear in the result.
				checkCodes();
				checkUnits();
			}
			return m_Result;
		}

		/// <summary>
		/// Checks the unit codes of all prefixes of the model.
		/// </summary>
		private void checkCodes() {
			if (m_Model.Prefixes != null)
				foreach (string code in m_Model.Prefixes.UnitCodes)
					checkUnitCode(code, false);
		}
		
		private void checkUnits() {
			if (m_Model.SpecialUnits != null) {
				// The codes are copied into a new list before iterating, so the loop does not
				// enumerate the live code collection of SpecialUnits directly.
				foreach (string code in new List<string>(m_Model.SpecialUnits.UnitCodes)) {
					checkUnitCode(code, m_Model.SpecialUnits.GetByCode(code).Primary);
					AbstractSpecialUnit unit = m_Model.SpecialUnits.GetByCode(code);
					if (unit.Iterative)
						foreach (SpecialUnit mapTo in unit.AsUnitTermList)
							m_Result.AddErrorList(SpecialUnit.Validate(mapTo, m_Model));
				}
			}
			if (m_Model.BaseUnits != null) {
				foreach (string code in m_Model.BaseUnits.UnitCodes) {
					checkUnitCode(code, true);
				}
			}
			if (m_Model.DefinedUnits != null) {
				foreach (string code in m_Model.DefinedUnits.UnitCodes) 
					checkUnitCode(code, true);
			}
		}

		/// <summary>
		/// Non-primary codes are only accepted if they exist among the prefixes; primary codes must
		/// exist among base units, defined units or special units. A special unit checked as
		/// non-primary is reported even if the other checks pass.
		/// </summary>
		private void checkUnitCode(string code, bool primary) {
			// A collection the model lacks (null, as the callers allow) contains no code.
			if (m_Model.SpecialUnits?.ContainsCode(code) == true && !primary)
				m_Result.AddError("Special Units must be Primary");

			if (primary) {
				if ((m_Model.BaseUnits?.ContainsCode(code) != true)
					&& (m_Model.DefinedUnits?.ContainsCode(code) != true)
					&& (m_Model.SpecialUnits?.ContainsCode(code) != true))
				{
					m_Result.AddError(String.Format("Unit {0} is a Primary Unit but won't be used", code));
				}
			}
			else {
				if (m_Model.Prefixes?.ContainsCode(code) != true) {
					m_Result.AddError(String.Format("{0} does not exist as Primary Unit", code));
				}
			}
		}
		#endregion	
    }
}
