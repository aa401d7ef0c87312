/*
 * Validates a grid-connected project by reading the shared ModelClass.Instance singleton and
 * returning a list of Error entries, each tagged with a severity such as Error, Warning, Info or
 * Hint. CheckAll starts a fresh list and appends the results of private checks for location,
 * wiring, module areas, consumption, battery, 3D, the report, tariffs, cables and climate data.
 * Most of these checks run only when the matching SystemData flag is set. Two static fields hold
 * wiring and module areas imported from 3D, and VerschaltungsFehlerAus3D checks that imported
 * wiring against those areas; both fields must be filled before that property is read.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;

using QuareTix.Common;
using QuareTix.Simulation;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.IoC;
using QuareTix.PV.Main;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.Properties;
using Ionic.Zip;

namespace QuareTix.PV.Main.ErrorHandling
{
    public class OnGridUeberpruefung
    {
        /// <summary>
        /// Replaced at the start of every CheckAll call, so each call returns a new list rather
        /// than adding to an earlier one.
        /// </summary>
        List<Error> __errorList;

        // Aus 3D importierte Verschaltung
        public static VerschaltungsListe Tmp3dListOfVerschaltungen;

        // Aus 3D importierte Modulflächen
        public static ModuleAreaList Tmp3dListOfModulAreas;

        public List<Error> VerschaltungsFehlerAus3D
        {
            // Calls FehlerListe with true and the imported 3D areas, whereas CheckAll calls it
            // with false and the project's module fields. Reading this property while
            // Tmp3dListOfVerschaltungen is null throws NullReferenceException.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return Tmp3dListOfVerschaltungen.FehlerListe(true, Tmp3dListOfModulAreas); }
        }

        /// <summary>
        /// Prüft ob das Projekt gültig ist
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<Error> CheckAll()
        {
            __errorList = new List<Error>();

            //Prüft Standort
            __errorList.AddRange(ModelClass.Instance.ProjectData.LocationData.CheckForErrors());

            //Prüft Verschaltung
            __errorList.AddRange(ModelClass.Instance.InverterData.Verschaltungen.FehlerListe(false, ModelClass.Instance.PVModule.Modulfelder));

            //Prüft Modulfelder
            __errorList.AddRange(CheckPvAreas());

            //Prüft Verbrauchsdaten
            if (ModelClass.Instance.SystemData.HasConsumption)
            {
                __errorList.AddRange(CheckConsumptions(ModelClass.Instance.VerbrauchData));
            }

            //Prüft Batteriesystem
            if (ModelClass.Instance.SystemData.HasBatterySytem)
            {
                __errorList.AddRange(CheckBatterieSystem());
            }

            //Prüft Modulflächen und Wechselrichter auf 3D
            __errorList.AddRange(Check3D());

            //Prüft ob eine Präsentation erzeugt wurde
            if (ModelClass.Instance.Result.ReportConfig.ReportAvailable == false)
            {
                // Added as a Warning whenever the report configuration says no presentation is
                // available.
                __errorList.Add(new Error(ErrorMessages.PraesentationNichtErzeugt, ErrorType.Warning));
            }

            //Prüft Wirtscahftlichkeitsdaten
            if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
            {
                __errorList.AddRange(ChecklProductionTariffData());
            }

            // This check and the next one run regardless of WithPVSOLEconomy. They warn when
            // feed-in or demand tariffs still need to be selected.
            if (ModelClass.Instance.ProductionTariffList.NeedToSelectTariff)
            {
                __errorList.Add(new Error(ErrorMessages.EinspeisetarifeNichtUebernommen, ErrorType.Warning));
            }

            if(ModelClass.Instance.DemandTariffModel.NeedToSelectTariff)
            {
                __errorList.Add(new Error(ErrorMessages.BezugstarifeNichtUebernommen, ErrorType.Warning));
            }

            //Prüft die Kabeldaten
            if (ModelClass.Instance.SystemData.HasPlan)
            {
                __errorList.AddRange(CheckCalculateCableLists());
            }

            //Prüft ob die gewählten Klimadaten den Projektstandort entsprechen
            if (File.Exists(ModelClass.Instance.Meteo.GetMeteoFile))
            {
                // The climate file header is read only when the file exists on disk.
                WbvHeader wbvHeader = WbvHeaderReader.GetHeader(ModelClass.Instance.Meteo.GetMeteoFile);

                // If the header carries no country, the country comparison is skipped and no
                // message is added.
                if (wbvHeader.Country != null)
                {
                    if (ModelClass.Instance.ProjectData.AnlagenStandort.Country.Value != wbvHeader.Country)
                    {
                        __errorList.Add(new Error(ErrorMessages.BittePruefenSieKlimadaten, ErrorType.Warning));
                    }
                }

            }
            else
            {
                // A missing climate file is only Info, and its path is formatted into the message.
                __errorList.Add(new Error(string.Format(Resources.RS_KeineKlimadatenGefunden, ModelClass.Instance.Meteo.GetMeteoFile), ErrorType.Info));
            }

            return __errorList;
        }

        #region BatterySystemErrrors
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static IEnumerable<Error> CheckBatterieSystem()
        {
            List<Error> batterieSystemErrorList = new List<Error>();
            BatterySystemModel batterySysModel = ModelClass.Instance.BatterySystem;

            // Zero batteries in series gives a Hint, not a Warning.
            if (batterySysModel.NumberOfBatteriesInSeries == 0)
            {
                batterieSystemErrorList.Add(new Error(Resources.RS_Batteriesytemspannung_passt_nicht, ErrorType.Hint));
            }

            // Exactly three parallel strings still passes; four or more gives a Warning.
            if (batterySysModel.NumberOfBatteriesParallel.Value > 3)
            {
                batterieSystemErrorList.Add(new Error(Resources.RS_Nicht_mehr_als_drei_Batteriestränge, ErrorType.Warning));
            }

            // DeltaMaxPower is a tolerance above nominal power. For example, with nominal 5000 and
            // delta 500, a MaxCharge of 5600 exceeds 5500 and warns. The message shows the
            // difference of the ValueGui values, rounded to one decimal.
            if (batterySysModel.MaxCharge.Value > batterySysModel.NominalPower.Value + batterySysModel.DeltaMaxPower)
            {
                batterieSystemErrorList.Add(new Error(string.Format(Resources.RS_MaxLadeL_ÜberNennleistung, AlsavexExtensionMethods.Round(batterySysModel.MaxCharge.ValueGui - batterySysModel.NominalPower.ValueGui, 1)), ErrorType.Warning));
            }

            // Same rule as the charge check, applied to discharge power.
            if (batterySysModel.MaxDischarge.Value > batterySysModel.NominalPower.Value + batterySysModel.DeltaMaxPower)
            {
                batterieSystemErrorList.Add(new Error(string.Format(Resources.RS_MaxEntladeL_ÜberNennleistung, AlsavexExtensionMethods.Round(batterySysModel.MaxDischarge.ValueGui - batterySysModel.NominalPower.ValueGui, 1)), ErrorType.Warning));
            }

            // The local variable is named max, but it holds the result of
            // GetMinimumBoostLoadPower.
            double maxBoostLoadLeistung = ModelClass.Instance.BatterySystem.GetMinimumBoostLoadPower();
            // Warns when boost-load power exceeds 120 percent of MaxCharge. For example, MaxCharge
            // 4000 gives a limit of 4800, so 6000 warns, and the message shows 6000 / 1200 = 5.0.
            if (maxBoostLoadLeistung > (1.2 * ModelClass.Instance.BatterySystem.MaxCharge.Value))
            {
                batterieSystemErrorList.Add(new Error(string.Format(Resources.RS_BattSys_BoostLoadBrauchtHoehereLadeleistung, Math.Round((maxBoostLoadLeistung / 1200), 1)), ErrorType.Warning));
            }

            return batterieSystemErrorList;
        }
        #endregion

        #region 3DErrors
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static IEnumerable<Error> Check3D()
        {
            List<Error> error3DList = new List<Error>();

            // Without 3D, an empty list is returned and none of the 3D checks run.
            if (ModelClass.Instance.SystemData.Has3D == false)
            {
                return error3DList;
            }

            // Prüft ob eine 3D Datei gefunden wurde
            if (Visual3DController.EmptyProjectAnd3D)
            {
                // This is the only place in this class that creates an Error with ErrorType.Error.
                error3DList.Add(new Error(Resources.rs_FehlerKeine3DAnlage, ErrorType.Error));
            }

            Visual3DModel visual3DModel = ModelClass.Instance.Visual3DModel;

            // Prüft ob Unverschaltete Module vorhanden sind
            if (visual3DModel.HasUnverschalteteModule)
            {
                error3DList.Add(new Error(Resources.RS_Warnung_unverschaltete_Module, ErrorType.Warning));
            }

            // Prüft ob Klimadaten geändert wurden, sodass diese nicht mehr mit dem 3D überreinstimmen
            if (Visual3DController.NewMeteo)
            {
                error3DList.Add(new Error(Resources.RS_KlimadatenUngleich3DPlanung, ErrorType.Info));
            }

            // Prüft ob Abschattung vorhanden ist
            if (Visual3DController.HasNoAbschattung)
            {
                error3DList.Add(new Error(Resources.RS_AbschattungNichtVorhanden, ErrorType.Info));
            }

            return error3DList;
        }
        #endregion

        #region VerbrauchsFehler
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static IEnumerable<Error> CheckConsumptions(VerbrauchModel verbrauchModel)
        {
            List<Error> verbrauchsErrorList = new List<Error>();

            // A consumption model with no consumption present yields a single Info message.
            if (verbrauchModel.Verbrauch.Vorhanden == false)
            {
                verbrauchsErrorList.Add(new Error(ErrorMessages.KeinVerbrauch, ErrorType.Info));
            }

            return verbrauchsErrorList;
        }
        #endregion

        #region PVFelderFehler
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static IEnumerable<Error> CheckPvAreas()
        {
            List<Error> moduleAreaErrorList = new List<Error>();

            // Each module area can add up to three messages: roof warning, Photoplan mismatch and
            // data check.
            foreach (ModuleArea moduleArea in ModelClass.Instance.PVModule.Modulfelder)
            {
                if (moduleArea.IsRoof && moduleArea.IsWarning)
                {
                    moduleAreaErrorList.Add(new Error(string.Format(ErrorMessages.DachflaechePruefen, moduleArea.ModulflaechenName), ErrorType.Hint));
                }

                // A PhotoPlan is built from the area's ID, and its results are compared only when
                // a valid result file exists.
                PhotoPlan photoplan = new PhotoPlan(moduleArea.ModulfeldId);
                if (photoplan.HasValidResultFile)
                {
                    PhotoPlan.PhotoPlanResults photoplanResult = photoplan.Results;
                    // A mismatch in either module count or tilt between the Photoplan result and
                    // the area's used values gives one Warning.
                    if (photoplanResult.NumberOfModules != moduleArea.UsedModulAnzahl ||
                        photoplanResult.ModulesTilt != moduleArea.UsedModulneigung)
                    {
                        moduleAreaErrorList.Add(new Error(string.Format(ErrorMessages.PhotoplanNichtMehrKonsistent, moduleArea.ModulflaechenName), ErrorType.Warning));
                    }
                }

                if (moduleArea.CheckData() == false)
                {
                    // Unlike the other two messages here, this text does not include the area
                    // name, so several failing areas produce identical Hints.
                    moduleAreaErrorList.Add(new Error(ErrorMessages.KeineExponentialFunktion, ErrorType.Hint));
                }
            }

            return moduleAreaErrorList;
        }
        #endregion

        #region WirtschaftlichkeitsFehler
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static IEnumerable<Error> ChecklProductionTariffData()
        {
            List<Error> productionTariffErrorList = new List<Error>();
            string errorMessage;

            // The country mismatch below is added once per mismatching tariff. The two date checks
            // are deduplicated by message text, so each of them appears at most once across all
            // tariffs.
            foreach (ProductionTariffModel productionTariffModel in ModelClass.Instance.ProductionTariffList.ProductionTariffModels)
            {
                errorMessage = ErrorMessages.BittePruefenSieDenEinspeisetarif;
                if (ModelClass.Instance.ProjectData.AnlagenStandort.Country.Value != productionTariffModel.CountryIso)
                {
                    productionTariffErrorList.Add(new Error(errorMessage, ErrorType.Warning));
                }

                errorMessage = ErrorMessages.BittePruefenSieEinspeisetarifAnwendungsGueltigkeit;
                // Both dates are cut to the first of their month, so only year and month are
                // compared. Days within the same month compare equal, and a warning follows only
                // when the in-use month is earlier than the commissioning month.
                DateTime inbetriebnahmeDatum = new DateTime(ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Year, ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Month, 1);
                DateTime erstAnwendungsdatumEinspeisetarif = new DateTime(productionTariffModel.InUseFrom.Year, productionTariffModel.InUseFrom.Month, 1);
                // Prüft ob Anwendungsdatum vor dem Inbetriebnahmedatum liegt
                if (inbetriebnahmeDatum.CompareTo(erstAnwendungsdatumEinspeisetarif) > 0 && productionTariffErrorList.FindAll(x => x.ErrorText.Equals(errorMessage)).Count == 0)
                {
                    productionTariffErrorList.Add(new Error(errorMessage, ErrorType.Warning));
                }

                // This comparison uses the full ValidFrom and InUseFrom values without truncation.
                // It warns when validity starts later than use.
                errorMessage = ErrorMessages.BittePruefenSieEinspeisetarifAuszahlungsGueltigkeit;
                // Prüft ob der Anwendungszeitraum vor der Gültigkeit des Einspeisetarifes liegt
                if (productionTariffModel.ValidFrom.CompareTo(productionTariffModel.InUseFrom) > 0 && productionTariffErrorList.FindAll(x => x.ErrorText.Equals(errorMessage)).Count == 0)
                {
                    productionTariffErrorList.Add(new Error(errorMessage, ErrorType.Warning));
                }
            }

            // The demand-tariff country check runs once after the loop, and only when the project
            // has consumption.
            errorMessage = ErrorMessages.BittePruefenSieDenBezugstarif;
            if (ModelClass.Instance.SystemData.HasConsumption)
            {
                if (ModelClass.Instance.ProjectData.AnlagenStandort.Country.Value != ModelClass.Instance.DemandTariffModel.CountryIso)
                {
                    productionTariffErrorList.Add(new Error(errorMessage, ErrorType.Warning));
                }
            }

            return productionTariffErrorList;
        }
        #endregion

        #region KabelFehler
        [MethodImpl(MethodImplOptions.NoInlining)]
        private IEnumerable<Error> CheckCalculateCableLists()
        {
            List<Error> errorList = new List<Error>();
            List<AKabel> kabelliste = ModelClass.Instance.KabelData.Kabelliste;
            // Entries of ErweiterungDerKabel are read by each cable's position in Kabelliste, so
            // both lists are expected to share order and length.
            KabelToCalculate kabelzuberechen = KabelToCalculateFactory.Create();

            EinKabelToCalculate einkabelzuberechen;
            string toCheck, checksField;

            foreach (AKabel kabel in kabelliste)
            {
                if (kabel.HasLeitungsschutzschalter)
                {
                    toCheck = kabel.Leitungsschutzschalter;
                    einkabelzuberechen = kabelzuberechen.ErweiterungDerKabel[kabelliste.IndexOf(kabel)];
                    // Recomputes the recommended circuit breaker from the cable entry's maximum AC
                    // current and its transformer and ENS flags.
                    checksField = new KabelController(kabelzuberechen).LeitungsSchutzschalter(einkabelzuberechen.MaxCurrentAC, einkabelzuberechen.HasTansformer, einkabelzuberechen.HasENS);
                    // A Warning is raised only when the computed value differs from the stored one
                    // and is not the XT_Richtig text.
                    if (!checksField.Equals(toCheck) && !checksField.Equals(Resources.XT_Richtig))
                    {
                        // The message names the cable's inverter and the computed breaker value.
                        errorList.Add(new Error(string.Format(Resources.RS_LeitungsschutzschalterÜberprüfen, kabel.Wechselrichter.Inverter.Name, checksField), ErrorType.Warning));
                    }
                }
                if (kabel.HasFI)
                {
                    toCheck = kabel.FI;
                    einkabelzuberechen = kabelzuberechen.ErweiterungDerKabel[kabelliste.IndexOf(kabel)];
                    // The residual-current device check uses only the maximum AC current, and the
                    // same mismatch rule applies.
                    checksField = new KabelController(kabelzuberechen).FehlerstromSchutzschalter(einkabelzuberechen.MaxCurrentAC);
                    if (!checksField.Equals(toCheck) && !checksField.Equals(Resources.XT_Richtig))
                    {
                        errorList.Add(new Error(string.Format(Resources.RS_FIÜberprüfen, kabel.Wechselrichter.Inverter.Name, checksField), ErrorType.Warning));
                    }
                }
            }

            return errorList;
        }
        #endregion
    }
}
