/*
 * Runs PVModuleCalculator on a module entity carrying open-circuit, short-circuit and MPP values
 * of the standard test point. It checks the derived part-load point, the efficiency and the fill
 * factor. It also checks that a missing input is reported in the error dictionary.
 */
using System.Collections.Generic;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>Characteristic parameters of a PV module (PVModuleCalculator on the database entity).</summary>
    public class ModuleCalculationTests
    {
        private static Products_PVModule Module()
        {
            return new Products_PVModule
            {
                OpenCircuitVoltage = 37.5,
                ShortCircuitCurrent = 8.6,
                MPP_Voltage = 30.5,
                MPP_Current = 8.2,
                Width = 992,
                Height = 1650,
                PV_CellTypeID = PVModuleCalculator.GetGuidForCellType("polycrystalline"),
            };
        }

        [Fact]
        public void PartLoadValuesFollowFromTheStcPoint()
        {
            var module = Module();
            var errors = new Dictionary<string, string>();

            new PVModuleCalculator(module).BerechneTeilLastwerte(ref errors);

            Assert.Empty(errors);
            Assert.True(module.G2 > 0 && module.G2 < 1000);
            // Open-circuit voltage at part load stays between 70 % and 100 % of 37.5 V, that is
            // from 26.25 to 37.5.
            Assert.InRange(module.Uoc2.Value, 0.7 * 37.5, 37.5);
            // Short-circuit current scales with G2/1000 within ±10 %; for G2 = 200 that allows
            // 1.548 to 1.892 A.
            Assert.InRange(module.Isc2.Value, 8.6 * module.G2.Value / 1000 * 0.9, 8.6 * module.G2.Value / 1000 * 1.1);
            Assert.True(module.Umpp2 < module.Uoc2 && module.Impp2 < module.Isc2);
        }

        [Fact]
        public void EfficiencyAndFillFactorOfTheStcPoint()
        {
            // 250.1 W over 1.6368 m² is about 152.8 W/m², and dividing by 10 gives about 15.28,
            // power per 1000 W/m² expressed in percent.
            var calculator = new PVModuleCalculator(Module());

            // 30.5 V * 8.2 A = 250.1 W on 0.992 m x 1.65 m
            Assert.Equal(250.1 / (0.992 * 1.65) / 10, calculator.BerechneWirkungsGrad(), 2);
            // 250.1 / (37.5 × 8.6) = 250.1 / 322.5, about 0.7755.
            Assert.Equal(250.1 / (37.5 * 8.6), calculator.GetFfStc(), 4);
        }

        [Fact]
        public void MissingStcValuesAreReportedNotThrown()
        {
            var module = Module();
            module.MPP_Current = null;
            var errors = new Dictionary<string, string>();

            // The calculator records the missing MPP current as a single entry instead of
            // throwing.
            new PVModuleCalculator(module).BerechnePVSOLParameter(ref errors);

            Assert.Single(errors);
        }
    }
}
