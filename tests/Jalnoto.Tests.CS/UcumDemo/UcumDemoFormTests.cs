/*
 * Tests the demo form without showing it. The tests read private designer fields and call private
 * click handlers by reflection, then check each tab's output after setting its inputs.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace Jalnoto.Tests.UcumDemo
{
    public class UcumDemoFormTests
    {
        private static Control Field(Form form, string name)
        {
            // Renaming a designer field breaks this lookup, because GetField then returns null.
            return (Control)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private static void Click(Form form, string handler)
        {
            // Each handler is called with a null sender and EventArgs.Empty, so the handlers must
            // not depend on the sender.
            form.GetType().GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
        }

        [Fact]
        public void Form_LoadsItsResourcesAndRunsEachTabThroughItsHandlers()
        {
            using (Form form = new Jalnoto.UcumDemo.UcumDemo())
            {
                Assert.Equal("UCUM Demo", form.Text);
                Assert.True(((TextBox)Field(form, "txtUnitNameList")).Multiline);
                Assert.Contains("meter", Field(form, "txtUnitNameList").Text);
                Assert.Contains("Cel", ((ComboBox)Field(form, "cboConvFromUnit")).Items.Cast<object>().Select(o => o.ToString()));

                // The combo boxes get their Text set directly, so a unit does not need to be
                // selected from the list.
                Field(form, "txtConvFromVal").Text = "100";
                Field(form, "cboConvFromUnit").Text = "Cel";
                Field(form, "cboConvToUnit").Text = "[degF]";
                Click(form, "btnConvConvert_Click");
                // 100 Cel converts to exactly 212 [degF], and the result is shown without a
                // decimal part.
                Assert.Equal("212", Field(form, "txtConvToVal").Text);

                Field(form, "txtValUnit").Text = "kg/";
                Click(form, "btnValValidate_Click");
                Assert.Contains("kg/", Field(form, "txtValResult").Text);

                Field(form, "cboMatchUnit1").Text = "N";
                Field(form, "cboMatchUnit2").Text = "kg.m/s2";
                Click(form, "btnMatchStart_Click");
                // The text starts with the Info_Convertable resource string.
                Assert.StartsWith("The units have the same canonical form", Field(form, "txtMatchResult").Text);
            }
        }
    }
}
