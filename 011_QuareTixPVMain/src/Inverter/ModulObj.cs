using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Zusammenfassung für ModulObj.
    /// </summary>
    public class ModulObj
    {
        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="aAnzahl"></param>
        /// <param name="aWRIndex"></param>
        /// <param name="aKombiIndex"></param>
        public ModulObj(int aAnzahl, int aWRIndex, int aKombiIndex)
        {
            // ErgObj is always created here, so it is never null after construction.
            this.Anzahl = aAnzahl;
            this.WRIndex = aWRIndex;
            this.KombiIndex = aKombiIndex;
            this.ErgObj = new WrObj();
        }

        // Anzahl der Module in AUS
        private int _anzahl;

        public int Anzahl
        {
            get { return _anzahl; }
            set { _anzahl = value; }
        }

        // WRSys für Ergbebnis
        private WrObj _ergObj;

        public WrObj ErgObj
        {
            get { return _ergObj; }
            set { _ergObj = value; }
        }

        // Kombinations-Index
        private int _kombiIndex;

        public int KombiIndex
        {
            get { return _kombiIndex; }
            set { _kombiIndex = value; }
        }

        // welcher WR dieses Objektes
        private int _wrIndex;

        public int WRIndex
        {
            get { return _wrIndex; }
            set { _wrIndex = value; }
        }

        #region  Funktionen

        /// <summary>
        /// Funktion zum füllen der Klasse
        /// </summary>
        /// <param name="listWRBerechnung"></param>
        public void Fill(List<WrBerechnungsObj> listWRBerechnung)
        {
            // With zero modules there is nothing to connect, and ErgObj stays empty.
            if (Anzahl != 0)
            {
                ErgObj.Fill(this, listWRBerechnung);
            }
        }

        #endregion
    }
}
