using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.GUI;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>
    /// The battery dialogs the off-grid cluster panel (battery protection times, FormBatterieschonbetrieb; charge control, FormLaderegelung) and the
    /// battery system page (charge strategy, FormLadestrategieBatterie) open on the project's model, typed into as a user does.
    /// </summary>
    [Collection("program")]
    public class BatteryDialogTests
    {
        /// <summary>An end typed less than 15 minutes after a start of 23:45 is kept within the day (23:59) and taken with OK.</summary>
        [Fact]
        public void ProtectionEndJustBeforeMidnightStaysInTheDay()
        {
            ModelClass m = ProgramEnvironment.Model();
            // The times as a project file brings them.
            var times = m.Clusterkonfiguration.Clusters[0].BattWechselrichter;
            times.Time1Stufe1.Value = "08:00";
            times.Time2Stufe1.Value = "18:00";
            times.Time1Stufe2.Value = "20:00";
            times.Time2Stufe2.Value = "06:00";
            using (var form = new FormBatterieschonbetrieb(m.Clusterkonfiguration, 0))
            {
                form.Show();
                Control end = form.Controls.Find("maskedEditTime2Stufe1", true).Single();

                Type(form, form.Controls.Find("maskedEditTime1Stufe1", true).Single(), "2345");
                Type(form, end, "2350");
                ((Button)form.Controls.Find("btnOk", true).Single()).PerformClick();

                Assert.Equal("23:59", end.Text);
                Assert.Equal("23:59", times.Time2Stufe1.Value);
            }
        }

        [Fact]
        public void ChargeStrategyDefaultsReplaceTheTypedMinimumCharge()
        {
            ModelClass m = ProgramEnvironment.Model();
            using (var form = new FormLadestrategieBatterie(m.BatterySystem))
            {
                form.Show();
                Control socMin = form.Controls.Find("numSocMin", true).Single();

                Type(form, socMin, "5");
                Assert.Equal(5.0, ((Infragistics.Win.UltraWinEditors.UltraNumericEditor)socMin).Value);
                ((Button)form.Controls.Find("buttonDefaults", true).Single()).PerformClick();

                Assert.Equal(ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SocMin).ValueGui, ((Infragistics.Win.UltraWinEditors.UltraNumericEditor)socMin).Value);
            }
        }

        /// <summary>The charge control dialog (FormLaderegelung, as the cluster panel opens it) takes a typed cycle count with OK.</summary>
        [Fact]
        public void ChargeControlTakesATypedCycleCountWithOk()
        {
            ModelClass m = ProgramEnvironment.Model();
            var battery = m.Clusterkonfiguration.Clusters[0].Batterie;
            battery.UseStandardLoadValues.Value = false;
            using (var form = new FormLaderegelung(m.Clusterkonfiguration, 0))
            {
                form.Show();

                Type(form, form.Controls.Find("numericCycle2", true).Single(), "30");
                ((Button)form.Controls.Find("buttonOk", true).Single()).PerformClick();

                Assert.Equal(30.0, battery.Zyklus2.Value);
            }
        }

        /// <summary>
        /// Charge times (minutes in the dialog, seconds in the model) and voltages typed into the charge control dialog reach the
        /// model only through OK: Cancel leaves 90 seconds and 2.4 V, OK turns 3 minutes into 180 seconds.
        /// </summary>
        [Fact]
        public void ChargeControlCancelLeavesTheModelAndOkStoresMinutesAsSeconds()
        {
            ModelClass m = ProgramEnvironment.Model();
            var battery = m.Clusterkonfiguration.Clusters[0].Batterie;
            battery.UseStandardLoadValues.Value = false;
            battery.Lade1.Value = 90;
            battery.ULade1.Value = 2.4;
            foreach (string button in new[] { "buttonCancel", "buttonOk" })
            {
                using (var form = new FormLaderegelung(m.Clusterkonfiguration, 0))
                {
                    form.Show();

                    Type(form, form.Controls.Find("numericChargeTime1", true).Single(), "3");
                    Type(form, form.Controls.Find("numericChargeVoltage1", true).Single(), "2");
                    ((Button)form.Controls.Find(button, true).Single()).PerformClick();

                    Assert.Equal(button == "buttonOk" ? 180.0 : 90.0, battery.Lade1.Value);
                    Assert.Equal(button == "buttonOk" ? 2.0 : 2.4, battery.ULade1.Value);
                }
            }
        }

        /// <summary>Types the digits into the editor and leaves it by Tab.</summary>
        private static void Type(Form form, Control editor, string digits)
        {
            XWindows.Type(editor, digits);
            Assert.True(form.SelectNextControl(editor, true, true, true, true));
        }
    }
}
