/*
 * A list of module areas with totals and lookups over its entries: generator power, module count,
 * installation situations, names, and per-area values found by ModulfeldId. The Guid constructor
 * resolves each ID through the shared ModelClass.Instance.PVModule, so that model must hold the
 * areas before this list is built. Most Id-based members go through Area, which yields the last
 * matching entry or null. Bezeichner uses First instead and throws when nothing matches. Spannung,
 * NennleistungInKW and Strom use Area's result directly, so they expect the Id to be in the list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;

namespace QuareTix.PV.Main.PvField
{
    public class ModuleAreaList : List<ModuleArea>
    {
        public ModuleAreaList()
        {
        }

        public ModuleAreaList(IEnumerable<Guid> modulAreaIDs)
        {
            foreach (var modulArea in modulAreaIDs)
            {
                // Whatever GetModulfeld returns is added as is, in the order of the given IDs.
                this.Add(ModelClass.Instance.PVModule.GetModulfeld(modulArea));
            }
        }

        public Boolean TrafoWRNecessary
        {
            get
            {
                Boolean lRetval = false;
                foreach (ModuleArea area in this)
                {
                    // An empty list gives false; once true, || skips NeedsTrafoWr for the
                    // remaining areas.
                    lRetval = lRetval || area.Modul.NeedsTrafoWr();
                }

                return lRetval;
            }
        }

        public Double Generatorleistung
        {
            get
            {
                // Sums each area's Generatorleistung; an empty list gives 0.
                Double fRetval = 0;

                foreach (ModuleArea area in this)
                {
                    fRetval += area.Generatorleistung;
                }
                return fRetval;
            }
        }

        public Int32 Index(Guid AreaId)
        {
            // For an unknown Id, Area gives null and IndexOf(null) gives -1, unless AreaList has
            // put a null entry into this list.
            ModuleArea lArea = Area(AreaId);
            return this.IndexOf(lArea);
        }

        public Boolean HasId(Guid AreaId)
        {
            // True as soon as any entry has the given ModulfeldId; duplicates don't matter here.
            return (from anArea in this where anArea.ModulfeldId == AreaId select anArea).Any();
        }

        public Int32 ModulAnzahl
        {
            get
            {
                // Total of UsedModulAnzahl over all areas, 0 when empty; IsEqual compares against
                // this.
                return this.Sum((ModuleArea a) => { return a.UsedModulAnzahl; });
            }
        }

        public List<Int32> Einbausituationen
        {
            get
            {
                return this.Select<ModuleArea,Int32>(a=>a.UsedEinbausituation).ToList();
            }
        }

        public String Bezeichnung
        {
            get
            {
                String lRetval = String.Empty;
                foreach (String lBezeichner in BezeichnerListe)
                {
                    // Names A, B, C give "A;B;C"; since the test is on the text so far, an empty
                    // first name means the next name gets no leading separator.
                    lRetval += lRetval.IsEmpty() ? lBezeichner : ";" + lBezeichner;
                }
                return lRetval;
            }
        }

        public string Bezeichner(Guid Id)
        {
            // First throws InvalidOperationException when no area has this Id, unlike Area, which
            // returns null.
            return this.First(area => area.ModulfeldId == Id).ModulflaechenName;
        }

        public Double GeneratorLeistung(Dictionary<Guid, Int32> ProFlaecheAnzahl)
        {
            Double lRetval = 0;
            foreach (KeyValuePair<Guid, Int32> lFlaeche2Modulanzahl in ProFlaecheAnzahl)
            {
                ModuleArea lModulfeld = Area(lFlaeche2Modulanzahl.Key);
                // Ids not in this list are skipped, so they add nothing to the total.
                if (lModulfeld == null)
                    continue;

                // Each area's module computes power for the count given for that area; for example
                // two areas with 10 and 5 modules add both results.
                lRetval += lModulfeld.Modul.CalcGeneratorleistung(lFlaeche2Modulanzahl.Value);
            }
            return lRetval;
        }

        public String GeneratorleistungText(Dictionary<Guid, Int32> ProFlaecheAnzahl)
        {
            // The total is rounded to one decimal and formatted with the kWp unit from the
            // resources.
            return String.Format(Properties.Resources.TD_WithFormat, (GeneratorLeistung(ProFlaecheAnzahl)).Round(1), Properties.Resources.RS_kWp);
        }

        public Boolean IsEqual(Int32 anzahl)
        {
            return anzahl == ModulAnzahl;
        }

        public List<String> BezeichnerListe
        {
            get 
            {
                return this.Select(a => a.ModulflaechenName).ToList();
            }
        }

        public ModuleArea Area(Guid Id)
        {
            ModuleArea lRetval = null;
            // When several entries share the Id, the loop keeps the last one; with no match the
            // result stays null.
            foreach (ModuleArea lArea in (from area in this where area.ModulfeldId == Id select area))
            {
                lRetval = lArea;
            }
            return lRetval;
        }

        public ModuleAreaList AreaList(List<Guid> IdListe)
        {
            ModuleAreaList lRetval = new ModuleAreaList();
            foreach (Guid lId in IdListe)
            {
                // Keeps the order of IdListe; unknown Ids add null entries and repeated Ids add
                // the area again.
                lRetval.Add(Area(lId));
            }
            return lRetval;
        }

        public Double Spannung(Guid Id)
        {
            // Area's result is used without a null check, as in NennleistungInKW and Strom.
            return Area(Id).Modul.SpannungImMpp();
        }

        public Double NennleistungInKW(Guid Id)
        {
            return Area(Id).Modul.NennleistungInKw();
        }

        public Double Strom(Guid Id)
        {
            return Area(Id).Modul.StromImMpp();
        }

        public Boolean SameModuls
        {
            get
            {
                // Compared against the first area's module; an empty list gives false.
                Boolean lRetval = Count > 0;
                Guid first = lRetval ? this[0].Modul.ID : Guid.Empty; 
                foreach (ModuleArea lArea in this)
                {
                    // Once a module differs the result stays false; modules X, X, Y give false.
                    lRetval = lRetval && lArea.Modul.ID == first;
                }
                return lRetval;
            }
        }
    }
}
