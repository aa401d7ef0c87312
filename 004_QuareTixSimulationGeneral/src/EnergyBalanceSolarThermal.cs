/*
 * Drives a set of balance zones held as subcomponents. Initialise sorts them into a meteo list and
 * a tank list. Each step waits until every zone reports all its ports available, then has each
 * meteo zone and then each tank zone balance over the step length. With no zones of either kind,
 * the step succeeds without doing anything.
 */
using System.Collections.Generic;
using System.Linq;
using QuareTix.Simulation;
using QuareTix.SimulationGeneral;
using QuareTix.SimulationGeneral.Lang;

namespace QuareTix.SimulationGeneral
{
    public class EnergyBalanceSolarThermal : Component
    {
        #region Definition of Parameters
        #endregion

        #region Definition of in- and output ports
        #endregion

        #region Implementation of interface

        public EnergyBalanceSolarThermal(string name, SimulationInfo info)
            : base(name, info)
        {
            meteoBilanzen = new List<BilanzzoneMeteo>();
            tankBilanzen = new List<BilanzzoneTank>();
        }

        private bool AllBilanzenAvailable()
        {
            // Aggregate with & asks every zone rather than stopping at the first unavailable one;
            // an empty list yields true.
            bool meteoAvailable = meteoBilanzen.Aggregate(true, (result, zone) => result & zone.AllPortsAvailable());
            bool tankAvailable = tankBilanzen.Aggregate(true, (result, zone) => result & zone.AllPortsAvailable());
            return meteoAvailable && tankAvailable;
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.TimestepUnprocessed;

            if (!AllBilanzenAvailable()) return status;

            foreach (BilanzzoneMeteo meteo in meteoBilanzen)
            {
                // Meteo zones are balanced before tank zones in every step.
                meteo.Bilanzieren(info.StepSize);
            }

            foreach (BilanzzoneTank tank in tankBilanzen)
            {
                tank.Bilanzieren(info.StepSize);
            }

            status = SimulationStatus.Successful;
            
            return status;

        }

        protected override void Initialise()
        {
            base.Initialise();

            foreach (SubComponent comp in SubComponents)
            {
                // Uses exact type comparison, so subclasses of the two zone types are not
                // collected; all other subcomponents are ignored.
                if (comp.GetType() == typeof(BilanzzoneMeteo))
                {
                    meteoBilanzen.Add((BilanzzoneMeteo)comp);
                }
                if (comp.GetType() == typeof(BilanzzoneTank))
                {
                    tankBilanzen.Add((BilanzzoneTank)comp);
                }
            }

        }

        private List<BilanzzoneMeteo> meteoBilanzen;
        private List<BilanzzoneTank> tankBilanzen;
        #endregion
    }
}
