/*
 * Reduces an anisotropic and an isotropic irradiance by a fixed shading share. Initialise turns
 * the shading parameter into a transmission factor and rejects values outside [0, 1]. Each step
 * then scales both inputs by that factor and outputs the two scaled values, their sum, and the
 * sum's energy over the step. The factor is set only in Initialise, so Initialise must run before
 * stepping.
 */
using System;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class ProzentualeVerschattung : Component
    {
        #region Definition of Parameters
        public Parameter<double> prozentualeVerschattung;
        #endregion

        #region Definition of in- and output ports
        public AveragePort einstrahlungAnisotropIn;
        public AveragePort einstrahlungIsotropIn;
        public AveragePort einstrahlungAnisotropOut;
        public AveragePort einstrahlungIsotropOut;
        public AveragePort einstrahlungBruttoOut;
        public SumPort strahlungsEnergieBruttoOut;
        #endregion

        #region Implementation of interface

        public ProzentualeVerschattung(string name, SimulationInfo info)
            : base(name, info)
        {
            prozentualeVerschattung = new Parameter<double>(this, Lang.Strings.einstrahlungSchattierungBasis, Faktor0bis1.Instance);

            einstrahlungIsotropIn = new AveragePort(this, Lang.Strings.einstrahlungIsotropStr, info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungAnisotropIn = new AveragePort(this, Lang.Strings.einstrahlungAnisotropStr, info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungIsotropOut = new AveragePort(this, Lang.Strings.einstrahlungIsotropStrOut, info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungAnisotropOut = new AveragePort(this, Lang.Strings.einstrahlungAnisotropStrOut, info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungBruttoOut = new AveragePort(this, Lang.Strings.einstrahlungBruttoStrOut, info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieBruttoOut = new SumPort(this, Lang.Strings.einstrahlungBruttoEngOut, info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Both inputs are needed; otherwise TimestepUnprocessed is returned and no output is
            // written.
            if (einstrahlungAnisotropIn.NewValueAvailable && einstrahlungIsotropIn.NewValueAvailable)
            {
                double anisotrop = this.durchlassFaktor * einstrahlungAnisotropIn.NewValue;
                double isotrop = this.durchlassFaktor * einstrahlungIsotropIn.NewValue;

                einstrahlungAnisotropOut.NewValue = anisotrop;
                einstrahlungIsotropOut.NewValue = isotrop;

                // Example: shading 0.25 gives a factor of 0.75. Inputs of 200 and 100 become 150
                // and 75, brutto is 225, and the energy is 225 times the step length.
                einstrahlungBruttoOut.NewValue = anisotrop + isotrop;
                strahlungsEnergieBruttoOut.NewValue = (anisotrop + isotrop) * info.StepSize;

                return SimulationStatus.Successful;
            }
            else
            {
                return SimulationStatus.TimestepUnprocessed;
            }
        }

        protected override void Initialise()
        {
            base.Initialise();
            this.durchlassFaktor = 1 - prozentualeVerschattung.Value;
            // A shading value above 1 or below 0 gives a factor outside [0, 1] and throws, which
            // stops initialisation.
            if ((this.durchlassFaktor < 0) || (this.durchlassFaktor > 1)) throw new Exception(Lang.Strings.wrongShadowing);
        }

        /// <summary>
        /// Transmission factor, equal to one minus the shading share.
        /// </summary>
        private double durchlassFaktor;

        #endregion
    }
}
