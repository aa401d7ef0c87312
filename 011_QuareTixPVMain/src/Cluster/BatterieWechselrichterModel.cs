/*
 * Holds the battery protection mode settings of a battery inverter: three state-of-charge levels
 * and four switching times kept as GUI-bound values, plus the inverter's database parameters. The
 * T properties turn the stored times into seconds after midnight, and the two restore methods
 * recreate the GUI values from the factory to return them to defaults.
 */
using QuareTix.Common;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Cluster
{
    public class BatteriewechselrichterModel
    {
        #region Properties

        public BatterieInvDb2Calc Parameter { get; set; }

        public ValueForGui<int> SocStufe1 { get; set; }

        public ValueForGui<int> SocStufe2 { get; set; }

        public ValueForGui<int> SocStufe3 { get; set; }

        /// <summary>
        /// Seconds since midnight from hour and minute only, any seconds are dropped; a time
        /// converted to 07:30 gives 7 * 3600 + 30 * 60 = 27000. The other three work the same way
        /// on their own time.
        /// </summary>
        public double T1Stufe1 { get { return Time1Stufe1.Value.ToDateTime().Hour * 3600 + Time1Stufe1.Value.ToDateTime().Minute * 60; } }

        public double T1Stufe2 { get { return Time1Stufe2.Value.ToDateTime().Hour * 3600 + Time1Stufe2.Value.ToDateTime().Minute * 60; } }

        public double T2Stufe1 { get { return Time2Stufe1.Value.ToDateTime().Hour * 3600 + Time2Stufe1.Value.ToDateTime().Minute * 60; } }

        public double T2Stufe2 { get { return Time2Stufe2.Value.ToDateTime().Hour * 3600 + Time2Stufe2.Value.ToDateTime().Minute * 60; } }

        public ValueForGui<string> Time1Stufe1 { get; set; }

        public ValueForGui<string> Time1Stufe2 { get; set; }

        public ValueForGui<string> Time2Stufe1 { get; set; }

        public ValueForGui<string> Time2Stufe2 { get; set; }
        #endregion

        public BatteriewechselrichterModel()
        {
            // Parameter starts as a newly constructed BatterieInvDb2Calc and neither restore
            // method touches it.
            Parameter = new BatterieInvDb2Calc();

            Time1Stufe1 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime1Stufe1);
            Time2Stufe1 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime2Stufe1);
            Time1Stufe2 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime1Stufe2);
            Time2Stufe2 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime2Stufe2);

            SocStufe1 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe1);
            SocStufe2 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe2);
            SocStufe3 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe3);
        }

        /// <summary>
        /// Puts the four switching times of the battery protection mode back to their defaults.
        /// </summary>
        public void RestoreTimeSettingsToDefault()
        {
            // Assigns new objects instead of setting Value, so code that kept a reference to the
            // earlier objects still sees the old times.
            Time1Stufe1 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime1Stufe1);
            Time2Stufe1 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime2Stufe1);
            Time1Stufe2 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime1Stufe2);
            Time2Stufe2 = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.BatterieschonbetriebTime2Stufe2);
        }

        /// <summary>
        /// Puts switching times and state-of-charge levels back to the factory values.
        /// </summary>
        public void RestoreParametersToFactoryDefaults()
        {
            // Reuses the time reset, then recreates the three SOC levels the same way the
            // constructor does.
            RestoreTimeSettingsToDefault();
            SocStufe1 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe1);
            SocStufe2 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe2);
            SocStufe3 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.BatterieschonbetriebSOCStufe3);
        }
    }
}
