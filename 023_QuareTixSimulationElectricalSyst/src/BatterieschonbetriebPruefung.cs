using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Battery-protection check: two stages, each with a time window given in seconds of the day
    /// and a state-of-charge threshold.
    /// </summary>
    public class BatterieschonbetriebPruefung
    {
        public int StartSB1;
        public int StopSB1;
        public int StartSB2;
        public int StopSB2;
        public double SchwelleSB1;
        public double SchwelleSB2;


        /// <summary>
        /// gibt aktuelle Stufe des Schonbetriebs zurück
        /// </summary>
        public Batterieschonbetrieb Check(double timeOffDayInSeconds, double soc)
        {
            // The stage with the lower threshold is tested first, so when both windows apply and
            // the charge is below both thresholds, the stricter stage (the lower threshold)
            // wins; only the first matching stage is returned.
            if (SchwelleSB1 < SchwelleSB2)
            {
                //Stufe1
                if (timeOffDayInSeconds < StopSB1 || timeOffDayInSeconds > StartSB1)
                {
                    if (soc < SchwelleSB1)
                        return Batterieschonbetrieb.Stufe1;
                }

                //Stufe2
                if (timeOffDayInSeconds < StopSB2 || timeOffDayInSeconds > StartSB2)
                {
                    if (soc < SchwelleSB2)
                        return Batterieschonbetrieb.Stufe2;
                }
            }
            else
            {
                //Stufe2
                if (timeOffDayInSeconds < StopSB2 || timeOffDayInSeconds > StartSB2)
                {
                    if (soc < SchwelleSB2)
                        return Batterieschonbetrieb.Stufe2;
                }

                //Stufe1
                if (timeOffDayInSeconds < StopSB1 || timeOffDayInSeconds > StartSB1)
                {
                    if (soc < SchwelleSB1)
                        return Batterieschonbetrieb.Stufe1;
                }
            }

            return Batterieschonbetrieb.KeinSchonbetreib;
        }

    }
}
