/*
 * Checks how one inverter is wired against limits taken from its inverter data. Generator power
 * comes from the module areas and the modules connected per module field, and inverter current is
 * the sum over MPP trackers of module MPP current times strings. Both values are compared with
 * absolute limits (orange) and relative limits (green), and the inverter-level result is combined
 * with per-tracker checks into a traffic-light rating. Error texts and per-area module-count
 * mismatches are also produced. Every derived value is recomputed on each access from the
 * inverter, its limits and the area list set in the constructor.
 */
using QuareTix.Common;
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ErrorHandling;

namespace QuareTix.PV.Main.Inverter
{
    public class ValidationWr
    {
        #region Werthaltung
        private WRGrenzen _grenze;
        private WrObj _wr;

        private ModuleAreaList _areaList
        {
            get;
            set;
        }
        #endregion

        #region Konstruktoren
        public ValidationWr(WrObj wr, ModuleAreaList areaList)
        {
            Wr = wr;
            // The limits are built from wr.Inverter, so wr must not be null here; Wr is assigned
            // first and has a private setter, so the inverter cannot be swapped later.
            Grenze = new WRGrenzen(wr.Inverter);
            _areaList = areaList;
        }
        #endregion

        #region Eigenschaften
        /// <summary>
        /// Leistung der Inverter darf nie maximalleistung des Wechselrichters überschreiten
        /// </summary>
        public bool AbsMaxLeistungsGrenzeVerletzt
        {
            // Only the limit is rounded to 3 decimals; the generator power is compared unrounded,
            // so a value a tiny bit above the rounded limit already counts as a violation.
            get { return GeneratorleistungWr > Grenze.AbsMaxLeistung.Round(3); }
        }

        /// <summary>
        /// Der Wechselrichter Strom darft nie den Maxstrom des WR überschreiten
        /// </summary>
        public bool AbsMaxStromVerletzt
        {
            get { return StromWr > Grenze.AbsMaxStromWR.Round(3); }
        }

        /// <summary>
        /// Besteht nur in Communicationsmodus keine Fehlermeldung
        /// </summary>
        public bool AbsMinLeistungsGrenzeVerletzt
        {
            // Same comparison against the lower absolute limit; this is the only check that uses a
            // strict less-than on the minimum side.
            get { return GeneratorleistungWr < Grenze.AbsMinLeistung.Round(3); }
        }

        /// <summary>
        /// Generatorleistung ist berechnete Leistung des WR unter berücksichtigung der OUTPUt leistung
        /// </summary>
        public double GeneratorleistungWr
        {
            get
            {
                return _areaList.GeneratorLeistung(Wr.VerschalteteModuleProModulfeld);
            }
        }

        public WRGrenzen Grenze
        {
            get { return _grenze; }
            set { _grenze = value; }
        }

        public ValidationMPPList MppValidListe
        {
            get
            {
                ValidationMPPList vMPPList = new ValidationMPPList();
                // A new list is built on every access, with one entry per tracker in MppListe
                // order, each paired with the area whose ID matches the tracker's ModuleAreaID.
                // IsGreen and IsOrange rely on this order to index it with the same i as MppListe.
                vMPPList.AddRange(Wr.MppListe.Select(m => new ValidationMppTracker(Wr, m, _areaList.Area(m.ModuleAreaID))));
                return vMPPList;
            }
        }
        public double MinStromWr
        {
            get
            {
                // Only the first tracker's area is used, so the value reflects a single module
                // type even when trackers feed from different areas.
                return _areaList.Area(Wr.MppListe[0].ModuleAreaID).Modul.StromImMpp().Round(3);
            }
        }
        /// <summary>
        /// Leistung der WR muss immer kleiner gleich Maxvalue EN min Abschaltleistung sein.
        /// </summary>
        public bool RelMaxLeistungsGrenzeGueltig
        {
            get { return GeneratorleistungWr <= Grenze.RelMaxLeistung.Round(3); }
        }

        public bool RelMaxStromGueltig
        {
            get
            {
                return StromWr <= Grenze.RelMaxStromWR.Round(3);
            }
        }

        /// <summary>
        /// Nennleistung der WR, muss immer kleiner sein als Generatorleistung
        /// </summary>
        public bool RelMinLeistungsGrenzeGueltig
        {
            get { return GeneratorleistungWr >= Grenze.RelMinLeistung.Round(3); }
        }

        public double StromWr
        {
            get 
            { 
                double sum = 0;
                for(int i = 0; i < Wr.MppListe.Count; i++)
                {
                    // Example: trackers with 2 strings and 1 string of modules at 8.5 A MPP
                    // current give 17 + 8.5 = 25.5 A; the sum is rounded to 2 decimals.
                    sum += _areaList.Area(Wr.MppListe[i].ModuleAreaID).Modul.StromImMpp() * Wr.MppListe[i].Strings;
                }
                return sum.Round(2);
            }
        }

        public int ObereGrenzeStraenge
        {
            // Floor of maximum current over the first area's module MPP current; e.g. 30 A / 8.5 A
            // = 3.53 gives 3 strings.
            get { return Convert.ToInt32(Math.Floor(Grenze.AbsMaxStromWR / _areaList[0].Modul.StromImMpp())); }
        }

        public int UntereGrenzeAnzahl
        {
            // Rounded up so the count reaches the minimum power; e.g. 2.5 kW / 0.3 kW = 8.33 gives
            // 9 modules.
            get { return Convert.ToInt32(Math.Ceiling((Grenze.AbsMinLeistung / _areaList[0].Modul.NennleistungInKw()))); }
        }

        public int ObereGrenzeAnzahl
        {
            // Rounded down so the count stays within the maximum power; e.g. 4.2 kW / 0.3 kW gives
            // 14 modules.
            get { return Convert.ToInt32(Math.Floor(Grenze.AbsMaxLeistung / _areaList[0].Modul.NennleistungInKw())); }
        }

        public WrObj Wr
        {
            get { return _wr; }
            private set { _wr = value; }
        }

        public double Dimensionierungsfaktor
        {
            // Example: 5.5 kW generator power on an inverter with 5 kW active power gives 1.1,
            // which shows as 110 percent and rounds to 110.0.
            get { return GeneratorleistungWr / Wr.Inverter.Wirkleistung; }
        }

        public double DimensionierungsfaktorInProz
        {
            get { return Dimensionierungsfaktor * 100; }
        }

        public double DimensionsierungsfaktorRound
        {
            get { return DimensionierungsfaktorInProz.Round(1); }
        }

        #endregion
        
        #region weitere Funktionen

        public List<ModulanzahlAufFlaechen> AnzahlModuleProFlaecheKorrekt()
        {
            List<ModulanzahlAufFlaechen> ret = new List<ModulanzahlAufFlaechen>();
            // Inverters that are not plant inverters get no check, and the caller receives an
            // empty list.
            if (!Wr.IsAnlagenWr)
            {
                return ret;
            }
            foreach (var area in this._areaList)
            {
                // Adds up the modules of every tracker that draws from this area; e.g. trackers
                // with 10 and 8 modules against 20 used modules in the area give a mismatch entry
                // of 20 versus 18.
                int modAnzahl = Wr.MppListe.Where(anMPP => anMPP.ModuleAreaID == area.ModulfeldId).ToList().Sum(a => a.AnzahlModule);
                if (modAnzahl != area.UsedModulAnzahl)
                {//was not correct
                    ret.Add(new ModulanzahlAufFlaechen() { Bezeichner = area.ModulflaechenName, ModulanzahlFlaeche = area.UsedModulAnzahl, VerschalteteAnzahlFleache = modAnzahl });
                }
            }
            return ret;
        }

        /// <summary>
        /// Green is tested first, so 2 is returned whenever IsGreen holds, even if IsOrange would
        /// also be true.
        /// </summary>
        public int IsInTolerance()
        {
            if (IsGreen())
            {
                return 2; //Green
            }
            else if (IsOrange())
            {
                return 1; //Orange
            }
            return 0;//Red
        }

        /// <summary>
        /// Checks only the inverter's absolute limits, without the per-tracker checks that IsOrange
        /// adds.
        /// </summary>
        public bool IsWrOrange()
        {
            return !AbsMaxLeistungsGrenzeVerletzt && !AbsMinLeistungsGrenzeVerletzt && !AbsMaxStromVerletzt;
        }

        public bool IsWrGreen()
        {
            return RelMaxLeistungsGrenzeGueltig && RelMinLeistungsGrenzeGueltig && RelMaxStromGueltig;
        }

        public bool IsGreen()
        {
            // Same condition as IsWrGreen; if it fails, the trackers are not checked at all.
            bool green = RelMaxLeistungsGrenzeGueltig && RelMinLeistungsGrenzeGueltig && RelMaxStromGueltig;
            if (!green)
            {//schon die WRGrenzen nicht erfüllt gebe damit auch false zurück;
                return false;
            }
            // Free trackers are skipped, so if all trackers are free the result rests on the
            // inverter limits alone.
            for (int i = 0; i < Wr.MppListe.Count; i++)
            {
                if(Wr.MppListe[i].IsFree)
                {//nothing to do here
                }
                else
                    green = green && this.MppValidListe[i].IsGreen(Wr.MppListe[i].NumberInSeries, Wr.MppListe[i].Strings);
            }
            return green;
        }

        public bool IsOrange()
        {
            bool orange = !AbsMaxLeistungsGrenzeVerletzt && !AbsMinLeistungsGrenzeVerletzt && !AbsMaxStromVerletzt;
            if (!orange)
            {//schon die WRGrenzen nicht erfüllt gebe damit auch false zurück;
                return false;
            }
            for (int i = 0; i < Wr.MppListe.Count; i++)
            {
                if(Wr.MppListe[i].IsFree)
                {//nothing to do here
                }
                else
                    orange = orange && MppValidListe[i].IsOrange(Wr.MppListe[i].NumberInSeries, Wr.MppListe[i].Strings);
            }
            return orange;
        }

        public List<string> ErrorStrings
        {
            get
            {
                List<string> errors = new List<string>();
                // With identical modules the errors name allowed string and module counts, derived
                // from the first area's module; otherwise they show the raw current in A and power
                // in kW.
                if (_areaList.SameModuls)
                {
                    if (AbsMaxStromVerletzt)
                    {
                        errors.Add(string.Format(ErrorMessages.StranganzahlUeberschritten, ObereGrenzeStraenge, Wr.GetAllStrings()));
                    }
                    if (AbsMaxLeistungsGrenzeVerletzt)
                    {
                        errors.Add(String.Format(ErrorMessages.ModulanzahlUeberschritten, ObereGrenzeAnzahl, Wr.Modulanzahl));
                    }
                    if (AbsMinLeistungsGrenzeVerletzt)
                    {
                        errors.Add(String.Format(ErrorMessages.ModulanzahlUnterschritten, UntereGrenzeAnzahl, Wr.Modulanzahl));
                    }
                }
                else
                {
                    if (AbsMaxStromVerletzt)
                    {
                        // The limit is rounded to 2 decimals for display, StromWr is already
                        // rounded, but GeneratorleistungWr in the next two messages is shown
                        // unrounded.
                        errors.Add(String.Format(ErrorMessages.StranganzahlWRUeberschritten, Grenze.AbsMaxStromWR.Round(2) + "A", StromWr + "A"));
                    }
                    if (AbsMaxLeistungsGrenzeVerletzt)
                    {
                        errors.Add(String.Format(ErrorMessages.ModulanzahlWRUeberschritten, Grenze.AbsMaxLeistung.Round(2) + "kW", GeneratorleistungWr + "kW"));
                    }
                    if (AbsMinLeistungsGrenzeVerletzt)
                    {
                        errors.Add(String.Format(ErrorMessages.ModulanzahlWRUnterschriten, Grenze.AbsMinLeistung.Round(2) + "kW", GeneratorleistungWr + "kW"));
                    }
                }
                return errors;
            }
        }
        #endregion
    }

    /// <summary>
    /// One area whose used module count differs from the number of modules connected to it through
    /// the inverter's trackers.
    /// </summary>
    public class ModulanzahlAufFlaechen
    {
        public int ModulanzahlFlaeche { get; set; }
        public int VerschalteteAnzahlFleache { get; set; }
        public string Bezeichner { get; set; }
    }
}
