using System;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// Meteonorm-Datenbank-Eintrag
    /// </summary>
    [Serializable]
    public class Location
    {
        /// <summary>
        /// DB Id
        /// </summary>
        public Guid ID { get; set; }

        /// <summary>
        /// World Meteological Organisation ID
        /// </summary>
        public string WmoId { get; set; }

        /// <summary>
        /// Name der Ortschaft
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Name des Landes
        /// </summary>
        public string Country { get; set; }

        /// <summary>
        /// Name des Bundeslandes
        /// </summary>
        public string State { get; set; }

        /// <summary>
        /// Breitengrad
        /// </summary>
        public double Lat { get; set; }

        /// <summary>
        /// Längengrad
        /// </summary>
        public double Lon { get; set; }  //wird in Meteonorm verkehrt gespeichert

        /// <summary>
        /// Höhe über N.N in [m]
        /// </summary>
        public double Alt { get; set; }

        /// <summary>
        /// Zeitzone in Stunden [h], mitteleuropäische Zeit wird durch -1 abgebildet
        /// </summary>
        public double TZone { get; set; }

        /// <summary>
        /// postleitzahl?
        /// </summary>
        public string PCode { get; set; }


        /// <summary>
        /// Free text tag for the data source. Meteonorm7 exposes the values "drec" and "drin", and
        /// the WBV mapper copies this field across in both directions unchanged.
        /// </summary>
        public string DSource { get; set; }


        /// <summary>
        /// Anfangsjahr der aufgezeichneten Daten
        /// </summary>
        public int TStart { get; set; }

        /// <summary>
        /// Endjahr der aufgezeichneten Daten
        /// </summary>
        public int TEnd { get; set; }

        /// <summary>
        /// Anfangsjahr der Berechneten Daten
        /// </summary>
        public int GStart { get; set; }

        /// <summary>
        /// Endjahr der berechneten Daten
        /// </summary>
        public int GEnd { get; set; }

        /// <summary>
        /// Mittelwert der berechneten Einstrahlung [kWh/m²a]
        /// </summary>
        public double Gm { get; set; }

        /// <summary>
        /// Mittelwert der Temperatur [°C]
        /// </summary>
        public double Tm { get; set; }

        /// <summary>
        /// Mittelwert von ?
        /// </summary>
        /// <remarks>Resultiert bei VB aus Beschreibung slocfile</remarks>
        public double Fm { get; set; }

        /// <summary>
        /// Dateiname, der dem Datensatz entspricht
        /// </summary>
        public string FileName { get; set; }

        /// <summary>
        /// Used as the display text in lists. PCode comes first, so an entry with an empty postal
        /// code still shows as " - Name".
        /// </summary>
        public override string ToString()
        {
            // Null PCode or Name is formatted as an empty string by string.Format and does not
            // throw.
            return string.Format("{0} - {1}", PCode, Name);
        }
    }
}
