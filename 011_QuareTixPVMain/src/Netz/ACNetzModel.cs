/*
 * Holds the AC grid settings of a PV model as GUI values, each built by ValueForGUIFactory from
 * its own GUI id in the constructor, and turns some of them into display text. The phase count
 * drives three yes/no checks and the phase text. AcGridText joins the voltage with its unit and
 * that phase text. The curtailment text depends on the IstProzentualeAbregelung flag, which starts
 * false. The text members read the current values each time they are called.
 */
using QuareTix.PV.Main.Properties;
using QuareTix.PV;

namespace QuareTix.PV.Main.Netz
{
    public class ACNetzModel
    {
        #region Constructor
        /// <summary>
        /// Each value gets its own GUI id, so the ids decide the defaults and units; the two flags
        /// start with curtailment off and total loss on.
        /// </summary>
        public ACNetzModel()
        {
            NetzSpannung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Netzspannung);
            AnzahlPhasen = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzahlPhasen);
            Verschiebefaktor = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Verschiebefaktor);
            IstProzentualeAbregelung = false;
            ProzentualeAbregelung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.ProzentualeAbregelung);
            Gesamtverlust = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Gesamtverlust);
            IsGesamtverlust = true;
            CO2kWh = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.CO2kWh);
        }

        #endregion

        #region Netzspannung
        public ValueForGui<double> NetzSpannung { get; set; }
        /// <summary>
        /// Text für die GUI aus Netzspannung und Phasen. Alternativ gibt es eine Textfunktion.
        /// </summary>
        public string AcGridText
        {
            get
            {
                // Gives the voltage with its unit, one space, then the phase text for the current
                // AnzahlPhasen.
                return NetzSpannung.ValueAndUnit + " " + TextPhasen();
            }
        }
        #endregion

        #region AnzahlPhasen
        /// <summary>
        /// wieviel Phasen liefert das örtliche Stromnetz
        /// </summary>
        public ValueForGui<int> AnzahlPhasen { get; set; }
        /// <summary>
        /// The three checks exclude each other; a count outside 1 to 3 makes all three false.
        /// </summary>
        public bool IsEinPhasig
        {
            get
            {
                return (AnzahlPhasen.Value == 1);
            }
        }
        public bool IsZweiPhasig
        {
            get
            {
                return (AnzahlPhasen.Value == 2);
            }
        }
        public bool IsDreiPhasig
        {
            get
            {
                return (AnzahlPhasen.Value == 3);
            }
        }
        /// <summary>
        /// gibt den Text für AnzahlPhasen zurück.
        /// Option 1: wir kommen aus der anzahl
        /// Option 2: wir bekommen die Anzahl eingehend
        /// </summary>
        public string TextPhasen()
        {
            // Passes the current phase count to the overload, so both return the same text.
            return TextPhasen(AnzahlPhasen.Value);
        }
        public string TextPhasen(int anzahlPhasen)
        {
            string retVal;
            // Counts 1 and 3, like any other count, fill RS_Phasig with the number; only 2 uses
            // the fixed RS_SplitPhase text. For example, 4 gives RS_Phasig formatted with 4.
            switch (anzahlPhasen)
            {
                case 1:
                    retVal = string.Format(Resources.RS_Phasig, 1);
                    break;
                case 2:
                    retVal = Resources.RS_SplitPhase;
                    break;
                case 3:
                    retVal = string.Format(Resources.RS_Phasig, 3);
                    break;
                default:
                    retVal = string.Format(Resources.RS_Phasig, anzahlPhasen);
                    break;
            }
            return retVal;
        }
        #endregion

        #region Verschiebefaktor
        public ValueForGui<double> Verschiebefaktor { get; set; }
        #endregion

        #region Abregelung
        public ValueForGui<double> ProzentualeAbregelung { get; set; }
        /// <summary>
        /// ist eine Abregelung eingestellt.
        /// </summary>
        public bool IstProzentualeAbregelung { get; set; }
        public string TextAbregelung()
        {
            // With the flag set, the result is RS_Ja, " - ", the value with its unit and a
            // trailing space; otherwise it is only RS_Nein, and ProzentualeAbregelung is not read.
            if(IstProzentualeAbregelung)
            {
                return Resources.RS_Ja + " - " + ProzentualeAbregelung.ValueAndUnit + " ";
            }
            else
                return Resources.RS_Nein;
        }
        #endregion

        #region Gesamtverlust DC/DC und AC/DC Verlust
        public ValueForGui<double> Gesamtverlust { get; set; }
        /// <summary>
        /// Set to true by the constructor; no member of this class reads it.
        /// </summary>
        public bool IsGesamtverlust { get; set; }
        #endregion

        /// <summary>
        /// Built from its own id like the other values; no text member here uses it.
        /// </summary>
        public ValueForGui<double> CO2kWh { get; set; }
    }
}
