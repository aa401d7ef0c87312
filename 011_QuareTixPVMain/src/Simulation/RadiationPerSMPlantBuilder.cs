/*
 * Builds a plant that holds only meteo components and an energy balance. Horizontal meteo
 * components are added first, then AddEnergiebilanz, then the inclined components for the
 * ModuleArea with an empty string. ModulArea must be set before BuildPlant, because it supplies
 * that area.
 */
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.PvField;
using System.Runtime.CompilerServices;
using QuareTix.PV.Main.Cable;
using QuareTix.Common;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.Units;
using Infragistics.Win;

namespace QuareTix.PV.Main.Simulation
{
    public class RadiationPerSMPlantBuilder : SimulationFrameworkPlantBuilder
    {
        private ModuleArea moduleArea;
        public ModuleArea ModulArea
        {
            get { return moduleArea; }
            set { moduleArea = value; }
        }
        
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override Plant BuildPlant(ModelClass model)
        {

            this.plant = new Plant();

            double horizInvers = AddMeteoComponentsHorizontal(model.Meteo.GetMeteoFile, model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());
            AddEnergiebilanz();
            string horizontal = "";        
            AddMeteoComponentsInclined(horizontal, moduleArea);

            return plant;

        }
    }
}
