/*
 * Bundles the GUI-bound start settings of one consumer priority: two time-of-day strings, SOC
 * levels, start and stop load thresholds, and a load-start flag. Time1Secs and Time2Secs turn the
 * time strings into seconds since midnight, returned as text.
 */
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Consumption
{
    public class Prio
    {
        public ValueForGui<string> Time1 { get; set; }
        
        public ValueForGui<string> Time2 { get; set; }
        
        public ValueForGui<double> SOC1 { get; set; }

        public ValueForGui<double> SOC2 { get; set; }

        public ValueForGui<double> SOC3 { get; set; }

        public ValueForGui<double> SOC4 { get; set; }

        public ValueForGui<double> StartLastschwelle { get; set; }

        public ValueForGui<double> StoppLastschwelle { get; set; }

        public ValueForGui<bool> LastStart { get; set; }

        public string Time1Secs
        {
            get
            {
                // Convert.ToDateTime throws on text it cannot parse. Seconds within the time are
                // dropped, so "06:30" gives 6 * 3600 + 30 * 60 = 23400.
                var date = System.Convert.ToDateTime(Time1.Value);
                var seconds = (date.Hour * 3600) + (date.Minute * 60);
                return seconds.ToString();
            }
        }

        public string Time2Secs
        {
            get
            {
                // Same conversion as Time1Secs, applied to Time2.
                var date = System.Convert.ToDateTime(Time2.Value);
                var seconds = (date.Hour * 3600) + (date.Minute * 60);
                return seconds.ToString();
            }
        }

        /// <summary>
        /// The factory creates each value for its GUI id, so no property is null after
        /// construction.
        /// </summary>
        public Prio()
        {
            Time1 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Time1);
            Time2 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.Time2);
            SOC1 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SOC1);
            SOC2 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SOC2);
            SOC3 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SOC3);
            SOC4 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.SOC4);
            StartLastschwelle = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.StartLastschwelle);
            StoppLastschwelle = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.StoppLastschwelle);
            LastStart = ValueForGUIFactory.GenerateValueForGUI<bool>(GUIValueIds.Laststart);
        }
    }
}
