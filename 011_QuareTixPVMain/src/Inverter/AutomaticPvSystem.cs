/*
 * Extends the inverter list of PvSystem with figures used to rank systems from automatic wiring
 * (points, efficiency loss, a part-dimensioning difference, a total count) and a numeric sort key.
 * SetSortType folds GesAnzahlAutomatic and the WrIds of the first three inverters into SortType,
 * so GesAnzahlAutomatic must be set before it is called. CalculateAnzahlWrTypen stores how many
 * distinct WrIds the list holds.
 */
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Das erweiterte PV-System für die automatische Verschaltung
    /// </summary>
    public class AutomaticPvSystem : PvSystem
    {
        private int _anzahlWrTypen;

        /// <summary>
        /// Anzhal der WR-Typen
        /// </summary>
        public int AnzahlWrTypen
        {
            get { return _anzahlWrTypen; }
            set { _anzahlWrTypen = value; }
        }

        private double _diffTeilDim;

        public double DiffTeilDim
        {
            get { return _diffTeilDim; }
            set { _diffTeilDim = value; }
        }

        private int _gesAnzahlAutomatic;

        /// <summary>
        /// Wird gebraucht für die Sortierungen
        /// </summary>
        public int GesAnzahlAutomatic
        {
            get { return _gesAnzahlAutomatic; }
            set { _gesAnzahlAutomatic = value; }
        }

        private int _punkte;

        /// <summary>
        /// Punkte für das automatische PV-System
        /// </summary>
        public int Punkte
        {
            get { return _punkte; }
            set { _punkte = value; }
        }

        /// <summary>
        /// Hilfsgrösse zum sortieren
        /// </summary>
        private int _sortType = 0;

        public int SortType
        {
            get { return _sortType; }
            set { _sortType = value; }
        }

        private double _wirkungsgradverlust = 0.0;

        public double Wirkungsgradverlust
        {
            get { return _wirkungsgradverlust; }
            set { _wirkungsgradverlust = value; }
        }

        /// <summary>
        /// Adds onto the current SortType instead of resetting it, so the key comes out as shown
        /// only while SortType still holds its initial 0. Example: GesAnzahlAutomatic 3 and WrIds
        /// 5, 2, 7 give 300000000 + 5000000 + 200 + 70000 = 305070200. The second inverter is
        /// weighted by 100 and the third by 10000.
        /// </summary>
        public void SetSortType()
        {
            SortType += GesAnzahlAutomatic * 100000000;
            // Needs at least one inverter, since indexing an empty list throws.
            SortType += this[0].WrId * 1000000;

            if (Count > 1)
            {
                SortType += this[1].WrId * 100;
            }

            if (Count > 2)
            {
                SortType += this[2].WrId * 10000;
            }
        }

        /// <summary>
        /// Sortieren der verschalteten Module je MPP
        /// </summary>
        public void SortMppListen()
        {
            ForEach(a => a.SortMppList());
        }

        /// <summary>
        /// Berechung der Anzahl WR-Typen im WR-System
        /// </summary>
        public void CalculateAnzahlWrTypen()
        {
            // Starts at 1, so an empty list and a single inverter both report one type.
            AnzahlWrTypen = 1;
            switch (Count)
            {
                case 0:
                case 1:
                    break;
                case 2:
                    if (this[0].WrId != this[1].WrId)
                    {
                        AnzahlWrTypen = 2;
                    }

                    break;
                // With three or more inverters, each WrId is added once to the list of seen ids.
                // For example, WrIds 4, 4, 9 yield two types.
                default:
                    List<int> wrIds = new List<int>() { this[0].WrId };

                    for (int i = 1; i < Count; i++)
                    {
                        int wrId = this[i].WrId;
                        if (!wrIds.Contains(wrId))
                        {
                            wrIds.Add(wrId);
                        }
                    }

                    AnzahlWrTypen = wrIds.Count;

                    break;
            }
        }
    }
}
