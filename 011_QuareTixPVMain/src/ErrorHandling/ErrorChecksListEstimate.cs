/*
 * Checks a PV system's inverters against the module areas they feed from, and produces warnings,
 * errors and loss figures. The inverter system and the module area list are set in the constructor
 * and read by every method. Each per-inverter check builds a ValidationWr from the inverter and
 * the areas matching its ConnectedModulAreaIDs. AnzahlModuleIMPPRanges gathers the messages for
 * one inverter, WRsImRange keeps the lowest tolerance result, and CreateMPPListFromWRList fills
 * totals, a dimensioning spread and an averaged loss on an AutomaticPvSystem.
 */
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ErrorHandling;

namespace QuareTix.PV.Main.ErrorHandling
{
    class ErrorChecksListEstimate
    {
        private Inverter.PvSystem _pvSystem;
        private ModuleAreaList _moduleAreaLList;
        
        public ErrorChecksListEstimate(Inverter.PvSystem sys, ModuleAreaList list)
        {
            Verschaltung = sys;
            ModuleAreaList = list;
        }

        /// <summary>
        /// Gets or sets the module area list.
        /// </summary>
        /// <value>The module area list.</value>
        public ModuleAreaList ModuleAreaList 
        {
            get
            {
                return _moduleAreaLList;
            }
            set
            {
                _moduleAreaLList = value;
            }
        }

        /// <summary>
        /// Gets or sets the inverter system.
        /// </summary>
        /// <value>The inverter system.</value>
        public Inverter.PvSystem Verschaltung
        {
            get
            {
                return _pvSystem;
            }
            set
            {
                _pvSystem = value;
            }
        }

        /// <summary>
        /// When the area list does not require a transformer inverter, the result is true;
        /// otherwise it is true only if every inverter has a transformer.
        /// </summary>
        public bool KeinTrafoImWRNotwendig()
        {
            if (ModuleAreaList.TrafoWRNecessary)
            {
                return Verschaltung.All(x => x.HasTrafo);
            }
            return true;
        }

        /// <summary>
        /// Gets the lowest tolerance result of all inverters.
        /// </summary>
        /// <returns>The lowest tolerance result.</returns>
        public int WRsImRange()
        {
           // Runs a fresh validation for each inverter and returns the minimum IsInTolerance value
           // across them.
           return Verschaltung.Min(x=>new ValidationWr(x, ModuleAreaList.AreaList(x.ConnectedModulAreaIDs)).IsInTolerance());
        }

        private Error CreateWarning(string prefix, string text)
        {
            return new Error(string.Format(Resources.ErrorFormat, prefix, text), ErrorType.Warning);
        }

        /// <summary>
        /// Unlike CreateWarning, errors are not built from Resources.ErrorFormat; prefix and text
        /// are joined around the Arg_Empty resource.
        /// </summary>
        private Error CreateError(string prefix, string text)
        {
            return new Error(prefix + Resources.Arg_Empty + text, ErrorType.Error);
        }
        
       /// <summary>
       /// Collects the errors of the inverter with the given index.
       /// </summary>
        /// <returns><c>List<Error></c> with errors.</returns>
        public List<Error> AnzahlModuleIMPPRanges(string alternativbezeichnung , int index)
        {
            // Get the WR in question!!
            WrObj wr = Verschaltung[index - 1];
            
            // check all errors in the selected wr.
            ValidationWr validator = new ValidationWr(wr, ModuleAreaList.AreaList(wr.ConnectedModulAreaIDs));

            // An empty designation stays empty, so the label then starts directly with the
            // inverter word; otherwise the Arg_Dest resource is appended to it.
            string idErrorPre = alternativbezeichnung != string.Empty ? alternativbezeichnung + Resources.Arg_Dest : alternativbezeichnung;

            // The index is 1-based: index 1 reads Verschaltung[0] and is shown as inverter 1 in
            // the label.
            string idText = idErrorPre + Resources.RS_Wechselrichter + Resources.Arg_UInt64 + index;

            List<Error> errorList = new List<Error>();

            // Area-count checks run only for IsAnlagenWr inverters and only when IsEqual accepts
            // the system's module count; these warnings carry the area list's Bezeichnung, not the
            // inverter label.
            if (wr.IsAnlagenWr)
            {
                if (ModuleAreaList.IsEqual(Verschaltung.Modulanzahl))
                {
                    List<ModulanzahlAufFlaechen> anzProFlaeche =  validator.AnzahlModuleProFlaecheKorrekt();
             
                    errorList.AddRange(
                        from item in anzProFlaeche let modText = string.Format(ErrorMessages.ModulabgleichNotwendig, item.Bezeichner, item.ModulanzahlFlaeche, item.VerschalteteAnzahlFleache) select
                            new Error(string.Format(Resources.ErrorFormat,ModuleAreaList.Bezeichnung ,modText ), ErrorType.Warning));
                }
            }

            // The result serves both as flags for the whole inverter and as a sequence of per-MPP
            // errors.
            var checkParameter = validator.MppValidListe.ErrorStrings();

            // Either flag adds one warning, placed after the area warnings and before the MPP
            // errors.
            if (checkParameter.KeineModulanzahlInReiheMoeglich || checkParameter.KeineStraengeMoeglich)
            {
                errorList.Add(CreateWarning(idText, ErrorMessages.WRKeinenAuslegungsbereich));
            }

            // Each MPP error is labelled with the inverter, the MppKonfigZeile resource and that
            // tracker's identifier.
            errorList.AddRange(from error in checkParameter select CreateError(idText + Resources.MppKonfigZeile + error.MppBezeichner, error.Text));

            errorList.AddRange(from item in validator.ErrorStrings select CreateError(idText, item));

            return errorList;
        }

        /// <summary>
        /// Estimates the efficiency loss of the given inverter.
        /// </summary>
        /// <param name="wr">The wr.</param>
        /// <returns>The estimated loss.</returns>
        public double Verlustabschaetzung(WrObj wr)
        {
            // The first tracker's area supplies the reference voltage, so the inverter needs at
            // least one MPP tracker.
            double correctVoltage = ModuleAreaList.Spannung(wr.MppListe[0].ModuleAreaID);

            double wrPowerRating = wr.Inverter.DcPowerRating;
            double wrEta = wr.Inverter.ChangeOfEta/100;

            double value = 0;

            foreach (MPPTracker mppItem in wr.MppListe)
            {
                // Anlagen inverters use each tracker's own area voltage; all others use the first
                // tracker's voltage for every tracker.
                double usedVoltage = wr.IsAnlagenWr ? ModuleAreaList.Spannung(mppItem.ModuleAreaID) : correctVoltage;
                // Abs keeps over- and under-sizing from cancelling. Example: 2 modules, voltage
                // 30, 10 in series, rating 250, factor 0.02 gives |2 × (300 − 250) × 0.02| = 2.
                value += System.Math.Abs(mppItem.AnzahlModule * (usedVoltage * mppItem.NumberInSeries - wrPowerRating) * wrEta);
            }

            return value;
        }

        /// <summary>
        /// Initialises the verlust.
        /// </summary>
        /// <param name="autoSystem">The auto system.</param>
        void InitialisiereVerlust(AutomaticPvSystem autoSystem)
        {
            // Reset first so a repeated call does not add to an earlier result.
            autoSystem.DiffTeilDim = 0;
            // With one inverter there is no neighbour pair, and returning here avoids dividing by
            // Count − 1 = 0.
            if (autoSystem.Count == 1)
            {
                return;
            }

            // Summing neighbour differences telescopes to last minus first factor: factors 1.0,
            // 1.2, 1.5 sum to 0.5, and the final division by 2 gives 0.25.
            for (int i = autoSystem.Count-1; i >= 0; i--)
            {
                if (i == 0)
                {
                    continue;
                }

                    ValidationWr validator1 = new ValidationWr(autoSystem[i], ModuleAreaList.AreaList(autoSystem[i].ConnectedModulAreaIDs));
                    ValidationWr validator2 = new ValidationWr(autoSystem[i - 1], ModuleAreaList.AreaList(autoSystem[i - 1].ConnectedModulAreaIDs));
                    autoSystem.DiffTeilDim = autoSystem.DiffTeilDim + validator1.Dimensionierungsfaktor - validator2.Dimensionierungsfaktor;
            }
            
           autoSystem.DiffTeilDim = System.Math.Abs(autoSystem.DiffTeilDim / (autoSystem.Count - 1));
        }

        /// <summary>
        /// Automatisches Auslegungsergebnis von MPPListe generieren.
        /// </summary>
        /// <param name="autoSystem">The auto system.</param>
        public void CreateMPPListFromWRList(AutomaticPvSystem autoSystem)
        {
            
            // The order matters: InitialisiereVerlust must set DiffTeilDim before SetSortType
            // runs, and the loss is computed last.
            autoSystem.GesAnzahlAutomatic = autoSystem.Sum(x => x.Haeufigkeit);
           autoSystem.CalculateAnzahlWrTypen();
            InitialisiereVerlust(autoSystem);
            autoSystem.SetSortType();
            // Adds each inverter's estimated loss and divides by the system's module count to give
            // a loss per module.
            autoSystem.Wirkungsgradverlust = autoSystem.Sum(a => Verlustabschaetzung(a)) / autoSystem.Modulanzahl;

           

        }
    }
}
