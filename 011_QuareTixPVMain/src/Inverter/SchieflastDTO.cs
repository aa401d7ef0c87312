using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Inverter
{
    public class SchieflastDTO
    {
        /// <summary>
        /// System hat ein 3-Phasennetz (an einem/zweien/dreien Punkt/en einspeisend)
        /// Wenn false gibt es keine Schieflast
        /// </summary>
        public Boolean DreiPhasigesNetz { get; set; }

        public Boolean HasSchieflast { get; set; }

        /// <summary>
        /// Compared against the largest absolute difference between any two phases, in the units of
        /// AcPowerRating.
        /// </summary>
        public Double AllowedSchieflast { get; set; }

        /// <summary>
        /// Liste mit Informationen zum Phasenanschluss der Wr
        /// </summary>
        public List<WrSchieflast> WrSchieflastList { get; set; }
    }

    public class SchieflastResult
    {
        public SchieflastResult(Boolean schieflastWirdBerechnet )
        {
            // Set when no three-phase grid is present and no calculation takes place.
            KeineSchieflastBerechnet = (schieflastWirdBerechnet == false);

            SchieflastUeberschritten = false;
            Schieflast = 0;
            PhasenList = new List<Phasen>();
        }

        public Boolean SchieflastUeberschritten { get; set; }

        public Double Schieflast { get; set; }

        public List<Phasen> PhasenList { get; set; }

        public Boolean KeineSchieflastBerechnet { get; set; }
    }
}
