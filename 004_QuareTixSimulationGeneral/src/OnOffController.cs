/*
 * Implements a two-point (hysteresis) controller whose lower and upper switching thresholds change
 * over simulation time. Three parallel parameter arrays hold the switch times and the threshold
 * pair in force from each time onward. Initialise checks that the arrays match in length and
 * resets the search index. SimulateTimeStep then moves that index forward to the entry covering
 * the current time, turns the output on below the lower threshold and off above the upper one, and
 * otherwise keeps the previous state.
 */
using System;
using System.Runtime.CompilerServices;

using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class OnOffController : Component
    {
        /// <summary>
        /// Switch times, read as ascending: the forward search stops at the first entry not before
        /// the current time.
        /// </summary>
        public ParameterArray<double> ZeitReihe;
        public ParameterArray<double> UntereSchwelle; // TemperatureContext
        public ParameterArray<double> ObereSchwelle; // TemperatureContext

        /// <summary>
        /// Index into the three arrays. It survives across steps, is reset to 0 in Initialise and
        /// only moves forward during a run.
        /// </summary>
        public StateVariable<int> aktuellerIndex;
        /// <summary>
        /// Current switching state. Between the two thresholds it keeps its previous value, which
        /// gives the hysteresis.
        /// </summary>
        public StateVariable<bool> Ein;

        public Port<double> Regelgroesse;
        public Port<bool> OnOffOut;

        #region Initialisierung und HauptSchleife
        [MethodImpl(MethodImplOptions.NoInlining)]
        public OnOffController(string name, SimulationInfo info) : base(name, info)
        {
            // register parameters
            this.ZeitReihe = new ParameterArray<double>(this, Properties.Resources.OnOffControllerZeitwertReihe, TimeContext.Instance);
            this.UntereSchwelle = new ParameterArray<double>(this, Properties.Resources.OnOffControllerUntererSchaltwert, TemperatureContext.Instance);
            this.ObereSchwelle = new ParameterArray<double>(this, Properties.Resources.REglerOberesSchaltwert, TemperatureContext.Instance);

            // register states
            this.aktuellerIndex = new StateVariable<int>(this, Properties.Resources.theAktuellerIndex, info);
            this.Ein = new StateVariable<bool>(this, Properties.Resources.OnOffControllerIn, info);

            // register ports
            this.Regelgroesse = new Port<double>(this, Properties.Resources.OnOffControllerRegelgroesse, info, PortClassification.Input);
            this.OnOffOut = new Port<bool>(this, Properties.Resources.OnOffControllerVentilOut, info, PortClassification.Output);
        }

        /// <summary>
        /// Returns NotReady until the controlled value has a new input. It then selects the
        /// threshold pair for the current simulation time, updates the on state, and writes it to
        /// OnOffOut.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // set Parameters
            double akt_zeit = info.SimulationTime;

            // waiting for inputs to be ready
            if (!this.Regelgroesse.NewValueAvailable) return SimulationStatus.NotReady;

            // receive input
            double akt_Inp = this.Regelgroesse.NewValue;

            //Internvariablen
            double unt_schwell, ob_schwell;

            // determine current computation parameter
            if (akt_zeit < this.ZeitReihe[0])
            {
                // Before the first switch time, the first threshold pair applies.
                unt_schwell = this.UntereSchwelle[0];
                ob_schwell = this.ObereSchwelle[0];
            }
            else if (akt_zeit >= this.ZeitReihe[this.ZeitReihe.Value.Length-1] || this.aktuellerIndex.Value + 1 == this.ZeitReihe.Value.Length)
            {
                // At or after the last switch time, or once the index reaches the last entry, the
                // last threshold pair applies.
                unt_schwell = this.UntereSchwelle[this.ZeitReihe.Value.Length-1];
                ob_schwell = this.ObereSchwelle[this.ZeitReihe.Value.Length-1];
            }
            else
            {
                // The index advances while the next switch time lies strictly before the current
                // time. With times {0, 10, 20}, time 15 moves it from 0 to 1, while time exactly
                // 10 leaves it at 0.
                while (this.ZeitReihe[this.aktuellerIndex.Value+ 1] < akt_zeit)
                {
                    if (this.aktuellerIndex.Value+ 1 == this.ZeitReihe.Value.Length)
                    {
                        break;
                    }
                    
                    this.aktuellerIndex.Value += 1;
                }
                unt_schwell = this.UntereSchwelle[this.aktuellerIndex.Value];
                ob_schwell = this.ObereSchwelle[this.aktuellerIndex.Value];
            }

            // computation
            if (!this.Ein.Value && akt_Inp < unt_schwell)
            {
                // Switches on only when currently off and the input is below the lower threshold.
                this.Ein.Value = true;
            }
            else if (this.Ein.Value && akt_Inp > ob_schwell)
            {
                // Switches off only when currently on and the input is above the upper threshold.
                this.Ein.Value = false;
            }

            // send outputs
            this.OnOffOut.NewValue = this.Ein.Value;

            return SimulationStatus.OK;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            // Base initialisation runs first, then the length check, which throws before the run
            // starts if the three arrays differ in size.
            base.Initialise();
            // The parameter for the two thresholds should have the same size
            if (this.ZeitReihe.Value.Length != this.UntereSchwelle.Value.Length ||
                this.ZeitReihe.Value.Length != this.ObereSchwelle.Value.Length)
                throw new Exception(Properties.Resources.OnOffController + this.Name + Properties.Resources.haben);

            // Resetting the index lets a new run start its forward search from the first entry
            // again.
            this.aktuellerIndex.Value = 0;
        }
        #endregion
    }
}
