using System;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Format der WR für die Schieflastberechnung
    /// </summary>
    public class WrSchieflast
    {
        /// <summary>
        /// Konstruktor
        /// </summary>
        public WrSchieflast(Int32 haeufigkeitWr)
        {
            HaeufigkeitWr = haeufigkeitWr ;
            // Example: 7 units give HaeufigkeitMod3 1 and HaeufigkeitDiv3 2, so each phase starts
            // with 2 and one unit remains to place.
            HaeufigkeitMod3 = haeufigkeitWr % 3;
            HaeufigkeitDiv3 = haeufigkeitWr / 3;

            // Each phase starts with the evenly spread units; the distribution step adds the
            // remaining ones.
            resultPhasen = new Phasen(HaeufigkeitDiv3);
        }

        /// <summary>
        /// Liste mit WR, die bereits auf die Phasen verteilt wurde und nun das Endergebnis darstellt
        /// </summary>
        public Phasen resultPhasen { get; set; }

        /// <summary>
        /// Anzahl Phasen des WR
        /// </summary>
        public Int32  AnzahlPhasenInv{ get; set; }

        /// <summary>
        /// Anzahl der Wechselrichter
        /// </summary>
        public Int32 HaeufigkeitWr { get; set; }

        /// <summary>
        /// Anzahl an Wr, die noch auf die Phasen verteilt werden muss
        /// </summary>
        public  Int32 HaeufigkeitMod3 { get; set; }

        /// <summary>
        /// Anzahl von WR, die bereits gleichmäßig auf die Phasen verteilt wurden
        /// </summary>
        public Int32 HaeufigkeitDiv3 { get; set; }

        /// <summary>
        /// AC-Nennleistung
        /// </summary>
        public Double ACNennleistung { get; set; }        

        /// <summary>
        /// Gibt true zurück, wenn sich der Inverter im drei Phasennetz befindet
        /// </summary>
        public bool Has3Phasen
        {
            get
            {
                return AnzahlPhasenInv == 3;
            }
        }

        /// <summary>
        /// Gibt true zurück, wenn sich der Inverter in einem zwei Phasennetz befindet
        /// </summary>
        public bool Has2Phasen
        {
            get
            {
                return AnzahlPhasenInv == 2;
            }
        }

        /// <summary>
        /// Rest WR-Leistung, die bei HaeufigkeitMod3 übrig ist
        /// </summary>
        /// <returns>Rest WR-Leistung / Anzahl Phasen des WR</returns>
        public Double RestACLeistung
        {
            get
            {
                //Weil HaeufigkeitMod3 immer übrig ist, muss die Nennleistung angepasst werden.
                //Dadurch kommt die "Nennleistung_NEU" = RestWR raus udn welch für die Schieflastberechnung relevant ist

                return ACNennleistung / AnzahlPhasenInv;
            }
        }
    }
}
