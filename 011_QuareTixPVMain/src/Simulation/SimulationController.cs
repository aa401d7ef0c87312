/*
 * Runs the plant simulation that the system data calls for and, unless that simulation was
 * aborted, the economy calculations that follow it. Off-grid systems get a single off-grid run.
 * Grid systems, with or without own consumption, first get a run with two extra true flags when
 * shading yield loss is enabled and 3D data exists, and they get the normal run only if that first
 * run was not aborted. The PV*SOL economy steps then use the shared ModelClass data, with tariffs
 * calculated before the economy results.
 */
using System;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.EconomyPVSOL;

namespace QuareTix.PV.Main.Simulation
{
    public class SimulationController : ISimulationController
    {
        /// <summary>
        /// Presenter handed to the simulation framework; it stays null unless set before
        /// StartSimulation.
        /// </summary>
        private IMainPresenter _MainPresenter = null;
        public IMainPresenter MainPresenter
        {
            get
            {
                return _MainPresenter;
            }
            set
            {
                _MainPresenter = value;
            }
        }

        public bool StartSimulation()
        {
            var simulation = new SimulationFrameworkController(this.MainPresenter);

            try
            {
                bool abortedSimulation = false;

                //Οffgrid
                if (ModelClass.Instance.SystemData.OffGrid)
                {
                    simulation.SimulatePlant(SimulationType.OffGrid);
                }
                //Ongrid
                else if (ModelClass.Instance.SystemData.HasConsumption)
                {
                    // The shading run happens only when the setting is on and the system has 3D
                    // data; if it is aborted, the normal run is skipped.
                    if (ProgramConfiguration.IniObj.Instance.Results.CalculateYieldLossDueToShading && ModelClass.Instance.SystemData.Has3D)
                    {
                        simulation.SimulatePlant(SimulationType.OnGridEigenverbrauch, true, true);
                        abortedSimulation = simulation.SimulationAborted;
                    }
                    if (!abortedSimulation)
                    {
                        simulation.SimulatePlant(SimulationType.OnGridEigenverbrauch);
                    }
                }
                else
                {
                    if (ProgramConfiguration.IniObj.Instance.Results.CalculateYieldLossDueToShading && ModelClass.Instance.SystemData.Has3D)
                    {
                        simulation.SimulatePlant(SimulationType.OnGrid, true, true);
                        abortedSimulation = simulation.SimulationAborted;
                    }
                    if (!abortedSimulation)
                    {
                        simulation.SimulatePlant(SimulationType.OnGrid);
                    }
                }

            }
            catch (Exception ex)
            {
                // Any failure is rethrown with a localized message and the original exception as
                // the inner one, so no economy step runs after a failed simulation.
                throw new Exception(Properties.Resources.RS_SimulationsFehler, ex);
            }


            // An aborted simulation returns true before any economy step.
            if (simulation.SimulationAborted) return true;


            // Tariffs are calculated before the economy results; the off-grid economy below
            // depends on its own flag, so both blocks can run.
            if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
            {
                // Kosten 单价计算
                CalculateTariffs();
                
                // Economie
                CalculateEconomy();

            }


            if (ModelClass.Instance.SystemData.WithOffGridEconomy)
            {
                new EconomyOffGrid.EconomyOffGridController().Calculation(ModelClass.Instance.EconomyOffGridModel);
            }

            return simulation.SimulationAborted;
        }

        /// <summary>
        /// OFF-Grid模拟过程  带窗体进度条
        /// </summary>
        public void SimulateOffGridPlantWithWindow()
        {
            // Runs without a presenter, unlike StartSimulation.
            new SimulationFrameworkController().SimulatePlant(SimulationType.OffGrid);
        }

        /// <summary>
        /// OFF-Grid模拟过程    不带窗体
        /// </summary>
        public void SimulateOffGridPlantWithOutWindow()
        {
            // Performs the same off-grid run, passing false as the second argument.
            new SimulationFrameworkController().SimulatePlant(SimulationType.OffGrid, false);
        }

        private void CalculateEconomy()
        {
            var economyController = new EconomyController();
            economyController.CalculateResults();
        }

        /// <summary>
        /// Calculates the outlay for the system. 计算费用/kW
        /// </summary>
        public void CalculateTariffs()
        {
            var tariffCalculator = new TariffCalculator(ModelClass.Instance);
            tariffCalculator.Calculate();
        }
    }
}
