/*
 * Builds a plant for one module at a set Einstrahlung and Temperatur instead of from a meteo file.
 * BuildPlant starts a fresh Plant and adds a temperature component. It then adds a PV generator
 * with a reference module for the given ModuleArea and a PvFeld holding one module. Last, it wires
 * the Einstrahlung component to the reference module and a constant of 0 to the field. Set
 * Einstrahlung and Temperatur before calling BuildPlant, because it reads them only at that point.
 */
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.PvField;
using System.Runtime.CompilerServices;
using QuareTix.PV.Main.Cable;
using QuareTix.Common;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.Units;
using Infragistics.Win;
using QuareTix.PV.ViewModels;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.Simulation
{
    public class PVModuleKennliniePlantBuilder : SimulationFrameworkPlantBuilder
    {
        public PVModuleKennliniePlantBuilder(ModuleArea area)
        {
            aCNetzModel = new ACNetzModel();
            aCNetzModel.IsGesamtverlust = true;
            // With IsGesamtverlust switched on, the AC net's total loss is fixed at 0 for this
            // plant.
            aCNetzModel.Gesamtverlust.Value = 0;
            moduleArea = area;
        }

        private ACNetzModel aCNetzModel;
        private ModuleArea moduleArea;

        private double einstrahlung;
        public double Einstrahlung
        {
            get { return einstrahlung; }
            set { einstrahlung = value; }
        }

        private double temperatur;
        public double Temperatur
        {
            get { return temperatur; }
            set { temperatur = value; }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public override Plant BuildPlant(ModelClass model)
        {

            this.plant = new Plant();

            AddTemperatureComponent(Temperatur);

            Component pVGenerator = AddPVGenerator();
            // Temperatur is treated as Celsius and converted to its SI value for the reference
            // module. For example, 25 becomes 298.15 kelvin.
            double temperatureInKelvin = Temperatur.ToSIValue(Unit.Celsius);
            Part refModul = AddPVRefModul(pVGenerator, "", moduleArea, forKennlinie: true, initialTemperature: temperatureInKelvin);

            Part pvFeld = AddPvFeld(pVGenerator, 0, 0, 0, 0, 1, new Cable.CableModel(), aCNetzModel, 0, "");
            AddPvModules(pVGenerator, pvFeld, 1, 1, moduleArea.ModulfeldId.ToString());

            AddEinstrahlungsComponent(einstrahlung, pVGenerator, refModul);

            Component CPhi = AddKonstante(0);
            ConnectConstante(pvFeld, pVGenerator, CPhi);

            return plant;
        }
    }
}
