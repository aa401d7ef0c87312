using System.Collections.Generic;
using System.Reflection;
using QuareTix.PV.Main.Inverter;
using Xunit;

namespace QuareTix.PV.Main.Plant.Tests
{
    /// <summary>
    /// Inverter page jobs that need no program start.
    /// </summary>
    public class InverterMendTests
    {
        [Fact]
        public void UnbalancedLoadPutsATwoPhaseUnitOnTwoPhasesAndCountsEveryUnit()
        {
            // Two single-phase 6 kW units fill L1 and L2; the 2 kW two-phase unit then takes
            // 1 kW on L3 and 1 kW on the lower of L1 and L2.
            var single = new WrSchieflast(2) { ACNennleistung = 6000, AnzahlPhasenInv = 1 };
            var twoPhase = new WrSchieflast(1) { ACNennleistung = 2000, AnzahlPhasenInv = 2 };
            var input = new SchieflastDTO
            {
                DreiPhasigesNetz = true,
                HasSchieflast = true,
                AllowedSchieflast = 5000,
                WrSchieflastList = new List<WrSchieflast> { single, twoPhase }
            };

            SchieflastResult result = new Schieflast(input).CalculateSchieflast();

            // L1 7 kW, L2 6 kW, L3 1 kW.
            Assert.Equal(6000, result.Schieflast, 6);
            Assert.True(result.SchieflastUeberschritten);
            Assert.Equal(new[] { 1, 1, 0 }, new[] { result.PhasenList[0].Phase1, result.PhasenList[0].Phase2, result.PhasenList[0].Phase3 });
            // The two-phase unit sits between L3 and L1.
            Assert.Equal(new[] { 0, 0, 1 }, new[] { result.PhasenList[1].Phase1, result.PhasenList[1].Phase2, result.PhasenList[1].Phase3 });
        }

        [Fact]
        public void AutomaticWiringPairsTwoInvertersThatTakeHalfTheModulesEach()
        {
            // 20 modules; each of two inverters takes 10 (the variant generator's steps for one
            // module area, VariantGenerator.CalculateOneArea, from the inverters' module counts
            // with the zero placeholder to the counts it combines).
            var generator = typeof(ModulObj).Assembly.GetType("QuareTix.PV.Main.Inverter.VariantGenerator")
                .GetMethod("GetSharedInstance").Invoke(null, null);
            const BindingFlags flags = BindingFlags.NonPublic | BindingFlags.Instance;
            var moduleObjects = (List<ModulObj>)generator.GetType().GetField("_moduleObjects", flags).GetValue(generator);
            var candidateCounts = (List<int>)generator.GetType().GetField("_candidateCounts", flags).GetValue(generator);
            moduleObjects.Clear();
            candidateCounts.Clear();
            moduleObjects.AddRange(new[] { new ModulObj(10, 0, 0), new ModulObj(10, 1, 0), new ModulObj(0, -1, -1) });
            generator.GetType().GetField("_totalModuleCount", flags).SetValue(generator, 20);

            foreach (var step in new[] { "CollectDistinctCounts", "FindCandidateCounts" })
                generator.GetType().GetMethod(step, flags).Invoke(generator, null);

            // 10 with its other half of 10: the two inverters side by side.
            Assert.Equal(new[] { 10 }, candidateCounts);
        }
    }
}
