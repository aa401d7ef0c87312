/*
 * Public static fields hold the module's user-facing message texts, each read from the generated
 * Resources class when Messages is first initialized. Callers read these fields instead of using
 * the resource keys directly.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    using QuareTix.MeteoSynModul.Properties;

    public class Messages
    {
        public static string FehlendeInformation = Resources.Fehlende_Informationen_konnten_nicht_ermittelt_werden;
        public static string FileIstImportiert = Resources.Messages_FileIstImportiert_Das_File_ist_importiert;
        public static string FormatFehler = Resources.Messages_FormatFehler_Das_ausgewählte_File_ist_nicht_im_korrekten_Format;
        public static string FileIstSchonInDerDatenbank = Resources.Messages_FileIstSchonInDerDatenbank_Das_ausgewählte_File_ist_schon_in_der_Datenbank;
        public static string FileExistiertSchon = Resources.Messages_FileExistiertSchon_Das_ausgewählte_File_ist_schon_im_MeteoSyn___Ordner;
        /// <summary>
        /// The fields are not readonly, so assigning one replaces the text for every later caller.
        /// The text is read only once, so a later change to the resource culture does not update
        /// it.
        /// </summary>
        public static string FileIstGesperrt = Resources.Messages_FileIstGesperrt_Das_File__0__wird_von_einer_anderen_Anwendung_verwendet;
        public static string FehlerBeimImport = Resources.Messages_FehlerBeimImport_Während_des_Imports_ist_ein_Fehler_aufgetreten;
        public static string FileNichtGefunden = Resources.Messages_FileNichtGefunden_Das_File__0__existiert_nicht;
        public static string KeinFileAngegeben = Resources.Messages_KeinFileAngegeben_Es_wurde_kein_File_angegeben;
        /// <summary>
        /// This field reads the same resource key as FileExistiertSchon, so both fields start with
        /// identical text.
        /// </summary>
        public static string FileIstSchonImOrdner = QuareTix.MeteoSynModul.Properties.Resources.Messages_FileExistiertSchon_Das_ausgewählte_File_ist_schon_im_MeteoSyn___Ordner;
        public static string FileKonnteNichtErzeugtWerden = Resources.Wbv_File_konnte_nicht_erzeugt_werden;
    }
}
