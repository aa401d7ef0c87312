using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main {
    /// <summary>
    /// Zentrale Verwaltungsklasse für die automatische Wechselrichter-Verschaltung.
    /// Enthält einen Teilprozess des gesamten Berechnungsablaufs ab der Ermittlung aller theoretisch
    /// möglichen Lösungen.
    /// </summary>
    class AutomaticVsManagement {
        #region Properties

        /// <summary>
        /// Single shared instance that holds the calculated wiring options and the filtered list
        /// shown in the results view.
        /// </summary>
        private AutomaticVsDTO mAPara;
        private static AutomaticVsManagement msInstance;

        private readonly WRVsStatisticsGenerator statisticsGenerator;
        private List<AutomaticPvSystem> mListeVs;
        private List<AutomaticPvSystem> mDisplayedListSys;
        private PunkteAnlagenWr mWrSettings;

        #endregion //Properties

        protected AutomaticVsManagement() {
            statisticsGenerator = WRVsStatisticsGenerator.GetInstance();
            mDisplayedListSys = new List<AutomaticPvSystem>();
            mListeVs = new List<AutomaticPvSystem>();
            VsParameter();
        }

        public static AutomaticVsManagement GetInstance() {
            // Created lazily on first access without locking, so it is meant to be used from the
            // UI thread.
            return msInstance ?? (msInstance = new AutomaticVsManagement());
        }

        /// <summary>
        /// Öffentlicher Zugriff auf die SettingsListe
        /// </summary>
        public PunkteAnlagenWr gPunkteWrTypenGlobal {
            get {
                return mWrSettings;
            }
            set {
                mWrSettings = value;
            }
        }

        /// <summary>
        /// Anzahl der Verschaltungen pro Seite
        /// </summary>
        private int gSeitenAnzahl;

        public int AnzahlVsProSeite {
            get {
                return gSeitenAnzahl;
            }
            set {
                gSeitenAnzahl = value;
            }
        }

        /// <summary>
        ///  Einstellung für die Übereinstimmung für Symmetriekriterium (Gleichheit oder Toleranz)
        /// </summary>
        public bool VisibleToleranz {
            get;
            set;
        }

        public AutomaticVsDTO APara {
            get {
                return mAPara;
            }
            set {
                mAPara = value;
            }
        }

        /// <summary>
        /// Berechnung der Wechselrichtervarianten und Verschaltungen.
        /// Der Benutzeroberfläche wird ein Fortschrittsbalken übergeben.
        /// </summary>
        /// <param name="aFormMeldung">Das Meldungsfenster für den Fortschritt.</param>
        public void HauptalgorithmusVerschaltung(FormMessage aFormMeldung) {
            statisticsGenerator.SetParameter(APara);
            // Replaces every earlier result; the label callback reports progress to the message
            // window.
            mListeVs = statisticsGenerator.CalculateVariants(new SetLabel(aFormMeldung.SetLabelMethod));
            Application.DoEvents();
            // A true result from BeginFourthStep ends the run here, leaving the unfiltered
            // variants in mListeVs.
            if (aFormMeldung.BeginFourthStep()) {
                aFormMeldung.Close();
            } else {
                Application.DoEvents();
                GroesseVerschaltungsListeFiltern();
                AllgemeineFilterung();
            }
        }

        public void ClearDisplayedList() {
            mDisplayedListSys.Clear();
        }

        /// <summary>
        /// Symmetry filtering runs only for a single module field without 3D data, and the system
        /// filter always runs after it.
        /// </summary>
        public void AllgemeineFilterung() {
            if (mListeVs.Count == 0)
                return;

            if (!ModelClass.Instance.SystemData.Has3D && 
                ModelClass.Instance.PVModule.Modulfelder.Count == 1)
                mListeVs = SchieflastFactory.CreateSchieflast(new List<WrObj>()).FilterList(mListeVs);

            SystemFactory sysMak = new SystemFactory(mListeVs);
            mListeVs = sysMak.FilterObjects(APara.OneArea, APara.ModuleAreas);
        }

        /// <summary>
        /// Drops options that use more inverter types than the configured maximum; any exception,
        /// e.g. an unset criterion, leaves the list unchanged.
        /// </summary>
        public void GroesseVerschaltungsListeFiltern() {
            try {
                var verschaltungsKriterien = new {
                    wrTypen = ModelClass.Instance.InverterData.Verschaltungskriterien.AnzahlWRTypen.Value,
                };

                mListeVs = mListeVs.Where(aVs => aVs.AnzahlWrTypen <= verschaltungsKriterien.wrTypen).ToList();
            } catch {
            }
        }

        #region Ergebnisanzeige

        /// <summary>
        /// Filtert die angezeigte Liste der Verschaltungsmöglichkeiten nach den Unterschieden
        /// </summary>
        /// <param name="all">wenn true, dann alle Ergebnisse anzeigen,
        /// wenn false, nur Ergebnisse anzeigen, die bestimmte Kriterien für die Strings erfüllen.
        /// Diese Kriterien wurden über den parameter "Toleranz" im Benutzer-Interface
        /// definiert</param>
        public void UnetitesListFilter(bool all) {
            // With the tolerance setting off, only options whose strings fall into exactly two
            // different kinds are kept.
            if (!all) {
                mDisplayedListSys = mListeVs.Where(aVs => new SolarGenerator(aVs,
                    APara.ModuleAreas.AreaList(aVs.ConnectedModulAreaIDs)).GetDifferentStrings() == 2).ToList();
            } else {
                // Shares the same list instance instead of copying it, so later reassignment of
                // mListeVs does not affect it but in-place changes would.
                mDisplayedListSys = mListeVs;
            }
        }

        public int GetNumberOfDisplayedItems() {
            return mDisplayedListSys.Count;
        }

        /// <summary>
        /// Sets up fresh parameters for this run; it returns false only when the calculation threw.
        /// </summary>
        public bool ListFilter(ModuleAreaList aFeldListe, List<Products_PVInvGridConn> inverterListe, FormMessage aFormMessage) {
            AutomaticVsDTO values = new AutomaticVsDTO {
                ModuleAreas = aFeldListe,
                Inverters = inverterListe,
            };
            APara = values;
            if (!FilterListLastStep(aFormMessage)) {
                return false;
            }
            return true;
        }

        public bool FilterListLastStep(FormMessage aFormMessage) {
            try {
                Application.DoEvents();
                // A true result from BeginSecondStep ends the run early but still reports success.
                if (aFormMessage.BeginSecondStep()) {
                    aFormMessage.Close();
                    return true;
                }
                Application.DoEvents();
                HauptalgorithmusVerschaltung(aFormMessage);
                // The display filter must run after the calculation, because it reads mListeVs.
                UnetitesListFilter(VisibleToleranz);
                aFormMessage.Close();
                return true;
            } catch (Exception) {
                aFormMessage.Close();
                return false;
            }
        }



        /// <summary>
        /// Throws if the displayed list is empty.
        /// </summary>
        public AutomaticPvSystem GetFirstItem() {
            return mDisplayedListSys[0];
        }

        /// <summary>
        /// Indices are 1-based and inclusive, e.g. 11..20 returns items 10 to 19; if upIndex is
        /// past the end, the page ends at the last item.
        /// </summary>
        public List<AutomaticPvSystem> GetD3Elements(int lowIndex, int upIndex) {
            if (upIndex > mDisplayedListSys.Count) {
                upIndex = mDisplayedListSys.Count;
            }
            if (mDisplayedListSys.Count == 0) {
                return mDisplayedListSys;
            }
            return mDisplayedListSys.GetRange(lowIndex - 1, upIndex - lowIndex + 1);
            }

        #endregion //Ergebnisanzeige

        #region private Method

        /// <summary>
        /// Initialisiert die nötigen Parameter.
        /// </summary>
        private void VsParameter() {
            AnzahlVsProSeite = IniObj.Instance.AnzahlVsProSeite;
            VisibleToleranz = IniObj.Instance.IsToleranz;
        }
        #endregion //private Method

    }
}
