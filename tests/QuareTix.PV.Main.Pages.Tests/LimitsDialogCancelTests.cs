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
    }
}
