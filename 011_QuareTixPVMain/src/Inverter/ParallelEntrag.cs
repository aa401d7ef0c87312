/*
 * Models one way of wiring module areas in parallel: a ParallelEintrag is a list of Gruppe
 * objects, and each Gruppe is a list of zero-based area indices. Both types compare without regard
 * to order, so entries that differ only in group or element order count as equal. Both render as
 * text with the indices shown one-based.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace QuareTix.PV.Main.Inverter
{
    #region ParallelEintrag

    /// <summary>
    /// Parallelbetrieb.
    /// </summary>
    public class ParallelEintrag : System.Collections.Generic.List<Gruppe>
    {
        /// <summary>
        /// Vergleich zweier Parallel Einträge.
        /// </summary>
        /// <param name="aEintrag">Der zu vergleichende Eintrag.</param>
        public bool Compare(ParallelEintrag aEintrag)
        {
            // Entries are equal when the group counts match and every group here has an equal
            // group in aEintrag; the order of the groups does not matter.
            if (this.Count != aEintrag.Count)
            {
                return false;
            }
            bool rgerebnis = true;
            foreach (Gruppe aGrp in this)
            {
                rgerebnis = rgerebnis && aEintrag.IsContaining(aGrp);
            }
            return rgerebnis;
        }
        /// <summary>
        /// Konvertierug in ein  Text.
        /// </summary>
        public string ConvertToText()
        {
            string aHilf = "";
            for (int i = 0; i < Count; i++)
            {
                aHilf = aHilf + this[i].ConvertToText();
                // The separator goes only between groups, so groups {0,1} and {2} give "[1, 2] |
                // [3]", and an empty entry gives an empty string.
                if (i != Count - 1)
                {
                    aHilf = aHilf + " | ";
                }
            }
            return aHilf;
        }
        /// <summary>
        /// Vergleich zweier Gruppen.
        /// </summary>
        /// <param name="aGroup">Zu vergleichende Gruppe.</param>
        public bool IsContaining(Gruppe aGroup)
        {
            bool rc = false;
            foreach (Gruppe box1Group in this)
            {

                // Becomes true once any group here has the same count and the same elements as
                // aGroup.
                rc = rc || box1Group.Compare(aGroup);
            }
            return rc;
        }
    }
    #endregion
    #region Gruppe

    /// <summary>
    /// Gruppe für einen Parallelen Eintrag.
    /// </summary>
    public class Gruppe : List<int>
    {
        /// <summary>
        /// Vergleich zweier Gruppen.
        /// </summary>
        /// <param name="aGroup">Zu vergleichende Gruppe.</param>
        public bool Compare(Gruppe aGroup)
        {
            if (this.Count != aGroup.Count)
            {
                return false;
            }
            // Each own element is looked up with Contains, so [0,1] equals [1,0].
            return this.Aggregate(true, (current, aInt) => current && aGroup.Contains(aInt));
        }

        /// <summary>
        /// Konvertierung.
        /// </summary>
        public string ConvertToText()
        {
            string aHilf = "[";
            for (int i = 0; i < Count; i++)
            {
                // Stored indices are zero-based, and the text shows each one plus one.
                aHilf = aHilf + (this[i] + 1);
                if (i != Count - 1)
                {
                    aHilf = aHilf + ", ";
                }
            }
            aHilf = aHilf + "]";
            return aHilf;
        }  
    }
    #endregion
}
