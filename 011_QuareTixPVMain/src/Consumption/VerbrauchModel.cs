/*
 * Models consumer load split into one group without load shedding and two load-shedding groups. It
 * derives the summed load profile, its peak power and the longest run at that peak. Verbrauch
 * caches the summed profile and rebuilds it when the load-shedding switch flips or a group flags a
 * changed sum. MaxValue and LaengstesIntervallInFolge hold only what the last rebuild stored. A
 * GUI switch chooses whether peak power and duration come from that profile or from manual entry.
 * LoadPrios and RemovePrios alter the shedding groups and flag them so the next read of Verbrauch
 * rebuilds the sum.
 */
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Extensions;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.Units;
using QuareTix.PV.ViewModels;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.Consumption
{
    public class VerbrauchModel
    {
        public VerbrauchGruppe KeinPrio { get; private set; }

        public ValueForGui<bool> Lastabwurf { get; set; }

        public ValueForGui<double> LeistungEingabe { get; set; }

        public ValueForGui<bool> LeistungEingebenStattBerechnen { get; set; }

        public VerbrauchGruppe Prio1 { get; private set; }

        public VerbrauchGruppe Prio2 { get; private set; }

        public int SolarAuslegungszeitraum { get; set; }

        private Verbrauchsliste m_verbrauch;

        private bool m_verbrauchMitLastabwurf;

        public Verbrauchsliste Verbrauch
        {
            get
            {
                // Recomputed only when first read, when load shedding was switched or when a group
                // reports a changed sum; otherwise the cached list and its derived maximum and
                // interval are reused.
                if (m_verbrauch == null || m_verbrauchMitLastabwurf != Lastabwurf.Value || KeinPrio.SumHasChanged || Prio1.SumHasChanged || Prio2.SumHasChanged)
                {
                    m_verbrauchMitLastabwurf = Lastabwurf.Value;
                    if (Lastabwurf.Value)
                    {
                        // With load shedding on, all three groups are summed, and all three flags
                        // are cleared so later reads reuse the cache.
                        m_verbrauch = KeinPrio.LastSummeW
                                    + Prio1.LastSummeW
                                    + Prio2.LastSummeW;
                        Prio1.SumHasChanged = false;
                        Prio2.SumHasChanged = false;
                        KeinPrio.SumHasChanged = false;
                    }
                    else
                    {
                        // Without load shedding, only the unshed group counts. The Prio1 and Prio2
                        // flags stay set here, so while either is set, every read of Verbrauch
                        // rebuilds the list.
                        m_verbrauch = KeinPrio.LastSummeW;
                        KeinPrio.SumHasChanged = false;
                    }

                    // Max throws on an empty list, so an empty summed profile gives a maximum of 0.
                    m_VerbrauchMaxLeistungWatt = m_verbrauch.Count > 0 ? m_verbrauch.Max() : 0;
                    // The run length is measured at the peak rounded to one decimal place.
                    m_laengstesZeitintervall = m_verbrauch.LaengstesIntervallInFolge(m_VerbrauchMaxLeistungWatt.Round(1));
                }
                return m_verbrauch;
            }
        }

        private double m_VerbrauchMaxLeistungWatt = 0;
        
        /// <summary>
        /// Reflects the last rebuild of Verbrauch; before Verbrauch is first read it returns the
        /// initial 0.
        /// </summary>
        public double MaxValue
        {
            get
            {
                return m_VerbrauchMaxLeistungWatt;
            }
        }
        
        private int m_laengstesZeitintervall;

        public int LaengstesIntervallInFolge
        {
            get
            {
                return m_laengstesZeitintervall;
            }
        }
        
        public double VerbrauchMaxLeistungZeitBerechnet
        {
            get
            {
                return (double)LaengstesIntervallInFolge;
            }
        }


        /// <summary>
        /// This is the fixed duration for hand-entered peak power; VerbrauchsleistungMaxZeit
        /// returns the same 0.5 literal.
        /// </summary>
        public double VerbrauchMaxLeistungZeitEingegeben
        {
            get
            {
                return 0.5;
            }
        }

        public double VerbrauchsleistungBerechnetMax
        {
            get
            {
                return MaxValue.ToUserValue(1, Quantity.Leistung).Round(1);
            }
        }

        public double VerbrauchsleistungMaxWatt
        {
            get
            {
                if (LeistungEingebenStattBerechnen.Value)
                {
                    return LeistungEingabe.Value;
                }
                else
                {
                    // Reading Verbrauch.Count first refreshes the cache, so MaxValue is current
                    // when it is returned.
                    return Verbrauch.Count > 0 ? MaxValue : 0;
                }
            }
        }
        
        public double VerbrauchsleistungMaxkW
        {
            get
            {
                return VerbrauchsleistungMaxWatt.ToUserValue(1, Quantity.Leistung);
            }
        }

        public string VerbrauchsleistungMaxText
        {
            get
            {
                return VerbrauchsleistungMaxWatt.ToUserValueAndUnitWithDecimalPlaces(1, Quantity.Leistung);
            }
        }

        public double VerbrauchsleistungMaxZeit
        {
            get
            {
                // Manual entry gives the fixed 0.5; otherwise the duration is the longest computed
                // run at peak.
                if (LeistungEingebenStattBerechnen.Value)
                {
                    return 0.5;
                }
                else
                {
                    return VerbrauchMaxLeistungZeitBerechnet;
                }
            }
        }

        public VerbrauchModel()
        {
            m_VerbrauchMaxLeistungWatt = 0;
            SolarAuslegungszeitraum = 0;
            Lastabwurf = ValueForGUIFactory.GenerateValueForGUI<bool>(GUIValueIds.Lastabwurf);
            LeistungEingebenStattBerechnen = ValueForGUIFactory.GenerateValueForGUI<bool>(GUIValueIds.HasManuelleLeistungsEingabe);
            LeistungEingabe = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Leistungseingabe);

            // Verbrauch reads Lastabwurf and all three groups, so the GUI values and groups must
            // all exist before its first read.
            KeinPrio = new VerbrauchGruppe(LastabwurfTypen.KeinLastabwurf);
            Prio1 = new VerbrauchGruppe(LastabwurfTypen.Lastabwurf1);
            Prio2 = new VerbrauchGruppe(LastabwurfTypen.Lastabwurf2);
        }

        public enum  LastabwurfTypen
        {
            KeinLastabwurf,
            Lastabwurf1,
            Lastabwurf2
        }

        public double IstAutonomiezeit ( double batterieEnergie )
        {
            // The average load is divided by 1000 and multiplied by 24. For example, an average of
            // 500 gives 12, and a battery energy of 30 then yields 30 * 0.8 / 12 = 2.0. A zero
            // result returns 0 instead of dividing by zero.
            var eta = Verbrauch.Average() / 1000 * 24.0;
            return  (eta == 0) ? 0 : (batterieEnergie * 0.8 / eta).Round(1);
        }

        public void LoadPrios()
        {
            var loader = new LoadDelphiVerbrauch();
            // The loader fills this model's groups. Prio1 and Prio2 are then flagged so the next
            // Verbrauch read rebuilds the sum.
            loader.LoadLastAbwurfGruppen(this);
            Prio1.SumHasChanged = true;
            Prio2.SumHasChanged = true;
        }

        public void RemovePrios ()
        {
            // The Prio1.Einzelverbraucher count bounds the loop, so Prio2's lists and both
            // Lastprofil lists must be at least that long. Entries are zeroed in place, not
            // removed.
            for(int i = 0; i < Prio1.Einzelverbraucher.Count; i++)
            {
                Prio1.Einzelverbraucher[i] = 0;
                Prio2.Einzelverbraucher[i] = 0;
                Prio1.Lastprofil[i] = 0;
                Prio2.Lastprofil[i] = 0;
            }
            // Flagging both groups makes the next Verbrauch read rebuild the summed profile.
            Prio1.SumHasChanged = true;
            Prio2.SumHasChanged = true;
        }
    }
}
