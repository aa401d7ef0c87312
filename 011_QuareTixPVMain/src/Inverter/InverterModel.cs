using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.Cable;
#if GROUNDED
using QuareTix.Simulation.Grounded.Contracts;
#else
#endif

namespace QuareTix.PV.Main.Inverter
{
    public class InverterModel
    {
        public bool HasImportedAndChangedInverters = false;
        VerschaltungsListe verschaltungen;

        public int AnzahlWR => Verschaltungen.Aggregate(0, (a, b) => b.Aggregate(a, (c, d) => c + d.Haeufigkeit));

        public List<IGrouping<Guid, WrObj>> SameInverters
        {
            get
            {
                var sameInverters = new List<IGrouping<Guid, WrObj>>();
                foreach (var localVerschaltung in Verschaltungen)
                {
                    var sameInvertersInVs = localVerschaltung.SameInverters;
                    for (var localObjects =0; localObjects < sameInvertersInVs.Count; localObjects++)
                    {
                        var counter = 0;

                        for (var i = 0; i < sameInverters.Count; i++)
                        {
                            var theGroup = sameInverters[i];
                            if (theGroup.Key == sameInvertersInVs[localObjects].Key)
                            {
                                counter++;
                                break;
                            }
                        }

                        if (counter == 0)
                        {
                            sameInverters.Add(sameInvertersInVs[localObjects]);
                        }
                    }

                }
                return sameInverters;
            }
        }

        public List<Guid> UsedInverterIDs => UsedInverters.Select(a => a.Inverter.Id).ToList();

        //haben hier keine NULL - Referenz, da alle Verschaltungen jetzt ein Element besitzen (laut Abmachung)
        public List<WrObj> UsedInverters
        {
            get
            {
                var retlist = new List<WrObj>();
                foreach (var vs in Verschaltungen)
                {
                    retlist.AddRange(vs);
                }
                return retlist;
            }
        }

        public InverterModel(Guid moduleAreaId)
        {
            HasImportedAndChangedInverters = false;
            Verschaltungsgrenzen = new VerschaltungsGrenzen();
            Verschaltungskriterien = new VerschaltungsKriterien();

            var verschaltung = new PvSystem{ new WrObj(moduleAreaId)};
            Verschaltungen = new VerschaltungsListe{verschaltung};
        }

        public WrObj WechselrichterObjekt(Guid WRID)
        {
            return Verschaltungen.Select(vs => vs.Where(anWr => anWr.WrGuid == WRID ).ToList()).Where(anList => anList.Count != 0).Select(anList => anList.First()).FirstOrDefault();
        }

        public VerschaltungsListe Verschaltungen
        {
            get => verschaltungen;
            set => verschaltungen = value;
        }
        public int AnzahlAllerWRObjekte => Verschaltungen.Aggregate(0, (a, b) => a + b.Count);

        public VerschaltungsGrenzen Verschaltungsgrenzen { get; set; }

        public VerschaltungsKriterien Verschaltungskriterien { get; set; }

        /// <summary>
        /// Liste von Strahlungsfästen unde ihrer zugehörigen Teilflächen und den prozentualen Anteile der Flächen an der Gesamtfläche.
        /// Zum Beispiel "500-600,5% ,A,Süd;30%,A,Ost
        /// Ist QuellenDateiName==null dann gibt es keine Schieflast
        /// </summary>
        public List<WrSchieflast> SchieflastListe { get; set; }

    }
}
