/*
 * Applies angle-dependent reflection losses to the radiation on a collector in each time step.
 * SimulateTimeStep waits for the incidence-angle cosine and both radiation inputs. It scales the
 * isotropic part by the correction parameter directly and the anisotropic part by a factor that
 * falls as the incidence angle grows, then outputs both parts, their sum and the sum times the
 * step size. The slope of that factor, reflektionsKoeffizient, is derived in Initialise, so
 * Initialise must run before the first step.
 */
using QuareTix.Simulation;
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// This component reduces the isotropic and anisotropic radiation
    /// on the collector by the angle-dependent reflection losses
    /// </summary>
    public class EinstrahlungMinusReflektion : Component
    {
        /// <summary>
        /// Fraction from 0 to 1 that scales the isotropic part and also equals the anisotropic
        /// factor at 50° incidence.
        /// </summary>
        public Parameter<double> winkelKorrekturFaktor;

        public Port<double> cosEinfallsWinkelKollektorIn;
        public AveragePort einstrahlungIsotropIn;
        public AveragePort einstrahlungAnisotropIn;

        public AveragePort einstrahlungIsotropOut;
        public AveragePort einstrahlungAnisotropOut;
        public AveragePort einstrahlungNettoOut;
        public SumPort strahlungsEnergieBruttoOut;

        /// <summary>
        /// Set in Initialise; until then it holds the default 0, which leaves the anisotropic
        /// factor at 1 for any nonzero cosine.
        /// </summary>
        private double reflektionsKoeffizient;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public EinstrahlungMinusReflektion(string name, SimulationInfo info)
            : base(name, info)
        {
            this.winkelKorrekturFaktor = new Parameter<double>(this, StringTable.Get(5132), Faktor0bis1.Instance);
            
            this.einstrahlungIsotropIn = new AveragePort(this, StringTable.Get(5178), info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungAnisotropIn = new AveragePort(this, StringTable.Get(5224), info, RadiationContext.Instance, PortClassification.Input);
            this.cosEinfallsWinkelKollektorIn = new Port<double>(this, StringTable.Get(5274), info, AngleContext.Instance, PortClassification.Input);

            this.einstrahlungIsotropOut = new AveragePort(this, StringTable.Get(5334), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungAnisotropOut = new AveragePort(this, StringTable.Get(5382), info, RadiationContext.Instance, PortClassification.Output);
            this.einstrahlungNettoOut = new AveragePort(this, StringTable.Get(5434), info, RadiationContext.Instance, PortClassification.Output);
            this.strahlungsEnergieBruttoOut = new SumPort(this, StringTable.Get(5478), info, RadiationEnergyContext.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
        {
            if (!this.cosEinfallsWinkelKollektorIn.NewValueAvailable ||
                !this.einstrahlungIsotropIn.NewValueAvailable ||
                !this.einstrahlungAnisotropIn.NewValueAvailable )
            {
                return SimulationStatus.Waiting;
            }

            double cosZ = this.cosEinfallsWinkelKollektorIn.NewValue;
            double isotrop = this.einstrahlungIsotropIn.NewValue;
            double anisotrop = this.einstrahlungAnisotropIn.NewValue;

            // Outputs are zeroed only when both inputs are non-positive; a single negative input
            // still passes through the scaling.
            if (isotrop <= 0 && anisotrop <= 0)
            {
                this.einstrahlungIsotropOut.NewValue = 0;
                this.einstrahlungAnisotropOut.NewValue = 0;
                this.einstrahlungNettoOut.NewValue = 0;
                this.strahlungsEnergieBruttoOut.NewValue = 0;
                return SimulationStatus.FinishedTimeStep;
            }

            // The isotropic part is scaled without regard to the incidence angle.
            double isotropIdealerKollektor = isotrop * this.winkelKorrekturFaktor.Value;

            double reflektionsFaktor;
            // A cosine of exactly 0 (90° incidence) avoids dividing by zero and blocks the
            // anisotropic part completely.
            if (cosZ == 0.0)
            {
                reflektionsFaktor = 0;
            }
            else
            {
                // Example with a factor of 0.9 (coefficient ≈ 0.18): a cosine of 1 gives 1, 50°
                // gives 0.9, and a cosine of 0.3 gives about 0.58.
                reflektionsFaktor = 1 - this.reflektionsKoeffizient * (1 / cosZ-1); 
            }

            // For large angles the factor turns negative and is clamped; with a coefficient of
            // 0.18 it reaches 0 near a cosine of 0.153.
            if (reflektionsFaktor < 0)
            {
                reflektionsFaktor = 0;
            }
            double anisotropIdealerKollektor = anisotrop * reflektionsFaktor;

            this.einstrahlungIsotropOut.NewValue = isotropIdealerKollektor;
            this.einstrahlungAnisotropOut.NewValue = anisotropIdealerKollektor;
            this.einstrahlungNettoOut.NewValue = isotropIdealerKollektor + anisotropIdealerKollektor;
            this.strahlungsEnergieBruttoOut.NewValue = (isotropIdealerKollektor + anisotropIdealerKollektor) * this.info.StepSize;
            
            return SimulationStatus.FinishedTimeStep;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // Chosen so that the anisotropic factor equals winkelKorrekturFaktor at 50°: 1/cos 50°
            // - 1 ≈ 0.5557, so a factor of 0.9 gives 0.1/0.5557 ≈ 0.18, and a factor of 1 gives 0.
            this.reflektionsKoeffizient = (1 - this.winkelKorrekturFaktor.Value) / (1 / Math.Cos(50.0 * Math.PI / 180.0) - 1);
        }
    }
}
