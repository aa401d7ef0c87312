using System;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Inverter;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>The inverter page's limits dialog, on the program's model.</summary>
    [Collection("program")]
    public class LimitsDialogCancelTests
    {
        /// <summary>
        /// The limits dialog as the inverter page opens it (modal, on the project's areas), left with Cancel: a stored
        /// absolute minimum sizing factor below its range stays in the project.
        /// </summary>
        [Fact]
        public void CancelledLimitsDialogLeavesTheProjectsSizingFactor()
        {
            ModelClass m = ProgramEnvironment.Model();
            VerschaltungsGrenzen limits = m.InverterData.Verschaltungsgrenzen;
            double before = limits.AbsMinDimFaktor.Value;
            bool calculated = limits.IstDimFaktorBerechnen;
            limits.IstDimFaktorBerechnen = false;
            limits.AbsMinDimFaktor.Value = 0.1;
            try
            {
                using (var timer = new Timer { Interval = 200 })
                using (var form = new FormRandbedingungen(m.PVModule.Modulfelder))
                {
                    timer.Tick += (sender, e) =>
                    {
                        timer.Stop();
                        GuiConfig.GetAllControls(form).OfType<Button>().Single(b => b.DialogResult == DialogResult.Cancel).PerformClick();
                    };
                    timer.Start();
                    Assert.Equal(DialogResult.Cancel, form.ShowDialog());
                }

                Assert.Equal(0.1, limits.AbsMinDimFaktor.Value, 6);
            }
            finally
            {
                limits.AbsMinDimFaktor.Value = before;
                limits.IstDimFaktorBerechnen = calculated;
            }
        }

        /// <summary>
        /// The temperature of the minimum MPP voltage, typed below its default 70 °C and left with Tab, is taken with OK.
        /// </summary>
        [Fact]
        public void TypedTemperatureOfTheMinimumMppVoltageIsTakenWithOk()
        {
            ModelClass m = ProgramEnvironment.Model();
            VerschaltungsGrenzen limits = m.InverterData.Verschaltungsgrenzen;
            double before = limits.TminMppU.Value;
            try
            {
                using (var timer = new Timer { Interval = 200 })
                using (var form = new FormRandbedingungen(m.PVModule.Modulfelder))
                {
                    timer.Tick += (sender, e) =>
                    {
                        timer.Stop();
                        // The user opens the second tab, where the temperatures are.
                        var tabs = (Infragistics.Win.UltraWinTabControl.UltraTabControl)form.Controls.Find("tabControl", true).Single();
                        tabs.SelectedTab = tabs.Tabs[1];
                        var temperatures = (TableLayoutPanel)form.Controls.Find("tableLayoutPanel_Grenzen2", true).Single();
                        var editor = (TextBox)temperatures.GetControlFromPosition(2, 5).Controls.Find("numericEditor2", true).Single();
                        XWindows.Type(editor, "65");
                        editor.Parent.SelectNextControl(editor, true, true, true, true);
                        GuiConfig.GetAllControls(form).OfType<Button>().Single(b => b.Name == "btn_OK").PerformClick();
                    };
                    timer.Start();
                    Assert.Equal(DialogResult.OK, form.ShowDialog());
                }

                Assert.Equal(65, limits.TminMppU.Value, 6);
            }
            finally
            {
                limits.TminMppU.Value = before;
            }
        }
    }
}
