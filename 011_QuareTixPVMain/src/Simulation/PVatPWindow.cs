using System;
using ProgressDialogs;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Runs a simulation with the progress window: SimulationStartMethod runs on a worker thread
    /// while the window is shown, the framework's steps (SimulationManager_SimStep, per mille and
    /// day) move its bar, and aborting the window calls the stop method given to
    /// InitSimulationStop.
    /// </summary>
    internal class PVatPWindow : ProgressDialog.ProgressPresenter
    {
        private Action simulationStartMethod;

        public PVatPWindow(ProgressWindow window)
            : base(window)
        {
        }

        public Action SimulationStartMethod
        {
            get { return simulationStartMethod; }
            set
            {
                simulationStartMethod = value;
                SetJob(value);
            }
        }

        public void InitSimulationStop(Action stopSimulation)
        {
            SetStopJob(stopSimulation);
        }

        public void SimulationManager_SimStep(int perMille, string dayOfYear)
        {
            ReportProgress(perMille, dayOfYear);
        }
    }
}
