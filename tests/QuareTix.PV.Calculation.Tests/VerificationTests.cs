/*
 * Checks the product verification classes one fault at a time. GoodModule builds a consistent PV
 * module view model, and each test changes one value and inspects the error dictionary the checks
 * fill. The database collection runs these tests together with the other database tests rather
 * than in parallel with them.
 */
using System.Collections.Generic;
using QuareTix.PV.Calculation;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>Data checks of the product editors, each with one faulty record.</summary>
    [Collection("database")]
    public class VerificationTests
    {
        /// <summary>
        /// The values are consistent: MPP 30.5 V lies below the 37.5 V open-circuit voltage, and
        /// both lie below the 1000 V system limit. A new instance per call keeps tests from sharing
        /// edits.
        /// </summary>
        private static DbPvModuleViewModel GoodModule()
        {
            return new DbPvModuleViewModel
            {
                OpenCircuitVoltage = 37.5,
                ShortCircuitCurrent = 8.6,
                MPP_Voltage = 30.5,
                MPP_Current = 8.2,
                VoltageCoefficient = -120,
                CurrentCoefficient = 4,
                G2 = 200,
                Uoc2 = 35.2,
                Isc2 = 1.72,
                Umpp2 = 29.6,
                Impp2 = 1.62,
                MaxSysVoltage = 1000,
            };
        }

        [Fact]
        public void ConsistentModulePassesAllChecks()
        {
            var errors = new Dictionary<string, string>();
            new PVModuleVerification(GoodModule()).CheckModules(errors);
            Assert.Empty(errors);
        }

        [Fact]
        public void MppVoltageAboveOpenCircuitVoltageIsReported()
        {
            var module = GoodModule();
            // 40 V exceeds the 37.5 V open-circuit voltage, and the message has to quote the 40.
            module.MPP_Voltage = 40;
            var errors = new Dictionary<string, string>();

            new PVModuleVerification(module).CheckModules(errors);

            Assert.Contains(Errorstrings.Err4, errors.Keys);
            Assert.Contains("40", errors[Errorstrings.Err4]);
        }

        [Fact]
        public void OpenCircuitVoltageAboveSystemVoltageIsReported()
        {
            var module = GoodModule();
            module.MaxSysVoltage = 30;
            var errors = new Dictionary<string, string>();

            new PVModuleVerification(module).CheckModules(errors);

            // Only one entry is expected, although MPP_Voltage 30.5 also lies above the 30 V
            // limit.
            Assert.Single(errors);
        }

        [Fact]
        public void InverterAcPowerAboveItsMaximumIsReported()
        {
            var inverter = new PvInvGridConnVerificationModel
            {
                DC_PowerRating = 5200,
                MaxDC_Power = 6000,
                AC_PowerRating = 5500,
                MaxAC_Power = 5000,
                NominalVoltageDC = 400,
                MaxInputVoltageDC = 800,
            };
            var errors = new Dictionary<string, string>();

            var verification = new PVInvGridConnVerification(inverter);
            verification.CheckLeistung(ref errors);
            verification.CheckSpannung(ref errors);

            // AC 5500 W exceeds the 5000 W maximum, while DC 5200 < 6000 W and 400 < 800 V pass,
            // so exactly this one key remains.
            Assert.Equal(new[] { "AC_PowerRating" }, errors.Keys);
        }

        [Fact]
        public void InverterWithLowEuropeanEfficiencyIsReported()
        {
            var inverter = new PvInvGridConnVerificationModel();
            foreach (var x in new[] { 0.05, 0.1, 0.2, 0.3, 0.5, 1.0 })
            {
                inverter.EfficiencyPointsVerification.Add(new VerificationEfficiencyPoint { EtaX = x, EtaY = 0.4 });
            }
            var errors = new Dictionary<string, string>();

            new PVInvGridConnVerification(inverter).CheckEfficiency(ref errors);

            // With every EtaY at 0.4, any weighted mean whose weights sum to one is 0.4, reported
            // as 40.0.
            Assert.Contains("40.0", errors["EfficiencyEuro"]);
        }

        [Fact]
        public void BatteryWithA12VoltCellIsReported()
        {
            var battery = new DBBatterieViewModel { InternalResistance = 0.01, RatedVoltage = 12, Selfdischarge = 3 };
            battery.CapactiyCurrent.Add(new TupelViewModel<string, double> { Value1 = "2Ah", Value2 = 100 });
            battery.CapactiyCurrent.Add(new TupelViewModel<string, double> { Value1 = "20Ah", Value2 = 150 });

            var errors = new BatterieService().ValidateBatterieViewModel(battery);

            // The only reported key is PVBattery/Unom, so the other values and the two capacity
            // entries pass.
            Assert.Equal(new[] { "PVBattery/Unom" }, errors.Keys);
        }
    }
}
