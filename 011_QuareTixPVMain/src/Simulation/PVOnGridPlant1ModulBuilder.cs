/*
 * Builds a minimal on-grid plant for the selected ModuleArea. It adds horizontal meteo components
 * and a PV generator whose reference module takes radiation using the meteo offset. It then adds
 * one PvFeld with a single module and an ideal MPP tracker on that field. The AC net uses a fixed
 * Gesamtverlust of 0.06 instead of the model's ACNetz values.
 */
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;
using System.Runtime.CompilerServices;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Simulation
{
    public class PVOnGridPlant1ModulBuilder : SimulationFrameworkPlantBuilder
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override Plant BuildPlant(ModelClass model)
        {
            plant = new Plant();
            Netz.ACNetzModel aCNetzModel = new Netz.ACNetzModel();
            aCNetzModel.IsGesamtverlust = true;
            aCNetzModel.Gesamtverlust.Value = 0.06;
            double meteoOffset = AddMeteoComponentsHorizontal(
                model.Meteo.GetMeteoFile,
                model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());
            ModuleArea moduleArea = model.PVModule.ModulfeldSelected;

            Component pVGenerator = AddPVGenerator();
            AddRefModulWithRadiation(
                pVGenerator, 0, moduleArea, false, meteoOffset, 0.0);

            Part pvFeld = AddPvFeld(
                pVGenerator, 0, 0, 0, 0, 1, new Cable.CableModel(),
                aCNetzModel, 0, "");

            AddPvModules(pVGenerator, pvFeld, 1, 1, moduleArea.ModulfeldId.ToString());
            AddIdealenMppTrackerPVFeld(pVGenerator, pvFeld);

            return plant;
        }
    }
}
