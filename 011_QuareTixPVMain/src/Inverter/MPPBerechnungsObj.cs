/*
 * Builds candidate MPP tracker layouts for one module area and reduces them to one candidate per
 * module count. FillCombinations pairs each string count from Grenzen with every series length in
 * its absolute range and keeps products inside the tolerance range. It may append an empty 0/0
 * tracker, then calls CleanupListOfCombinations. Grenzen and VerschalteteMpPs must be assigned
 * before filling, and each created tracker gets VerschalteteMpPs as its BezugsMPPs.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter
{
    public class MPPBerechnungsObj
    {
        public MPPBerechnungsObj()
        {
            ListOfCombinations = new List<MPPTracker>();
        }

        private List<MPPTracker> _alleMpPs; //alle Kombis

        public List<MPPTracker> ListOfCombinations
        {
            get { return _alleMpPs; }
            set { _alleMpPs = value; }
        }

        private MppGrenzen _grenzen; //Min; Max

        public MppGrenzen Grenzen
        {
            get { return _grenzen; }
            set { _grenzen = value; }
        }

        private Gruppe _verschalteteMpPs; //Verschaltete Stränge

        public Gruppe VerschalteteMpPs
        {
            get { return _verschalteteMpPs; }
            set { _verschalteteMpPs = value; }
        }

        /// <summary>
        /// Groups candidates by AnzahlModule and keeps one per group: a lone candidate as it is,
        /// otherwise the first one whose NumberInSeries is nearest anOptInReihe. Example:
        /// NumberInSeries 6, 4 and 12 in one group with anOptInReihe 5 give distances 1, 1 and 7,
        /// so 6 is kept because it comes first.
        /// </summary>
        private void CleanupListOfCombinations(int anOptInReihe)
        {
            var pi = from nbr in ListOfCombinations 
                     group nbr by nbr.AnzahlModule into nmbg
                     select nmbg;
                     
                     
            // The grouping query is deferred over ListOfCombinations, so it must be materialized
            // before Clear, or the groups would be read from the emptied list.
            var listWithModuleGroups = pi.ToList();
           
            ListOfCombinations.Clear();            
            foreach (var nbrGroup in listWithModuleGroups)
            {
                if (nbrGroup.Count() == 1)
                {
                    ListOfCombinations.AddRange(nbrGroup);
                }
                else
                {
                    int nbrMin = nbrGroup.Min(aTp => Math.Abs(aTp.NumberInSeries - anOptInReihe));
                    MPPTracker nbrItem = nbrGroup.First(aTp => Math.Abs(aTp.NumberInSeries - anOptInReihe) == nbrMin);
                    ListOfCombinations.Add(nbrItem);
                }
            }
        }

        /// <summary>
        /// Einmalige Befüllung für die Anzeige
        /// </summary>
        /// <param name="ModulAreaId"></param>
        /// <param name="anzahlModulfelder"></param>
        public void FillCombinations(Guid ModulAreaId, int anzahlModulfelder)
        {
            foreach (int strings in Grenzen.StrangListe(true, true))
            {
                // Both bounds are inclusive. For example, 2 strings with series lengths 8 to 10
                // test module totals of 16, 18 and 20.
                for (int mppInReihe = Grenzen.AbsMinInReihe; mppInReihe <= Grenzen.AbsMaxInReihe; mppInReihe++)
                {
                    int mpp = strings * mppInReihe;
                    if (Grenzen.IsToleranceAreaMpp(mpp))
                    {
                        MPPTracker tp = new MPPTracker(strings, mppInReihe, ModulAreaId, Guid.NewGuid());
                        tp.BezugsMPPs = VerschalteteMpPs;
                        ListOfCombinations.Add(tp);
                    }
                }
            }

            bool isFreeMPP = ModelClass.Instance.InverterData.Verschaltungskriterien.IsFreeMPP;
            // The empty 0/0 tracker is offered only when at least one real candidate exists and
            // there are several module fields or the wiring criteria allow free MPPs.
            if (ListOfCombinations.Count > 0 && (anzahlModulfelder > 1 || isFreeMPP))
            {
                MPPTracker tp = new MPPTracker(0, 0, ModulAreaId, Guid.NewGuid());
                tp.BezugsMPPs = VerschalteteMpPs;
                ListOfCombinations.Add(tp);
            }

            CleanupListOfCombinations(Grenzen.OptInReihe);
        }

        /// <summary>
        /// Anzahl der Elemente in der MPP-Listen
        /// </summary>
        /// <returns>Anzahl</returns>
        public int GetCount()
        {
            return ListOfCombinations.Count;
        }

        /// <summary>
        /// Lesendzugriff auf den MPP-Tracker
        /// </summary>
        /// <param name="idx">Index</param>
        /// <returns>MPPTracker</returns>
        public MPPTracker GetItem(int idx)
        {
            return ListOfCombinations[idx];
        }

        /// <summary>
        /// Schreibender Zugriff auf den MPP-Tracker
        /// </summary>
        /// <param name="idx">Index</param>
        /// <param name="tp">MPPTracker</param>
        public void SetItem(int idx, MPPTracker tp)
        {
            // Any index at or beyond Count appends at the end, so idx 5 on a three-element list
            // stores tp at index 3.
            if (ListOfCombinations.Count > idx)
            {
                ListOfCombinations[idx] = tp;
            }
            else
            {
                ListOfCombinations.Add(tp);
            }
        }
    }
}
