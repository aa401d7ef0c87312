/*
 * Builds a Schieflast from a list of inverter objects plus limits and grid settings held in
 * ModelClass.Instance.
 */
using System.Collections.Generic;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.Inverter
{
    public class SchieflastFactory
    {
        public static Schieflast CreateSchieflast(List<WrObj> wrListe)
        {
            var simInfo = ModelClass.Instance.InverterData.Verschaltungsgrenzen;

            // The allowed Schieflast value, whether it applies, and whether the AC grid is
            // three-phase all come from the shared model, not from wrListe.
            var schieflast = new SchieflastDTO
            {
                AllowedSchieflast = simInfo.Schieflast.Value,
                HasSchieflast = simInfo.IstSchieflast,
                DreiPhasigesNetz = ModelClass.Instance.ACNetz.IsDreiPhasig
            };
            List<WrSchieflast> wrListResult = new List<WrSchieflast>();
            foreach (var wr in wrListe)
            {
                // Adds one entry per inverter object, carrying its Haeufigkeit, AC power rating
                // and phase count.
                var wrSchieflast = new WrSchieflast(wr.Haeufigkeit);

                wrSchieflast.ACNennleistung = wr.Inverter.AcPowerRating;
                wrSchieflast.AnzahlPhasenInv = wr.Inverter.NumberOfPhases;
                wrListResult.Add(wrSchieflast);
            }
            var list = ModelClass.Instance.InverterData.SchieflastListe;
            // Entries already stored in the model are appended after those built from wrListe. A
            // null list adds nothing.
            if (list != null)
            {
                wrListResult.AddRange(list);
            }
            schieflast.WrSchieflastList = wrListResult;
            return new Schieflast(schieflast);
        }

    }
}
