using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.IO;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Serialization;

    /// <summary>
    /// Einige Einstellungen für die verfügbaren Funktionen im Programm
    /// </summary>
    public class FeatureSettings : IFeaturesManager, QuareTix.Common.ILanguage
    {
        #region private members
        private static FeatureSettings _Inst = null;

        private static bool _FullMeteoSyn = false;
        private static bool _GenerateMeteo = false;

        private bool _WithCsvExport = false;
        private bool _CanEnterDBFolder = false;
        private bool _CoverageRatio = false;
        List<string> _EconomySystems = null;
        private bool _WithEnergyBalance = false;
        private bool _FinancialAnalysis = false;
        private bool _HasMaxModuleNumber = false;
        private bool _WithInverterFilterSMA = false;
        private bool _WithLanguageSelection = false;
        List<string> _Languages = null;
        private int _MaxModuleNumber = 0;
        private bool _WithMultipleAreas = false;
        private bool _WithMeteoParameter = false;
        private bool _WithEinspeiseAbregelung = false;
        private bool _WithWeitereParameter = false;
        private bool _WithHorizon = false;
        private bool _WithPhotoPlan = false;
        List<string> _PvSystems = null;
        private bool _ShowButtonStandardTerms = false;
        private bool _SystemSelection = false;
        List<string> _UnitSystems = null;
        private bool _UnitsSelection = false;
        List<string> _VisibleMenuItems = null;
        #endregion

        /// <summary>Tag of a menu whose items are shown whatever the features say.</summary>
        public const string _ParameterToShowAlwaysOnM = "ShowAlways";

        #region public properties
        /// <summary>
        /// Gets the inst.
        /// </summary>
        public static FeatureSettings Inst
        {
            get
            {
                // Lazy creation without locking: two threads reaching this check at once can each
                // build an instance and read the file twice, and only the last assignment is kept.
                if (_Inst == null)
                {
                    _Inst = new FeatureSettings();
                }
                return _Inst;
            }
        }

        /// <summary>
        /// Flag für die Option erweiterten Einstrahlungsstation ueber MeteoSyn  verfuegbar ist
        /// </summary>
        public static bool FullMeteoSyn
        {
            get
            {
                return _FullMeteoSyn;
            }
            private set
            {
                _FullMeteoSyn = value;
            }
        }

        /// <summary>
        /// Flag ob eigenstaendige Meteo-Files mit pv*sol premium generiert werden koennen
        /// </summary>
        public static bool GenerateMeteo
        {
            get
            {
                return _GenerateMeteo;
            }
            private set
            {
                _GenerateMeteo = value;
            }
        }

        /// <summary>
        /// Flag für CSV Export verfügbar
        /// </summary>
        public bool WithCsvExport
        {
            get
            {
                return _WithCsvExport;
            }
            private set
            {
                _WithCsvExport = value;
            }
        }

        /// <summary>
        /// Flag für Datenbank-Ordner umstellbar
        /// </summary>
        public bool CanEnterDBFolder
        {
            get
            {
                return _CanEnterDBFolder;
            }
            private set
            {
                _CanEnterDBFolder = value;
            }
        }

        /// <summary>
        /// The coverage ratio.
        /// </summary>
        public bool CoverageRatio
        {
            get
            {
                return _CoverageRatio;
            }
            private set
            {
                _CoverageRatio = value;
            }
        }

        /// <summary>
        /// Liste der verfügbaren Wirtschaftlichkeitssysteme
        /// </summary>
        public List<string> EconomySystems
        {
            get
            {
                return _EconomySystems;
            }
            private set
            {
                _EconomySystems = value;
            }
        }

        /// <summary>
        /// The with energy balance.
        /// </summary>
        public bool WithEnergyBalance
        {
            get
            {
                return _WithEnergyBalance;
            }
            private set
            {
                _WithEnergyBalance = value;
            }
        }

        /// <summary>
        /// The financial analysis.
        /// </summary>
        public bool FinancialAnalysis
        {
            get
            {
                return _FinancialAnalysis;
            }
            private set
            {
                _FinancialAnalysis = value;
            }
        }

        /// <summary>
        /// Flag für deutsche Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasGermanLanguage
        {
            get
            {
                // Each language flag is a case-sensitive lookup of a two-letter code in Languages,
                // so "de" in the file does not count as "DE".
                return  Languages.Contains("DE");
            }
        }

        /// <summary>
        /// Flag für englische Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasEnglishLanguage
        {
            get
            {
                return Languages.Contains("EN");
            }
        }

        /// <summary>
        /// Flag für französische Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasFrenchLanguage
        {
            get
            {
                return Languages.Contains("FR");
            }
        }

        /// <summary>
        /// Flag für spanische Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasSpanishLanguage
        {
            get
            {
                return Languages.Contains("ES");
            }
        }

        /// <summary>
        /// Flag für italienische Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasItalianLanguage
        {
            get
            {
                return Languages.Contains("IT");
            }
        }

        /// <summary>
        /// Flag für polnische Hilfe und Tooltipps enthalten
        /// </summary>
        public bool HasPolishLanguage
        {
            get
            {
                return Languages.Contains("PL");
            }
        }

        /// <summary>
        /// Flag für Einschränkung der verfügbaren Modulanzahl
        /// </summary>
        public bool HasMaxModuleNumber
        {
            get
            {
                return _HasMaxModuleNumber;
            }
            private set
            {
                _HasMaxModuleNumber = value;
            }
        }

        /// <summary>
        /// Flag für den Filter für SMA Wechselrichter verfügbar
        /// </summary>
        public bool WithInverterFilterSMA
        {
            get
            {
                return _WithInverterFilterSMA;
            }
            private set
            {
                _WithInverterFilterSMA = value;
            }
        }

        /// <summary>
        /// Flag für Sprachauswahl verfügbar
        /// </summary>
        public bool WithLanguageSelection
        {
            get
            {
                return _WithLanguageSelection;
            }
            private set
            {
                _WithLanguageSelection = value;
            }
        }

        /// <summary>
        /// Liste der verfügbaren Sprachen
        /// </summary>
        public List<string> Languages
        {
            get
            {
                return _Languages;
            }
            private set
            {
                _Languages = value;
            }
        }

        /// <summary>
        /// Gets the maximal module number.
        /// </summary>
        public int MaxModuleNumber
        {
            get
            {
                return _MaxModuleNumber;
            }
            private set
            {
                _MaxModuleNumber = value;
            }
        }

        /// <summary>
        /// Flag für mehrere Module-Felder verfügbar
        /// </summary>
        public bool WithMultipleAreas
        {
            get
            {
                return _WithMultipleAreas;
            }
            private set
            {
                _WithMultipleAreas = value;
            }
        }

        /// <summary>
        /// Flag für Wetterdatenparameter verfügbar
        /// </summary>
        public bool WithMeteoParameter
        {
            get
            {
                return _WithMeteoParameter;
            }
            private set
            {
                _WithMeteoParameter = value;
            }
        }

        /// <summary>
        /// The with einspeise abregelung.
        /// </summary>
        public bool WithEinspeiseAbregelung
        {
            get
            {
                return _WithEinspeiseAbregelung;
            }
            private set
            {
                _WithEinspeiseAbregelung = value;
            }
        }

        /// <summary>
        /// Flag für weitere Parameter im Modulfeld verfügbar
        /// </summary>
        public bool WithWeitereParameter
        {
            get
            {
                return _WithWeitereParameter;
            }
            private set
            {
                _WithWeitereParameter = value;
            }
        }

        /// <summary>
        /// Flag Horizontbild und Verschattungsfaktor verfügbar 
        /// </summary>
        public bool WithHorizon
        {
            get
            {
                return _WithHorizon;
            }
            private set
            {
                _WithHorizon = value;
            }
        }

        /// <summary>
        /// Flag Einheitensysteme
        /// metrisch und US metrisch
        /// verfügbar (PVSOL premium, PVSOL international)
        /// sonst nur
        /// metrisch
        /// </summary>
        public bool PVSOLUnits
        {
            get
            {
                // "pvsol", "usmetric" and "us" are matched as whole entries, so listing "usmetric"
                // does not make USUnits true.
                return UnitSystems.Contains("pvsol");
            }
        }

        /// <summary>
        /// Flag für "Modulplatte", "Foto-Plan" im Modulfeld verfügbar
        /// </summary>
        public bool WithPhotoPlan
        {
            get
            {
                return _WithPhotoPlan;
            }
            private set
            {
                _WithPhotoPlan = value;
            }
        }

        /// <summary>
        /// Liste der verfügbaren PV-Systeme
        /// </summary>
        public List<string> PvSystems
        {
            get
            {
                return _PvSystems;
            }
            private set
            {
                _PvSystems = value;
            }
        }

        /// <summary>
        /// Flag für Schaltfläche Standardbegriffe anzeigen
        /// </summary>
        public bool ShowButtonStandardTerms
        {
            get
            {
                return _ShowButtonStandardTerms;
            }
            private set
            {
                _ShowButtonStandardTerms = value;
            }
        }

        /// <summary>
        /// Flag für Anlagentypen verfügbar
        /// </summary>
        public bool SystemSelection
        {
            get
            {
                return _SystemSelection;
            }
            private set
            {
                _SystemSelection = value;
            }
        }

        /// <summary>
        /// Nutzung der US-metrischen Units
        /// </summary>
        public bool USMetricUnits
        {
            get
            {
                return (UnitSystems.Contains("usmetric"));
            }
        }

        /// <summary>
        /// Nutzung der US-Standard-Units
        /// </summary>
        public bool USUnits
        {
            get
            {
                return (UnitSystems.Contains("us"));
            }
        }

        /// <summary>
        /// Gets the feature units.
        /// </summary>
        public List<string> UnitSystems
        {
            get
            {
                return _UnitSystems;
            }
            private set
            {
                _UnitSystems = value;
            }
        }

        /// <summary>
        /// Flag für Anzeige des Menüpunktes "Einheitensysteme" verfügbar
        /// </summary>
        public bool UnitsSelection
        {
            get
            {
                return _UnitsSelection;
            }
            private set
            {
                _UnitsSelection = value;
            }
        }

        /// <summary>
        /// Liste der sichtbaren Menü Punkte
        /// </summary>
        public List<string> VisibleMenuItems
        {
            get
            {
                return _VisibleMenuItems;
            }
            private set
            {
                _VisibleMenuItems = value;
            }
        }

        #endregion

        #region constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="FeatureSettings"/> class.
        /// </summary>
        protected FeatureSettings()
        {
            Languages = new List<string>();
            UnitSystems = new List<string>();
            // "PV-Modul-Installation" is always visible, even when no file is found or the file
            // has no menu section; entries from the file are appended after it.
            VisibleMenuItems = new List<string> { "PV-Modul-Installation" };
            PvSystems = new List<string>();
            EconomySystems = new List<string>();

            // Defaults to true before reading, so a "standardbegriffe" option in the file cannot
            // turn the button off; it stays shown whether or not the option is listed.
            ShowButtonStandardTerms = true;

            // Reading happens inside the constructor, so the first access to Inst parses the file;
            // every list must already exist here because the Fill methods only add to them.
            ReadFeatures(ConfigInfo.GetConfigXml(ConfigInfo.FeaturesXml));
        }
        #endregion

        #region public methods

        /// <summary>
        /// Reads the features.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        public void ReadFeatures(string fileName)
        {
            // A missing file is not an error: all flags keep their defaults, the lists stay as the
            // constructor set them, and every language and unit check returns false.
            if (!File.Exists(fileName))
            {
                return;
            }

            // read configuration file
            ConfigFile result;

            // Create an instance of the XmlSerializer.
            using (TextReader reader = new StreamReader(fileName))
            {
                var serializer = new XmlSerializer(typeof(ConfigFile));

                // Use the Deserialize method to restore the object's state.
                result = serializer.Deserialize(reader) as ConfigFile;
            }

            // Deserialize can throw on malformed XML; only a null result is handled here, so an
            // exception escapes to the caller of Inst.
            if (result != null)
            {
                // Program - Section
                FillProgram(result);
                // The Fill methods only append to the lists and never clear them, so calling
                // ReadFeatures a second time duplicates entries and can only switch flags on,
                // never off.
                FillMenu(result);
                FillFeatures(result);
            }
        }

        /// <summary>
        /// Ermittelt ob der Menüpunkt angezeigt werden soll
        /// </summary>
        /// <param name="id">ID des Menüitems</param>
        /// <returns><c>true</c> Menü angezeigt; <c>false</c> Menü nicht angezeigt</returns>
        public bool GuiItemVisible(string id)
        {
            // Comparison is ordinal and case-sensitive, so "menuItem4" and "MenuItem4" are
            // different IDs; duplicates in the list do no harm here.
            return VisibleMenuItems.Exists(i => i.Equals(id));
        }
        #endregion

        #region private methods
        /// <summary>
        /// Lesen der Features
        /// </summary>
        /// <param name="result">configuration</param>
        private void FillFeatures(ConfigFile result)
        {
            if (result.Features == null)
            {
                return;
            }

            ConfigFileFeatures features = result.Features;

            // Anlagentypen
            if (features.Systems != null)
            {
                // SystemSelection depends only on the group ID; PvSystems is filled from the
                // sub-items even when the ID does not match.
                if (features.Systems.ID == "anlagentypen")
                {
                    SystemSelection = true;
                }

                foreach (SubItemType sub in features.Systems.SubItems)
                {
                    PvSystems.Add(sub.ID);
                }
            }

            // Wirtschaftlichkeit
            if (features.FinancialAnalisys != null)
            {
                // Wirtschaftlichkeitsanalyse
                if (features.FinancialAnalisys.ID == "wirtschaftlichkeitsanalyse")
                {
                    FinancialAnalysis = true;
                }

                // The economy system IDs collected here are what WithTariffUpdate later searches
                // for "sys3" or "SysBZS".
                foreach (SubItemType sub in features.FinancialAnalisys.SubItems)
                {
                    EconomySystems.Add(sub.ID);
                }
            }

            // These readers each skip their own missing section, so their order does not matter;
            // each one only sets flags to true.
            FillMeteoParameter(features);
            FillInverters(features);
            FillNetz(features);
            FillPVField(features);
            FillResults(features);
            FillSimulation(features);
        }

        /// <summary>
        /// Lesen Inverters Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillInverters(ConfigFileFeatures features)
        {
            if (features.Inverters == null)
            {
                return;
            }

            foreach (SubItemType item in features.Inverters)
            {
                if (item.ID == "SmaFilterButton")
                {
                    WithInverterFilterSMA = true;
                }
            }
        }

        /// <summary>
        /// Lesen Menu.
        /// </summary>
        /// <param name="result">Result</param>
        private void FillMenu(ConfigFile result)
        {
            if (result.Menu == null)
            {
                return;
            }

            if (result.Menu.SubItems != null)
            {
                foreach (SubItemType sub in result.Menu.SubItems)
                {
                    VisibleMenuItems.Add(sub.ID);
                }
            }

            // Sprache
            if (result.Menu.Languages != null)
            {
                // The language menu entry "menuItem4" is added only when the ID matches, but
                // sub-items are collected either way, so Languages can be filled while language
                // selection stays off.
                if (result.Menu.Languages.ID == "languages")
                {
                    VisibleMenuItems.Add("menuItem4");
                    WithLanguageSelection = true;
                }

                // SubItems is not null-checked here, unlike Menu.SubItems above, so a Languages
                // element with no sub-items fails if the serializer leaves the collection null.
                foreach (SubItemType sub in result.Menu.Languages.SubItems)
                {
                    Languages.Add(sub.ID);
                }
            }

            // Einheitensysteme
            if (result.Menu.Units != null)
            {
                // Same pattern as languages: "menuItem8" and UnitsSelection depend on the ID,
                // while UnitSystems is filled from the sub-items regardless.
                if (result.Menu.Units.ID == "einheitensysteme")
                {
                    VisibleMenuItems.Add("menuItem8");
                    UnitsSelection = true;
                }

                foreach (SubItemType sub in result.Menu.Units.SubItems)
                {
                    UnitSystems.Add(sub.ID);
                }
            }

            // Standardbegriffe
            if (result.Menu.Options != null)
            {
                foreach (SubItemType sub in result.Menu.Options)
                {
                    if (sub.ID == "standardbegriffe")
                    {
                        ShowButtonStandardTerms = true;
                    }

                    // Options are matched one by one, so one list can switch on both the
                    // standard-terms button and the database-folder option.
                    if (sub.ID == "dbordnerumstellen")
                    {
                        CanEnterDBFolder = true;
                    }
                }
            }
        }

        /// <summary>
        /// Lesen Programm Kennung.
        /// </summary>
        /// <param name="result">Result</param>
        private void FillProgram(ConfigFile result)
        {
            if (result.Program == null)
            {
                return;
            }

            // Like the other sections, FullMeteoSyn is null-checked, so a Program section
            // without that element still goes on to read GenerateMeteo.
            if (result.Program.FullMeteoSyn != null && result.Program.FullMeteoSyn.ID != null)
            {
                // Only the exact ID "fullMeteoSynAPI" sets the flag; any other value leaves it
                // false.
                if (result.Program.FullMeteoSyn.ID == "fullMeteoSynAPI")
                {
                    FullMeteoSyn = true;
                }
            }

            // generierte Meteodaten erfasst
            if (result.Program.GenerateMeteo != null)
            {
                if (result.Program.GenerateMeteo.ID == "generateMeteo")
                {
                    GenerateMeteo = true;
                }
            }
        }


        /// <summary>
        /// Lesen Meteo Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillMeteoParameter(ConfigFileFeatures features)
        {
            if (features.Meteo == null)
            {
                return;
            }

            foreach (SubItemType item in features.Meteo)
            {
                // item.ID.Equals throws if a sub-item has no ID, whereas the == comparisons in the
                // other readers just yield false.
                if (item.ID.Equals("meteoPara"))
                {
                    WithMeteoParameter = true;
                }
            }
        }

        /// <summary>
        /// Lesen Netz Einstellung Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillNetz(ConfigFileFeatures features)
        {
            if (features.Netz == null)
            {
                return;
            }

            foreach (SubItemType item in features.Netz)
            {
                if (item.ID.Equals("abregelung"))
                {
                    WithEinspeiseAbregelung = true;
                }
            }
        }

        /// <summary>
        /// Lesen PV-Feld Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillPVField(ConfigFileFeatures features)
        {
            if (features.PVField == null)
            {
                return;
            }

            if (features.PVField.MaxNumberOfModules != null)
            {
                // Convert.ToInt32 throws on non-numeric or out-of-range text such as "abc" or
                // "3000000000"; for a value of "500" the limit becomes 500 and HasMaxModuleNumber
                // is set even when the value is 0.
                MaxModuleNumber = Convert.ToInt32(features.PVField.MaxNumberOfModules.Value);
                HasMaxModuleNumber = true;
            }

            if (features.PVField.SubItems != null)
            {
                // Each item is checked against every known ID, so one list can switch on several
                // PV-field options; unknown IDs are ignored.
                foreach (SubItemType item in features.PVField.SubItems)
                {
                    if (item.ID == "multipleAreaButton")
                    {
                        WithMultipleAreas = true;
                    }

                    if (item.ID == "coveredRoof")
                    {
                        CoverageRatio = true;
                    }

                    if (item.ID == "modulplatte")
                    {
                        WithPhotoPlan = true;
                    }

                    if (item.ID == "horizon")
                    {
                        WithHorizon = true;
                    }

                    if (item.ID == "weiterdreheZs")
                    {
                        WithWeitereParameter = true;
                    }
                }
            }
        }

        /// <summary>
        /// Lesen Results Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillResults(ConfigFileFeatures features)
        {
            if (features.Results == null)
            {
                return;
            }

            foreach (SubItemType item in features.Results)
            {
                if (item.ID == "energiebilanz")
                {
                    WithEnergyBalance = true;
                }
            }
        }

        /// <summary>
        /// Lesen Simulation Feature
        /// </summary>
        /// <param name="features">Features</param>
        private void FillSimulation(ConfigFileFeatures features)
        {
            if (features.Simulation == null)
            {
                return;
            }

            foreach (SubItemType item in features.Simulation)
            {
                if (item.ID == "sim2out")
                {
                    WithCsvExport = true;
                }
            }
        }

        #endregion

        #region Tarifupdate
        /// <summary>
        /// Indication, Tariff should be updatetd
        /// </summary>
        public bool WithTariffUpdate
        {
            get
            {
                // True when either tariff-related economy system is listed; FindIndex returns -1
                // when there is no match, which gives false.
                int indexEco = EconomySystems.FindIndex(a => a.Equals("sys3") || a.Equals("SysBZS"));
                return indexEco > -1;
            }
        }

        #endregion
        #region 3DHouseUpdate
        /// <summary>
        /// Indication, show 3D
        /// </summary>
        public bool With3d
        {
            get
            {
                // Uses a substring match, unlike the exact matches used elsewhere, so any PV
                // system ID containing "vert" turns on 3D.
                return PvSystems.Any(a => a.Contains("vert"));
            }
        }
        #endregion

        /// <summary>
        /// indication for technical and financial parameter changes on batteries
        /// </summary>
        public bool WithBatterieUpdate
        {
            get
            {
                // Exact, case-sensitive match on a single system ID; the battery inverter and
                // generator checks below follow the same pattern with their own IDs.
                int indexBatterie = PvSystems.FindIndex(a => a.Equals("syshybda"));
                return indexBatterie > -1;
            }
        }

        /// <summary>
        /// indication for technical and financial parameter changes on battery inverters
        /// </summary>
        public bool WithBatterieInvUpdate
        {
            get
            {
                int indexBatterie = PvSystems.FindIndex(a => a.Equals("syshybab"));
                return indexBatterie > -1;
            }
        }

        /// <summary>
        /// indication for technical and financial parameter changes on generators
        /// </summary>
        public bool WithGeneratorUpdate
        {
            get
            {
                int indexBatterie = PvSystems.FindIndex(a => a.Equals("syshybgg"));
                return indexBatterie > -1;
            }
        }
    }
}
