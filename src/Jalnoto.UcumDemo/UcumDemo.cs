/*
 * Builds one UCUM service when the form is created and fills the unit-name list and all four unit
 * combo boxes from it. Each tab's button handler then passes the typed text to that shared service
 * and writes back a value, a fixed success text or the service's error list. In every handler,
 * business exceptions show a warning and return focus to an input, while technical exceptions show
 * a warning and then dispose the form. Entering the conversion or validation tab clears that tab;
 * the match tab is cleared only by its reset button.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using Jalnoto.Ucum.Implementation;
using Jalnoto.Ucum.Exceptions;

namespace Jalnoto.UcumDemo
{
    public partial class UcumDemo : Form
    {
        /// <summary>
        /// Shared by every handler below; it is assigned once in the constructor and never
        /// replaced.
        /// </summary>
        private Jalnoto.Ucum.IUcumService ucumService;

        public UcumDemo()
        {
            InitializeComponent();

            // Must come after InitializeComponent, because initUnitLists writes into the list box
            // and combo boxes that call creates.
            this.ucumService = new UcumEssenceService();
            initUnitLists();            
        }

        /// <summary>
        /// Each name is followed by CRLF, so the text ends with one trailing line break.
        /// GetAllKnownUnitsAsArray is called once per combo box rather than sharing a single
        /// result.
        /// </summary>
        private void initUnitLists()
        {           
            StringBuilder unitNamesStr = new StringBuilder();
            
            List<string> unitNames = this.ucumService.GetAllKnownUnitNames();
            foreach (string unitName in unitNames)
            {
                unitNamesStr.Append(unitName).Append("\r\n");
            }

            this.txtUnitNameList.Text = unitNamesStr.ToString();
            this.cboConvFromUnit.Items.AddRange(this.ucumService.GetAllKnownUnitsAsArray());
            this.cboConvToUnit.Items.AddRange(this.ucumService.GetAllKnownUnitsAsArray());
            this.cboMatchUnit1.Items.AddRange(this.ucumService.GetAllKnownUnitsAsArray());
            this.cboMatchUnit2.Items.AddRange(this.ucumService.GetAllKnownUnitsAsArray());

        }

        private void btnConvConvert_Click(object sender, EventArgs e)
        {
            decimal convVal = 0m;
            decimal convertedVal;
            // Two decimal places is the default; negative results get five.
            int numberOfPoints = 2;

            try
            {
                // Decimal.Parse without a culture argument uses the current culture, so the
                // decimal separator follows the user's regional settings; bad text raises the
                // FormatException handled below.
                convVal = Decimal.Parse(this.txtConvFromVal.Text);
                convertedVal = this.ucumService.Convert(convVal, this.cboConvFromUnit.Text, this.cboConvToUnit.Text);

                if (convertedVal < 0)
                {
                    numberOfPoints = 5;
                }
                // Decimal.Round defaults to banker's rounding: 2.345 becomes 2.34, while
                // -0.1234567 becomes -0.12346 because the negative case uses five places.
                this.txtConvToVal.Text = Decimal.Round(convertedVal, numberOfPoints).ToString();
            }

            catch (FormatException)
            {
                // The message includes the rejected input text, and focus stays where it was.
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_InvalidValue, this.txtConvFromVal.Text), Jalnoto.UcumDemo.Properties.Resources.Caption_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (UcumBusinessException ex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_ConversionError, ex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_ConversionError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Focus returns to the value box so the user can correct it and convert again.
                this.txtConvFromVal.Focus();
            }
            catch (UcumTechnicalException tex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_TechnicalException, tex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_TechnicalError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // A technical error disposes the whole form, not just this tab, so the demo ends
                // after the warning.
                this.Dispose();
            }
        }

        /// <summary>
        /// A successful result shows one fixed message; otherwise each validation error is written
        /// on its own line in the result box.
        /// </summary>
        private void btnValValidate_Click(object sender, EventArgs e)
        {
            try
            {
                Jalnoto.Ucum.Utilities.ValidationResult validationResult = this.ucumService.Validate(this.txtValUnit.Text);
                if (validationResult.Success == true)
                {
                    txtValResult.Text = Jalnoto.UcumDemo.Properties.Resources.Info_ValidUnit;
                }
                else
                {
                    StringBuilder errMsg = new StringBuilder();

                    foreach (string item in validationResult.ValidationErrors)
                    {
                        errMsg.Append(item).Append("\r\n");
                    }

                    txtValResult.Text = errMsg.ToString();
                }
            }
            catch (UcumBusinessException ex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_ConversionError, ex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_ConversionError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Focus goes back to the unit text box after a business error.
                this.txtValUnit.Focus();
            }
            catch (Ucum.Exceptions.UcumTechnicalException tex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_TechnicalException, tex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_TechnicalError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Dispose();
            }
        }

        private void btnMatchStart_Click(object sender, EventArgs e)
        {
            try
            {
                // The raw text of both combo boxes is passed, so a unit typed by hand is checked
                // the same way as one picked from the list.
                Jalnoto.Ucum.Utilities.ValidationResult matchResult = this.ucumService.ValidateCanonicalsMatch(this.cboMatchUnit1.Text, this.cboMatchUnit2.Text);
                
                if (matchResult.Success == true)
                {
                    txtMatchResult.Text = Jalnoto.UcumDemo.Properties.Resources.Info_Convertable;
                }
                else
                {
                    StringBuilder errMsg = new StringBuilder();
                    
                    foreach (string item in matchResult.ValidationErrors)
                    {
                        errMsg.Append(item).Append("\r\n");                        
                    }

                    txtMatchResult.Text = errMsg.ToString();
                }
            }
            catch (UcumBusinessException ex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_ConversionError, ex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_ConversionError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // After a business error, focus always goes to the first unit box, whichever unit
                // caused the error.
                this.cboMatchUnit1.Focus();
            }
            catch (UcumTechnicalException tex)
            {
                MessageBox.Show(String.Format(CultureInfo.InvariantCulture, Jalnoto.UcumDemo.Properties.Resources.Error_TechnicalException, tex.Message), Jalnoto.UcumDemo.Properties.Resources.Caption_TechnicalError, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Dispose();
            }
        }

        /// <summary>
        /// Clears a result left from an earlier check as soon as the unit text is edited;
        /// ResetValidationTab also raises this when it empties the box.
        /// </summary>
        private void txtValUnit_TextChanged(object sender, EventArgs e)
        {
            this.txtValResult.Text = string.Empty;
        }

        private void btnConvReset_Click(object sender, EventArgs e)
        {
            ResetConversionTab();
        }

        /// <summary>
        /// Setting Text to empty clears only the typed selection; the combo box items added in
        /// initUnitLists stay.
        /// </summary>
        private void ResetConversionTab()
        {
            this.txtConvFromVal.Text = string.Empty;
            this.cboConvFromUnit.Text = string.Empty;
            this.txtConvToVal.Text = string.Empty;
            this.cboConvToUnit.Text = string.Empty;
            this.txtConvFromVal.Focus();
        }

        private void ResetValidationTab()
        {
            this.txtValUnit.Text = string.Empty;
            this.txtValResult.Text = string.Empty;
            this.txtValUnit.Focus();
        }

        private void ResetValidateCanonicalMatchTab()
        {
            this.cboMatchUnit1.Text = string.Empty;
            this.cboMatchUnit2.Text = string.Empty;
            this.txtMatchResult.Text = string.Empty;
            this.cboMatchUnit1.Focus();
        }

        /// <summary>
        /// Resets only when focus comes from outside the tab, so values are kept while the user
        /// moves between the tab's own fields.
        /// </summary>
        private void tbConversion_Enter(object sender, EventArgs e)
        {
            // Mono also raises Enter when the focus moves between controls inside the tab.
            if (this.tbConversion.ContainsFocus) return;
            ResetConversionTab();
        }

        /// <summary>
        /// Same guard as the conversion tab, so only arriving from another tab clears the unit and
        /// its result.
        /// </summary>
        private void tbValidation_Enter(object sender, EventArgs e)
        {
            if (this.tbValidation.ContainsFocus) return;
            ResetValidationTab();
        }

        private void btnMatchReset_Click(object sender, EventArgs e)
        {
            ResetValidateCanonicalMatchTab();
        }
    }
}
