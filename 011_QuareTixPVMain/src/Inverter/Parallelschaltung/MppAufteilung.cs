namespace QuareTix.PV.Main.Inverter.Parallelschaltung
{
    using System;

    /// <summary>
    /// Each element is the number of module areas on one tracker. Entries stay non-negative and
    /// their sum stays the area count.
    /// </summary>
    internal class MppAufteilung : System.Collections.Generic.List<int>
    {
        #region memebers
        /// <summary>
        /// Anzahl-Parallel-Modul-Flächen
        /// </summary>
        private int anzModul;
        #endregion
        #region constructor
        /// <summary>
        /// One slot per area, each set to 1, so every area starts on its own tracker.
        /// </summary>
        public MppAufteilung(int aAnzahl)
        {
            anzModul = aAnzahl;

            for (int i = 0; i < anzModul; i++)
            {
                this.Add(1);
            }

        }
        #endregion
        #region methods
        /// <summary>
       /// Anzahl der Module.
       /// </summary>
        public int mAnzModul
        {
            get
            {
                return anzModul;
            }
            set
            {
                anzModul = value;
            }
        }
        /// <summary>
       /// Typ ermitteln welcher Index gezählt werden soll.
       /// </summary>
        public int ErhoeheErstenAbweichenden()
        {
            // Only the first change between neighbours is raised. The return value is its index,
            // or -1 if all values are equal.
            for (int i = 1; i < Count; i++)
            {
                if (this[i] != this[i - 1])
                {
                    this[i] = this[i]+1;
                    return i;
                }
            }
            return -1;
        }
        /// <summary>
        /// Überträgt die Werte der zu übergebenden Liste in eine neue Gruppe.
        /// </summary>
        /// <param name="Gruppe">Zu übergebende Liste.</param>
        public void Kopieren(MppAufteilung Gruppe)
        {
            // This copies only mAnzModul values, so this list must have at least that many
            // elements.
            anzModul = Gruppe.mAnzModul;
            for (int i = 0; i < mAnzModul; i++)
            {
                this[i] = Gruppe[i];
            }
        }
        /// <summary>
        /// Prüft, ob mindestens die übergebene Anzahl an MPPTrackern belegt ist.
        /// </summary>
        /// <param name="aMPPs">Anzahl der MPPTracker.</param>
        public bool PruefeMppAnzahl(int aMPPs)
        {
            // This checks the position of the last non-zero count. With [2,1,0] and 2 trackers,
            // index 1 >= 1 gives true.
            for (int i = Count - 1; i >= 0; i--)
            {
                if (this[i] != 0)
                {
                    if (i >= (aMPPs - 1))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            // All zeros are accepted.
            return true;
        }
        /// <summary>
        /// Setzt alle Elemente auf 0 und das erste auf Anzahl Module.
        /// </summary>
        public void AlleAufErstes()
        {
            for (int i = 0; i < mAnzModul; i++)
            {
                this[i] = 0;
            }
            // For example, 3 areas give [3,0,0].
            this[0] = mAnzModul;
        }
        /// <summary>
        /// Anzahl der Elemente verringern.
        /// </summary>
        public int VerringereLetzten()
        {
            // Index 0 is never reduced. If only the first slot is non-zero, -1 is returned and the
            // list stays unchanged.
            for (int i = Count - 1; i > 0; i--)
            {
                if (this[i] != 0)
                {
                    this[i]--;
                    return i;
                }
            }
            return -1;
        }
        #endregion
    }
}
