using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// State-of-charge limit with hysteresis, using two day windows that each have an upper and a
    /// lower threshold.
    /// </summary>
    public class SOC_Steuerung
    {
        double[] ue;
        double[] Ib;
        SimulationInfo info;
        bool Grenzerreicht = false;

        #region Constructors

        public SOC_Steuerung(double Zeit1, double Zeit2, double obererSOCT12, double untererSOCT12, double obererSOCT21, double untererSOCT21, SimulationInfo SimInfo)
        {
            info = SimInfo;
            ue = new double[2];
            ue[0] = Zeit1;
            ue[1] = Zeit2;
            Ib = new double[4];
            Ib[0] = obererSOCT12;
            Ib[1] = untererSOCT12;
            Ib[2] = obererSOCT21;
            Ib[3] = untererSOCT21;
        }

        #endregion

        public bool Check(double SOC)
        {
            /*
             * in dieser Methode findet die Prüfung statt, ob die Settings der Schonbetriebszustände eingehalten werden
             */

            int hours = info.HourOfDay(info.SimulationTime);
            int min = info.MinuteOfHour(info.SimulationTime);

            // Time of day in seconds at minute resolution, e.g. 14:30 gives 52200; seconds within
            // the minute are ignored.
            int aktuelleZeit = hours * 3600 + min * 60;


            // Both bounds are strict, so times equal to Zeit1 or Zeit2 use the second threshold
            // pair.
            if (aktuelleZeit > ue[0] && aktuelleZeit < ue[1])
            {
                //Stufe 1
                //Prüfung der Settings für die erste Schwelle
                if (SOC <= Ib[1])
                {
                    Grenzerreicht = true;
                }
                //Prüfung der Settings für die zweite Schwelle
                else if (Grenzerreicht && SOC <= Ib[0])
                {
                    Grenzerreicht = true;
                }
                else
                {
                    Grenzerreicht = false;
                }
            }
            else
            {
                //Stufe 2
                //Prüfung der Settings für die erste Schwelle
                if (SOC <= Ib[3])
                {
                    Grenzerreicht = true;
                }
                //Prüfung der Settings für die zweite Schwelle
                else if (Grenzerreicht && SOC <= Ib[2])
                {
                    Grenzerreicht = true;
                }
                else
                {
                    Grenzerreicht = false;
                }
            }

            return Grenzerreicht;
        }
    }
}
