/*
 * Holds legend data for a plan, mapping each plan element to a description dictionary. The first
 * entry of that dictionary is the plain description, and any later entries are numbered
 * enumeration lines. AddEinfach starts an entry under an empty key, and AddText appends lines to
 * the newest entry.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common.CAD;

namespace QuareTix.PV.Main.Plan
{
    public class LegendenContent : Dictionary<PlanElement, BeschreibungAufzaehlung>
    {
        public int AnzahlAufzaehlung
        {
            get
            {
                return this.Sum((eintrag) => eintrag.Value.Aufzaehlung.Count);
            }
        }

        public int AnzahlSymbole
        {
            get { return this.Count; }
        }

        public void AddEinfach(PlanElement anElement, String text)
        {
            var beschreibung = new BeschreibungAufzaehlung
                                   {
                                       {String.Empty, text}
                                   };
            Add(anElement, beschreibung);

        }

        public void AddText(String id, String text)
        {
            // Numbering counts enumeration lines across all symbols, so with two existing lines
            // the new one reads "3.) text".
            var zeile = String.Format("{0}.) {1}", AnzahlAufzaehlung + 1, text);
            // Takes the last entry in enumeration order; with no entries ElementAt throws.
            var be = this.ElementAt(Count - 1).Value;
            be.Add(id, zeile);
        }
    }

    public class BeschreibungAufzaehlung : Dictionary<String, String>
    {
        public Dictionary<String, String> Aufzaehlung
        {
            get
            {
                var result = new Dictionary<String, String>();
                for (var cc = 0; cc < Count; cc++)
                {
                    // Index 0 is the description, so it is skipped.
                    if (cc == 0) continue;
                    result.Add(this.ElementAt(cc).Key, this.ElementAt(cc).Value);
                }
                return result;
            }
        }

        public String Beschreibung
        {
            get
            {
                // Throws if the dictionary is empty.
                return this.ElementAt(0).Value;
            }
        }
    }

}
