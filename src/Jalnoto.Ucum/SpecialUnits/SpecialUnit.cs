namespace Jalnoto.Ucum.SpecialUnits
{
    using System;
    using System.Collections.Generic;
    using Jalnoto.Ucum.Model;

    /// <summary>
    /// A special unit of an essence file.
    /// </summary>
    internal class SpecialUnit : AbstractSpecialUnit
    {
        public SpecialUnit(string code, bool isMetric) : base(code, isMetric) { }

        /// <summary>
        /// Checks that a special unit is one of the model's special units and has a function
        /// unit to be converted into.
        /// </summary>
        /// <returns>The errors found, or null when there are none.</returns>
        public static List<string> Validate(SpecialUnit unit, UcumModel model)
        {
            List<string> errors = new List<string>();
            if (!model.SpecialUnits.ContainsCode(unit.Code))
                errors.Add(String.Format("Special unit {0} is not defined", unit.Code));
            if (String.IsNullOrEmpty(unit.FunctionUnit))
                errors.Add(String.Format("Special unit {0} has no function unit", unit.Code));
            return errors.Count > 0 ? errors : null;
        }
    }
}
