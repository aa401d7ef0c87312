/*
 * Turns an ErrorType value into its display text from the project resources. The value is checked
 * against six types in turn, and the text for the first match is returned.
 */
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.ErrorHandling
{
    /// <summary>
    /// Erweiterung der ErrorType
    /// </summary>
    public static class ErroTypeEnumExtension
    {
        public static string TypAusgabe(this ErrorType anType)
        {
            if (anType == ErrorType.Information)
            {
                return Resources.RS_Information;
            }

            if (anType == ErrorType.Warning)
            {
                return Resources.RS_Warnung;
            }

            if (anType == ErrorType.KeineSimulation)
            {
                return Resources.RS_KeineSimulation;
            }

            if (anType == ErrorType.fehler)
            {
                return Resources.RS_Fehler;
            }

            if (anType == ErrorType.KeineAnlage)
            {
                return Resources.RS_Keine_Anlage;
            }

            if (anType == ErrorType.Ergebnisse)
            {
                return Resources.RS_Ergebnisse;
            }

            // Any value that matches none of the six checks gets the Information text, so an
            // ErrorType without its own branch shows up as Information.
            return Resources.RS_Information;
        }
    }
}
