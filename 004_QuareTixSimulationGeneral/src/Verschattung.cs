/*
 * Scales isotropic and anisotropic radiation by a shading factor in each time step. Initialise
 * turns the shading parameter into two multipliers, leaving the anisotropic one at 1 when
 * DiffuseOnly is set. SimulateTimeStep waits until both inputs have new values, then outputs the
 * scaled parts, their sum and the sum times the step size.
 */
using QuareTix.Simulation;
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// This component reduces the isotropic and anisotropic radiation
    /// by a shading factor
    /// </summary>
    public class Verschattung : Component
    {
        public Parameter<double> prozentualeVerschattung;
        public Parameter<bool> DiffuseOnly;
        public AveragePort einstrahlungAnisotropIn;
        public AveragePort einstrahlungIsotropIn;
        public AveragePort einstrahlungAnisotropOut;
        public AveragePort einstrahlungIsotropOut;
        public AveragePort einstrahlungBruttoOut;
        public SumPort strahlungsEnergieBruttoOut;

        /// <summary>
        /// Both multipliers are set in Initialise and stay fixed for the run.
        /// </summary>
        private double faktorIsotrop;
        private double faktorAnisotrop;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public Verschattung(string name, SimulationInfo info)
            : base(name, info)
        {
            this.prozentualeVerschattung = new Parameter<double>(this, StringTable.Get(4182), Faktor0bis1.Instance);
            this.DiffuseOnly = new Parameter<bool>(this, StringTable.Get(4232), YesNo.Instance);
            this.einstrahlungIsotropIn = new AveragePort(this, StringTable.Get(4258), info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungAnisotropIn = new AveragePort(this, StringTable.Get(4304), info, RadiationContext.Instance, PortClassification.Input);

            this.einstrahlungIsotropOut = new AveragePort(this, StringTable.Get(4354), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungAnisotropOut = new AveragePort(this, StringTable.Get(4402), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungBruttoOut = new AveragePort(this, StringTable.Get(4454), info, RadiationContext.Instance, PortClassification.Output);
            this.strahlungsEnergieBruttoOut = new SumPort(this, StringTable.Get(4500), info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
        {
            // Both inputs need new values; otherwise the step reports Waiting and writes nothing.
            if (this.einstrahlungAnisotropIn.NewValueAvailable && this.einstrahlungIsotropIn.NewValueAvailable)
            {
                double anisotrop = this.faktorAnisotrop * this.einstrahlungAnisotropIn.NewValue;
                double isotrop = this.faktorIsotrop * this.einstrahlungIsotropIn.NewValue;
                this.einstrahlungAnisotropOut.NewValue = anisotrop;
                this.einstrahlungIsotropOut.NewValue = isotrop;
                this.einstrahlungBruttoOut.NewValue = anisotrop + isotrop;
                // The energy is the summed irradiance times the step size.
                this.strahlungsEnergieBruttoOut.NewValue = (anisotrop + isotrop) * this.info.StepSize;
                return SimulationStatus.FinishedTimeStep;
            }
            return SimulationStatus.Waiting;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // Example: shading 0.25 with DiffuseOnly set scales the isotropic part by 0.75 and
            // leaves the anisotropic part unchanged.
            this.faktorIsotrop = 1- this.prozentualeVerschattung.Value;
            this.faktorAnisotrop = this.DiffuseOnly.Value ? 1 : 1 - this.prozentualeVerschattung.Value;
            // The anisotropic multiplier is either 1 or equal to the isotropic one, so this check
            // alone rejects shading outside 0 to 1.
            if (this.faktorIsotrop < 0 || this.faktorIsotrop > 1)
            {
                throw new Exception(StringTable.Get(4556));
            }
        }
    }
}
