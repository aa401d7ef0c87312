namespace QuareTix.PV.DB.Properties
{
    /// <summary>
    ///   Strongly typed access to the texts and SQL statements of QuareTix.PV.DB (Properties/Resource.resx).
    /// </summary>
    internal class Resource
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("QuareTix.PV.DB.Properties.Resource", typeof(Resource).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        /// <summary>
        ///   Looks up a localized string similar to Wrong database version..
        /// </summary>
        internal static string RS_FalscheDatenbankversion {
            get {
                return ResourceManager.GetString("RS_FalscheDatenbankversion", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to New entry.
        /// </summary>
        internal static string RS_NeuerEintrag {
            get {
                return ResourceManager.GetString("RS_NeuerEintrag", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The Access database {0} cannot be imported: the Jet OLE DB provider is available on Windows only..
        /// </summary>
        internal static string RS_AccessImportNichtVerfuegbar {
            get {
                return ResourceManager.GetString("RS_AccessImportNichtVerfuegbar", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to is already in the database..
        /// </summary>
        internal static string RS_IstInDerDatenbankBereitsVorhanden {
            get {
                return ResourceManager.GetString("RS_IstInDerDatenbankBereitsVorhanden", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Do you want to update the database with the values from the project?.
        /// </summary>
        internal static string RS_MochchtenSieDieWerteAusDemProjektMitDerDatenbankAbgleichen {
            get {
                return ResourceManager.GetString("RS_MochchtenSieDieWerteAusDemProjektMitDerDatenbankAbgleichen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to On Cancel the values from the database are used..
        /// </summary>
        internal static string RS_BeiAbbrechenWerdenDieWerteAusDerDatenbankVerwendet {
            get {
                return ResourceManager.GetString("RS_BeiAbbrechenWerdenDieWerteAusDerDatenbankVerwendet", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The database data of the inverter {0} are older than the ones from the project..
        /// </summary>
        internal static string RS_DieDatenbankdateneinesWechselrichtersMitDerBezeichnungx0AreOlderAsTheOnesFromTheProject {
            get {
                return ResourceManager.GetString("RS_DieDatenbankdateneinesWechselrichtersMitDerBezeichnungx0AreOlderAsTheOnesFromTheProject", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The databases do not match..
        /// </summary>
        internal static string RST_NOMATCHINGDBs {
            get {
                return ResourceManager.GetString("RST_NOMATCHINGDBs", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Wrong number of records: {0} expected, {1} found..
        /// </summary>
        internal static string RSt_AnzahlDatensaetzeFalsch {
            get {
                return ResourceManager.GetString("RSt_AnzahlDatensaetzeFalsch", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to No read permission for the file {0}..
        /// </summary>
        internal static string RS_KeinLeseberechtigungDerDate {
            get {
                return ResourceManager.GetString("RS_KeinLeseberechtigungDerDate", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Conversion error in record {0}..
        /// </summary>
        internal static string RS_KonvertierungsfehlerInDatensat {
            get {
                return ResourceManager.GetString("RS_KonvertierungsfehlerInDatensat", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to PV modules.
        /// </summary>
        internal static string RS_PV_Module {
            get {
                return ResourceManager.GetString("RS_PV_Module", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Inverters.
        /// </summary>
        internal static string RS_Wechselrichter {
            get {
                return ResourceManager.GetString("RS_Wechselrichter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Batteries.
        /// </summary>
        internal static string RS_Batterien {
            get {
                return ResourceManager.GetString("RS_Batterien", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Battery inverters.
        /// </summary>
        internal static string RS_Batteriewechselricheter {
            get {
                return ResourceManager.GetString("RS_Batteriewechselricheter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Generators.
        /// </summary>
        internal static string RS_Generatoren {
            get {
                return ResourceManager.GetString("RS_Generatoren", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Tariffs.
        /// </summary>
        internal static string RS_Tarife {
            get {
                return ResourceManager.GetString("RS_Tarife", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Companies.
        /// </summary>
        internal static string RS_Unternehmen {
            get {
                return ResourceManager.GetString("RS_Unternehmen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Utility companies.
        /// </summary>
        internal static string RS_Energieversorger {
            get {
                return ResourceManager.GetString("RS_Energieversorger", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to SELECT ID, Name, UpdatedAt, Version, Description, CreatedBy, CreatedAt, UpdatedBy, IsUserDefined, NumberOfDays, Intervall, [Values] FROM InventoryProductBase.
        /// </summary>
        internal static string SQLSTR_SELECT_ALLLABELENTRIES_FROM {
            get {
                return ResourceManager.GetString("SQLSTR_SELECT_ALLLABELENTRIES_FROM", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to DELETE FROM InventoryProductBase WHERE ID = &#x27;{0}&#x27;.
        /// </summary>
        internal static string SQLSTR_DELETEENTRY_OF_ID {
            get {
                return ResourceManager.GetString("SQLSTR_DELETEENTRY_OF_ID", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to INSERT INTO InventoryProductBase VALUES (@{0}).
        /// </summary>
        internal static string SQLSTR_INSERTTABLE_SOURCETOTABLE {
            get {
                return ResourceManager.GetString("SQLSTR_INSERTTABLE_SOURCETOTABLE", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to , @.
        /// </summary>
        internal static string SQLSTR_SEPCOMMA {
            get {
                return ResourceManager.GetString("SQLSTR_SEPCOMMA", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to @{0}.
        /// </summary>
        internal static string SQLSTR_STRINGFORMATKEY {
            get {
                return ResourceManager.GetString("SQLSTR_STRINGFORMATKEY", resourceCulture);
            }
        }
    }
}
