/*
 * Builds one result group per tilt and azimuth pair, so that irradiation can be collected over a
 * grid of orientations. The constructor sets default bounds and steps, then builds the grid
 * straight away. Each group pairs a new SimulationResult, summed through CalculateSum, with a
 * logging whose name joins SimDict.Reflektion[0], in4 output, the tilt and the azimuth.
 */
namespace QuareTix.PV.Main.Simulation.Orientation
{
    internal partial class OrientationIrradiationResultsManager : QuareTix.PV.Main.Simulation.SimulationFrameworkResultsManager
    {
        /// <summary>
        /// Kept in the same order as resultGroups, with one entry per orientation.
        /// </summary>
        private System.Collections.Generic.List<QuareTix.PV.Main.Simulation.SimulationResult> results;
        public double MinTilt;
        public double MaxTilt;
        public double TiltStep;
        public double MinAzimuth;
        public double MaxAzimuth;
        public double AzimuthStep;
        public System.Collections.Generic.List<QuareTix.PV.Main.Simulation.SimulationResult> GetResults()
        {
            return results;
        }
        public OrientationIrradiationResultsManager()
        {
            MinTilt = 0;
            MaxTilt = 90;
            TiltStep = 15;
            MinAzimuth = 0;
            MaxAzimuth = 360;
            AzimuthStep = 30;
            // Upper bounds are exclusive, so the defaults give tilts 0 to 75 (six values) and
            // azimuths 0 to 330 (twelve values), which makes 72 groups.
            CreateResultGroups();
        }
        /// <summary>
        /// Replaces both lists, so changes to the bound or step fields take effect only after this
        /// is called again. A step of zero or less never ends its loop.
        /// </summary>
        public void CreateResultGroups()
        {
            results = new System.Collections.Generic.List<QuareTix.PV.Main.Simulation.SimulationResult>();
            resultGroups = new System.Collections.Generic.List<QuareTix.PV.Main.Simulation.SimulationManagerResult>();
            for (double i = MinTilt; i < MaxTilt; i += TiltStep)
            {
                for (double azimuth = MinAzimuth; azimuth < MaxAzimuth; azimuth += AzimuthStep)
                {
                    QuareTix.PV.Main.Simulation.SimulationResult r = new QuareTix.PV.Main.Simulation.SimulationResult(QuareTix.Common.UnitConversion.Quantity.FlaechenbezogeneEnergie);
                    QuareTix.PV.Main.Simulation.SimulationManagerResult gr = new QuareTix.PV.Main.Simulation.SimulationManagerResult();
                    gr.DirectResultsList.Add(r, new QuareTix.PV.Main.Simulation.ResultsDelegate(CalculateSum));
                    gr.Loggings.Add(new QuareTix.PV.Main.Simulation.SimulationManagerLogging(QuareTix.PV.Calculation.Simulation.SimDict.Reflektion[0] + in4(59622) + i + in4(59628) + azimuth, QuareTix.PV.Calculation.Simulation.SimDict.port_einstrahlungNettoOut, 0));

                    results.Add(r);
                    resultGroups.Add(gr);
                }
            }
        }

    }
}
