/*
 * Multiplies two input values into one output each step. The ports use the unspecific context, so
 * quantities of any kind can be linked.
 */
using System;
using QuareTix.Simulation;
using QuareTix.SimulationGeneral.Lang;

namespace QuareTix.SimulationGeneral
{
    public class Multiplikation : Component
    {
        #region Definition of Parameters
        #endregion

        #region Definition of in- and output ports
        public Port<Double> Faktor1;
        public Port<Double> Faktor2;
        public Port<Double> Produkt;
        #endregion

        #region Implementation of interface

        public Multiplikation(string name, SimulationInfo info)
            : base(name, info)
        {
            Faktor1 = new Port<Double>(this, Strings.Multiplikation_Faktor1, info,UnspecificContext.Instance, PortClassification.Input);
            Faktor2 = new Port<Double>(this, Strings.Multiplikation_Faktor2, info, UnspecificContext.Instance, PortClassification.Input);
            Produkt = new Port<Double>(this, Strings.Multiplikation_Produkt, info, UnspecificContext.Instance, PortClassification.Output);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Until both factors have a new value, the step reports TimestepUnprocessed and
            // Produkt stays unwritten. The step can then be retried once the upstream components
            // have delivered.
            if (!(Faktor1.NewValueAvailable && Faktor2.NewValueAvailable)) return SimulationStatus.TimestepUnprocessed;
            Produkt.NewValue = Faktor1.NewValue * Faktor2.NewValue;
            return SimulationStatus.Successful;
        }
        #endregion
    }
}
