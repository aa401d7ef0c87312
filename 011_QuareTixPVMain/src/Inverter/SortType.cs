using System;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Klasse die die Sortierung ausmacht
    /// </summary>
    public class SortType
    {
        /// <summary>
        /// Verbrauch der unterschiedlichen WR-Typen minimieren
        /// </summary>
        private Guid _firstInv;

        /// <summary>
        /// Holds ranking keys for automatic layouts: the first inverter, the inverter count and the
        /// number of inverter types.
        /// </summary>
        public Guid FirstInv
        {
            get { return _firstInv; }
            set { _firstInv = value; }
        }

        private int _wrAnzahl;

        /// <summary>
        /// Anzahl der Wr muss ermittelt sein
        /// </summary>
        public int WrAnzahl
        {
            get { return _wrAnzahl; }
            set { _wrAnzahl = value; }
        }

        /// <summary>
        /// Anzahl der unterschiedlichen WRerinnen
        /// </summary>
        private int _wrCount;

        public int WrCount
        {
            get { return _wrCount; }
            set { _wrCount = value; }
        }
    }
}
