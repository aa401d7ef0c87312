/*
 * Filters candidate PV systems by the phase imbalance their inverters would cause on a three-phase
 * grid. FilterList turns each system's inverters into WrSchieflast entries, stores them in the
 * shared SchieflastDTO and calls CalculateSchieflast. That method sets aside inverters whose count
 * splits evenly and passes the rest to DistributePhases, which places units one at a time on the
 * least loaded phase through Phases. The largest gap between phases becomes the imbalance. The
 * WrSchieflast counts are used up along the way, so each list is calculated once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;

namespace QuareTix.PV.Main.Inverter
{
    public class Schieflast
    {
        private readonly SchieflastDTO _input;

        public Schieflast(SchieflastDTO data)
        {
            _input = data;
        }

        /// <summary>
        /// Returns the input list itself when no limit applies or the grid is not three-phase;
        /// otherwise returns a new list of the systems that stay within the limit.
        /// </summary>
        public List<AutomaticPvSystem> FilterList(List<AutomaticPvSystem> vsListe)
        {
            if (!_input.HasSchieflast || !_input.DreiPhasigesNetz)
            {
                return vsListe;
            }

            List<AutomaticPvSystem> correctList = new List<AutomaticPvSystem>();

            //Alle WR Systeme durchlaufen
            foreach (AutomaticPvSystem pvSys in vsListe)
            {
                List<WrSchieflast> paraList = new List<WrSchieflast>();

                //Alle Wr im PV System durchlaufen
                foreach (WrObj inv in pvSys)
                {
                    WrSchieflast wrSchief = new WrSchieflast(inv.Haeufigkeit);
                    wrSchief.ACNennleistung = inv.Inverter.AcPowerRating;
                    wrSchief.AnzahlPhasenInv = inv.Inverter.NumberOfPhases;
                    paraList.Add(wrSchief);
                }

                // Each system overwrites this shared list, so CalculateSchieflast has to run
                // before the next iteration replaces it.
                _input.WrSchieflastList = paraList;

                var result = CalculateSchieflast();

                if (result.SchieflastUeberschritten == false)
                {
                    correctList.Add(pvSys);
                }
            }

            return correctList;
        }

        public SchieflastResult CalculateSchieflast()
        {
            var result = new SchieflastResult(_input.DreiPhasigesNetz); 

            //Gucken, ob überhaupt 3-Phasen Netz vorhanden ist
            if (_input.DreiPhasigesNetz == false)
            {
                return result;
            }

            List<WrSchieflast> calcList = new List<WrSchieflast>();

            //Filtern der Wr, die noch auf die Phasen verteilt werden müssen
            foreach (WrSchieflast wrSchief in _input.WrSchieflastList)
            {
                // Three-phase units and counts divisible by three load every phase equally, so
                // they get an all-zero entry and are not distributed.
                if (wrSchief.Has3Phasen)
                {
                    result.PhasenList.Add(new Phasen(0));
                    continue;
                }

                if (wrSchief.HaeufigkeitMod3 == 0)
                {
                    result.PhasenList.Add(new Phasen(0));
                    continue;
                }

                // This same resultPhasen instance is later incremented by addResultToPhases, so
                // the entry in PhasenList ends up holding the final per-phase counts.
                result.PhasenList.Add(wrSchief.resultPhasen);
                calcList.Add(wrSchief);
            }

            result.Schieflast = DistributePhases(calcList);

            // The limit is only flagged when HasSchieflast is set, and a value equal to
            // AllowedSchieflast.Round(2) still passes.
            result.SchieflastUeberschritten = result.Schieflast > _input.AllowedSchieflast.Round(2)
                                              && _input.HasSchieflast;

            return result;
        }

        /// <summary>
        /// Distribution of the rest WR-power to one of the Phases
        /// </summary>
        private double DistributePhases(List<WrSchieflast> calcList)
        {
            // Example: five single-phase 4.6 kW units leave two to place. The first goes to phase
            // 1 and the second to phase 2, giving loads 4.6, 4.6, 0 and an imbalance of 4.6, while
            // resultPhasen rises from 1, 1, 1 to 2, 2, 1.
            Phases conResult = new Phases();

            while (calcList.Count > 0)
            {
                // The largest per-phase power is placed first. On ties, First takes the earliest
                // entry.
                double aMax = calcList.Max(a => a.RestACLeistung);

                WrSchieflast max = calcList.First(aSchief => aSchief.RestACLeistung == aMax);

                // Each pass places one unit, so an entry with 1 or 2 left stays for that many
                // passes and the loop ends once all entries are removed.
                max.HaeufigkeitMod3 -= 1;

                conResult.FillPhasen(max);

                //Wurde der erste Wr mit Rest-Leistung bereits verteilt, soll er aus der Liste entfernt werden

                if (max.HaeufigkeitMod3 == 0)
                {
                    calcList.Remove(max);
                }
            }

            //Schieflast besteht aus der größten absoluten Differenz der drei Phasen

            return conResult.CalcSchieflast();
        }
    }

    class Phases
    {
        /// <summary>
        /// Holds the digits of the phases chosen for the unit currently being placed.
        /// </summary>
        private string strBuch;
        private double Phase1 { get; set; }

        private double Phase2 { get; set; }

        private double Phase3 { get; set; }

        public Phases()
        {
            Phase1 = 0;
            Phase2 = 0;
            Phase3 = 0;
        }

        /// <summary>
        /// The largest pairwise difference, which equals the highest minus the lowest phase load.
        /// </summary>
        public double CalcSchieflast()
        {

            double tmpResult1 = Math.Abs(Phase1 - Phase2);
            double tmpResult2 = Math.Abs(Phase2 - Phase3);
            double tmpResult3 = Math.Abs(Phase1 - Phase3);

            return Math.Max(Math.Max(tmpResult1, tmpResult2), tmpResult3);
        }

        public void FillPhasen(WrSchieflast aSchief)
        {
            // Reset per unit; VerteileAufZweitePhase reads the digit the first placement wrote, so
            // the call order matters.
            strBuch = "";

            VerteileAufPhase(aSchief.RestACLeistung);

            // A two-phase unit adds its per-phase share to a second phase, so its full rating is
            // counted once.
            if (aSchief.Has2Phasen)
            {
                VerteileAufZweitePhase(aSchief.RestACLeistung);
            }

            addResultToPhases(aSchief.resultPhasen);
        }

        private void addResultToPhases(Phasen aPhase)
        {
            // A single-phase unit counts on its phase, a two-phase unit on the line pair it was
            // placed on (1 and 2 is L1-L2, 2 and 3 is L2-L3, 3 and 1 is L3-L1).
            if (strBuch == "1" || strBuch == "11" || strBuch == "101" || strBuch == "110" || strBuch == "12" || strBuch == "21")
            {
                aPhase.Phase1 += 1;
            }

            if (strBuch == "2" || strBuch == "23" || strBuch == "32" || strBuch == "120" || strBuch == "210")
            {
                aPhase.Phase2 += 1;
            }

            if (strBuch == "3" || strBuch == "13" || strBuch == "31" || strBuch == "130" || strBuch == "310")
            {
                aPhase.Phase3 += 1;
            }
        }

        private void VerteileAufZweitePhase(double restWrKW)
        {
            // Lowest of the two phases not chosen first; ties go to the lower phase number.
            if (strBuch != "1" && Phase1 <= (strBuch == "2" ? Phase3 : Phase2))
            {
                Phase1 += restWrKW;
                strBuch += "1";
            }
            else if (strBuch != "2" && (strBuch == "3" || Phase2 <= Phase3))
            {
                Phase2 += restWrKW;
                strBuch += "2";
            }
            else
            {
                Phase3 += restWrKW;
                strBuch += "3";
            }
        }

        private bool IsLowerThanP1()
        {
            return Phase1 <= Phase2;
        }

        private bool LowerThanP1AndP2()
        {
            return Phase1 <= Phase3;
        }

        private bool LowerThanP2AndP3()
        {
            return Phase2 <= Phase3;
        }

        /// <summary>
        /// Puts the share on the least loaded phase, with ties going to the lower phase number; the
        /// three branches cover every ordering. Example: loads 2, 1, 1 choose phase 2.
        /// </summary>
        private void VerteileAufPhase(double restWrKW)
        {
            if (IsLowerThanP1() && LowerThanP1AndP2())
            {
                Phase1 += restWrKW;
                strBuch += "1";
            }
            else if (!IsLowerThanP1() && LowerThanP2AndP3())
            {
                Phase2 += restWrKW;
                strBuch += "2";
            }
            else if (!LowerThanP1AndP2() && !LowerThanP2AndP3())
            {
                Phase3 += restWrKW;
                strBuch += "3";
            }
        }
    }
}
