namespace QuareTix.Common.BinFiles
{
    /// <summary>
    /// Element and attribute names of the program's ini file (an XML file), and the formats used
    /// for the texts built from its values.
    /// </summary>
    public static class IniTypes
    {
        public const string Adresse1Name = "Adresse1";
        public const string Adresse2Name = "Adresse2";
        public const string AnsprechpartnerName = "Ansprechpartner";
        /// <summary>Prefix of the numbered battery attributes.</summary>
        public const string BatteryId = "BatteryId";
        public const string BildpfadName = "Bildpfad";
        public const string BreiteStatusName = "BreiteStatus";
        public const string CalculateYieldLossDueToShadingName = "CalculateYieldLossDueToShading";
        /// <summary>Caption alone, e.g. "Contact:".</summary>
        public const string CaptionFormat = "{0}:";
        /// <summary>Caption and value, e.g. "Phone: 123".</summary>
        public const string CaptionValueFormat = "{0}: {1}";
        public const string ClimateDataName = "ClimateData";
        public const string CountryName = "Country";
        public const string DbSearchName = "DbSearch";
        public const string DbSearchResultName = "DbSearchResult";
        public const string DrawingFrameName = "DrawingFrame";
        public const string EMailName = "EMail";
        public const string FavoritesName = "Favoritenverwaltung";
        public const string FensterGroesseXName = "FensterGroesseX";
        public const string FensterGroesseYName = "FensterGroesseY";
        public const string FensterMaxName = "FensterMax";
        public const string FormerDbFilesImportedName = "FormerDbFilesImported";
        public const string HoeheMeldungenName = "HoeheMeldungen";
        /// <summary>Prefix of the numbered inverter attributes.</summary>
        public const string InverterIds = "InverterId";
        public const string IsOnceADayName = "IsOnceADay";
        public const string LandName = "Land";
        public const string LanguageSetting = "Language";
        public const string LastUpdateName = "LastUpdate";
        /// <summary>Element of older ini files whose attributes may carry the language.</summary>
        public const string LegacyUnitSetting = "UnitSetting";
        public const string LegendName = "Legend";
        public const string LooknFeelName = "LooknFeel";
        public const string ManufactorId = "ManufactorId";
        public const string MaxNumberOfInvertersForResultsName = "MaxNumberOfInvertersForResults";
        public const string MeteoSchnittstelleName = "MeteoSchnittstelle";
        public const string NumberSearchEntries = "NumberSearchEntries";
        public const string PaperSizeName = "PaperSize";
        public const string ProgramGUI = "ProgramGUI";
        public const string ProgramGUIName = "ProgramGUI";
        public const string ProgrammVersionName = "ProgrammVersion";
        public const string ProjectName = "Project";
        public const string ProjectNewName = "ProjectNew";
        public const string ProjectsAttributeName = "Projects";
        /// <summary>Same as ProjectsAttributeName, so the projects folder read back is the one written.</summary>
        public const string ProjectsName = "Projects";
        public const string RecentProjectName = "RecentProject";
        public const string RecentProjectPath = "Path";
        public const string RecentProjectsName = "RecentProjects";
        /// <summary>Region (ISO 3166 three-letter code) that always uses the German template.</summary>
        public const string RegionUsingGermanTemplate = "DEU";
        /// <summary>Attribute of older ini files that carried the language.</summary>
        public const string RegionalSettingName = "RegionalSetting";
        /// <summary>Enum format of a regional template's folder name: the template's name, e.g. "DEU".</summary>
        public const string RegionalTemplateFolderFormat = "G";
        public const string RegionalTemplateName = "RegionalTemplate";
        /// <summary>Prefix of the numbered entry attributes (Id0, Id1, ...).</summary>
        public const string ResultSearchEntryId = "Id";
        /// <summary>Same as DbSearchResultName, so the search results read back are the ones written.</summary>
        public const string ResultSearchName = "DbSearchResult";
        public const string ResultsName = "Results";
        public const string SaveHourlySimulationResultsName = "SaveHourlySimulationResults";
        public const string SchaltplanName = "Schaltplan";
        public const string SelectedUnitSystemName = "SelectedUnitSystem";
        public const string ShowOnlyActiveInverter = "ShowOnlyActiveInverter";
        public const string ShowPageChangeMessageName = "ShowPageChangeMessage";
        public const string ShowSimulationAbortedMessageName = "ShowSimulationAbortedMessage";
        public const string StatusAnzeigenName = "StatusAnzeigen";
        public const string TelefaxName = "Telefax";
        public const string TelefonName = "Telefon";
        public const string UnitSystemAttributeName = "UnitSystemAttribute";
        public const string UnitSystemIdName = "UnitSystemId";
        public const string UnternehmenName = "Unternehmen";
        public const string UpdateInternetName = "UpdateInternet";
    }

    /// <summary>Root element name of the program's XML settings files.</summary>
    public static class FileVersionInfos
    {
        public const string FilePathBase = "QuareTixPV";
    }

    /// <summary>XML declaration of the program's settings files.</summary>
    public static class BaseInformation
    {
        public const string XmlVersion = "1.0";
        public const string XmlEncoding = "utf-8";
        public const string XmlStandalone = "yes";
    }
}
