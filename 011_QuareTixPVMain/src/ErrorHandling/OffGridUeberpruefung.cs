/*
 * Checks an off-grid system design held in the ModelClass.Instance singleton and collects findings
 * as Error entries tagged PRINZIPVoraussetzungFehlt or NichtEmpfohlen. CheckAll replaces the
 * shared errorMessages list, runs the backup generator checks only when the system has a
 * generator, then the consumption-versus-cluster checks. Those in turn call the capacity
 * comparison and the grid-phase checks. Every private check appends to that same list instead of
 * returning results, and CheckAll returns the list, empty when no rule is broken.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.BackUpGenerator;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Netz;

namespace QuareTix.PV.Main.ErrorHandling
{
    public class OffGridUeberpruefung
    {
        /// <summary>
        /// Created anew by CheckAll; the private checks add to it without a null check, so they
        /// must only run through CheckAll.
        /// </summary>
        private List<Error> errorMessages;

        public OffGridUeberpruefung()
        {
        }

        /// <summary>
        /// Read from the singleton on every access, so each check uses the current total generator
        /// power.
        /// </summary>
        public double InstalledPvPower
        {
            get { return ModelClass.Instance.PVModule.GesamtGeneratorleistung; }
        }


        public List<Error> CheckAll()
        {
            this.errorMessages = new List<Error>();
            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
                CheckGenerator(ModelClass.Instance.ZusatzgeneratorData);
            StimmenVerbrauchUndKonfigueationUeberein(ModelClass.Instance.Clusterkonfiguration, ModelClass.Instance.VerbrauchData);
            return errorMessages;
        }
        private void StimmenVerbrauchUndKonfigueationUeberein(ClusterkonfigurationModel konfig, VerbrauchModel verbrauch)
        {
            // Peak consumption above the combined power of all clusters counts as a missing
            // prerequisite, not just a recommendation.
            if (verbrauch.VerbrauchsleistungMaxkW > konfig.GesamtLeistung)
            {
                this.errorMessages.Add(new Error(ErrorMessages.ClustersVerbrauch, ErrorType.PRINZIPVoraussetzungFehlt));
            }


            foreach (ClusterModel cluster in konfig.Clusters)
            {
                // Exact equality is required between the cluster's total battery voltage and the
                // inverter's rated battery input voltage.
                if (cluster.UBattGesamtIst != cluster.BattWechselrichter.Parameter.Batt_RatedInputVoltage)
                    this.errorMessages.Add(new Error(string.Format(ErrorMessages.Batteriespannung, cluster.ClusterName), ErrorType.NichtEmpfohlen));

                // More than three parallel battery strings in a cluster is flagged, e.g. 4
                // strings.
                if (cluster.AnzahlBattStraenge > 3)
                    this.errorMessages.Add(new Error(string.Format(ErrorMessages.DreiBatterienParallel, cluster.ClusterName), ErrorType.NichtEmpfohlen));

            }

            double dMaxLadestrom;
            double dMaxLadestromCluster;
            foreach (ClusterModel cluster in konfig.Clusters)
            {
                // The permitted charge current scales with the inverter count, e.g. 140 per
                // inverter × 3 inverters = 420; a cluster maximum of 500 exceeds it, and the
                // message shows 420.
                dMaxLadestrom = cluster.BattWechselrichter.Parameter.Batt_MaxCurrent * cluster.AnzahlWR.Value;
                dMaxLadestromCluster = cluster.MaxLadestrom;
                if (dMaxLadestromCluster > dMaxLadestrom)
                    this.errorMessages.Add(new Error(string.Format(ErrorMessages.MaxLadeStrom, dMaxLadestrom, cluster.ClusterName), ErrorType.NichtEmpfohlen));
            }


            // Else-if chain: at most one box-size message is added, and each threshold applies
            // only to its own box id, with the limit inserted into the message.
            if (InstalledPvPower > 360 && konfig.SelectedMcBox.Id == ClusterkonfigurationModel.McBox36)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.McBoxZuKlein, konfig.SelectedMcBox.Name, 360), ErrorType.NichtEmpfohlen));
            }
            else if(InstalledPvPower > 110 && konfig.SelectedMcBox.Id == ClusterkonfigurationModel.McBox12)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.McBoxZuKlein, konfig.SelectedMcBox.Name, 110), ErrorType.NichtEmpfohlen));
            }
            else if (InstalledPvPower > 55 && konfig.SelectedMcBox.Id == ClusterkonfigurationModel.McBox6)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.McBoxZuKlein, konfig.SelectedMcBox.Name, 55), ErrorType.NichtEmpfohlen));
            }
            

            // E.g. 30 of PV power over 12 of cluster power gives 2.5, above 2.0, so it is flagged.
            if (InstalledPvPower / konfig.GesamtLeistung > 2.0)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.PVZuSILeistungZuGross, 2), ErrorType.NichtEmpfohlen));
            }
            // E.g. 20 kWh of battery energy over 12 of cluster power gives 1.67, below 2, so it is
            // flagged as a missing prerequisite.
            if ((konfig.GesamtBatterieenergieKwh) / konfig.GesamtLeistung < 2)
            {
                this.errorMessages.Add(new Error(ErrorMessages.ProkWSI2kWhBatterie, ErrorType.PRINZIPVoraussetzungFehlt));
            }
            // E.g. 100 / 30 = 3.33 < 4.8 is flagged; with zero PV power the quotient is infinite
            // for positive energy or NaN for zero energy, and neither compares below 4.8, so no
            // message.
            if ((konfig.GesamtBatterieenergieKwh) / InstalledPvPower < 4.8)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.ProkWPVLeistung5kWhBatterieEnergie, 4.8), ErrorType.PRINZIPVoraussetzungFehlt));
            }

            // Indexes Clusters[0], so at least one cluster is required; it fires only for one
            // cluster with one inverter, both priority load groups present and a backup generator.
            if (konfig.Clusters[0].AnzahlWR.Value == 1 && konfig.Clusters.Count == 1
                && verbrauch.Prio2.LastSummeW.Vorhanden && verbrauch.Prio1.LastSummeW.Vorhanden
                && ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                errorMessages.Add(new Error(ErrorMessages.onlyTwoExits, ErrorType.NichtEmpfohlen));
            }

            // These two run after the checks above, so their messages come last in the list.
            CheckCapacithy(konfig);

            CheckClusterAllgemeingueltig(konfig);
        }

        private void CheckClusterAllgemeingueltig(ClusterkonfigurationModel clusterkonfig)
        {
            ACNetzModel netz = ModelClass.Instance.ACNetz;


            // Compared by exact equality with each inverter's AC_RatedVoltage in every branch
            // below.
            double dNetzSpannung = netz.NetzSpannung.Value;

            // Applies to any grid that is not three-phase and has more than one cluster.
            if (!netz.IsDreiPhasig && clusterkonfig.Clusters.Count > 1)
                this.errorMessages.Add(new Error(ErrorMessages.MultiClusterSysteme, ErrorType.NichtEmpfohlen));


            if (netz.IsEinPhasig)
            {
                foreach (var cluster in clusterkonfig.Clusters)
                {
                    if (!cluster.BattWechselrichter.Parameter.Can1PhaseSystems)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.FalschesNetzSI, cluster.ClusterName, 1), ErrorType.NichtEmpfohlen));
                    }
                    else
                    {
                        // The cast truncates a fractional limit; e.g. a limit of 3 with 4
                        // inverters is flagged, and the message shows 3.
                        int test = (int)cluster.BattWechselrichter.Parameter.MaxNumberParallel1Phase;
                        if (test < cluster.AnzahlWR.Value)
                            this.errorMessages.Add(new Error(string.Format(ErrorMessages.EinPhasigeSysteme, 1, test), ErrorType.NichtEmpfohlen));

                    }

                    if (dNetzSpannung != cluster.BattWechselrichter.Parameter.AC_RatedVoltage)
                    {
                        this.errorMessages.Add(new Error(ErrorMessages.ClusterNetzspannung, ErrorType.NichtEmpfohlen));
                    }
                }
            }
            else if (netz.IsZweiPhasig)
            {
                foreach (var cluster in clusterkonfig.Clusters)
                {
                    if (!cluster.BattWechselrichter.Parameter.Can2PhaseSystems)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.FalschesNetzSI, cluster.ClusterName, 2), ErrorType.NichtEmpfohlen));
                    }
                    else if (cluster.BattWechselrichter.Parameter.MaxNumberParallel2Phase * 2 < cluster.AnzahlWR.Value)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.EinPhasigeSysteme, 2, cluster.BattWechselrichter.Parameter.MaxNumberParallel2Phase * 2), ErrorType.NichtEmpfohlen));
                    }
                    else if (cluster.AnzahlWR.Value != 2 && cluster.AnzahlWR.Value != 4)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.AnzahlSI2Phasig, cluster.ClusterName), ErrorType.NichtEmpfohlen));
                    }

                    // The inverter's rated voltage may equal the grid voltage or twice it, e.g. a
                    // 120 grid with a 240 inverter passes.
                    if (dNetzSpannung != cluster.BattWechselrichter.Parameter.AC_RatedVoltage && dNetzSpannung * 2 != cluster.BattWechselrichter.Parameter.AC_RatedVoltage)
                    {
                        this.errorMessages.Add(new Error(ErrorMessages.ClusterNetzspannung, ErrorType.NichtEmpfohlen));
                    }
                }
            }

            else if (netz.IsDreiPhasig)
            {
                // Holds the inverter parameter IDs already reported for too many clusters, so that
                // message appears once per inverter type; e.g. three clusters sharing a type with
                // limit 2 give one message.
                List<Guid> ids = new List<Guid>();
                foreach (var cluster in clusterkonfig.Clusters)
                {
                    if (!cluster.BattWechselrichter.Parameter.Can3PhaseSystems)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.FalschesNetzSI, cluster.ClusterName, 3), ErrorType.NichtEmpfohlen));
                    }
                    // Runs whether or not the capability check above failed, so a cluster can get
                    // both messages.
                    if (cluster.AnzahlWR.Value != 3)
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.DreiPhasigeSysteme, cluster.ClusterName), ErrorType.NichtEmpfohlen));
                    }
                    string name = cluster.BattWechselrichter.Parameter.Name;
                    int p = (int)cluster.BattWechselrichter.Parameter.MaxNumberParallel3Phase;
                    if (clusterkonfig.Clusters.Count > p && !ids.Contains(cluster.BattWechselrichter.Parameter.ID))
                    {
                        this.errorMessages.Add(new Error(string.Format(ErrorMessages.DreiPhasigeSystemeClusterAnzahl, name, p), ErrorType.NichtEmpfohlen));
                        ids.Add(cluster.BattWechselrichter.Parameter.ID);
                    }
                    if (dNetzSpannung != cluster.BattWechselrichter.Parameter.AC_RatedVoltage)
                    {
                        this.errorMessages.Add(new Error(ErrorMessages.ClusterNetzspannung, ErrorType.NichtEmpfohlen));

                    }
                }
            }
        }

        private void CheckGenerator(ZusatzgeneratorModel zusatzgeneratorData)
        {
            // zg supplies the allowed and recommended current and power limits, worked out from
            // the generator and consumption data.
            ZusatzgeneratorController zg = new ZusatzgeneratorController(zusatzgeneratorData,ModelClass.Instance.VerbrauchData);
            ACNetzModel netz = ModelClass.Instance.ACNetz;
            double dNetzSpannung = netz.NetzSpannung.Value;

            // Single- and three-phase grids need the generator's rated voltage to equal the grid
            // voltage exactly.
            if (netz.IsEinPhasig || netz.IsDreiPhasig)
            {
                if (dNetzSpannung != zusatzgeneratorData.Parameter.AC_RatedVoltage)
                {
                    this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorNennspannung, ErrorType.NichtEmpfohlen));
                }
            }
            else if (netz.IsZweiPhasig)
            {
                // On a two-phase grid a one-phase generator may match the grid voltage or twice
                // it, while a two-phase generator must match exactly twice it.
                if (zusatzgeneratorData.Parameter.NumberOfPhases == 1)
                {
                    if (dNetzSpannung != zusatzgeneratorData.Parameter.AC_RatedVoltage && (dNetzSpannung * 2 != zusatzgeneratorData.Parameter.AC_RatedVoltage))
                    {
                        this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorNennspannung, ErrorType.NichtEmpfohlen));
                    }
                }

                if (zusatzgeneratorData.Parameter.NumberOfPhases == 2)
                {
                    if (dNetzSpannung * 2 != zusatzgeneratorData.Parameter.AC_RatedVoltage)
                    {
                        this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorNennspannung, ErrorType.NichtEmpfohlen));
                    }
                }
            }

            // A three-phase grid needs a three-phase generator, a single-phase grid a single-phase
            // one; a two-phase grid rejects only a three-phase generator.
            if (zusatzgeneratorData.Parameter.NumberOfPhases != 3 && netz.IsDreiPhasig)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.XphasenZusatzgenerator,3, 3), ErrorType.NichtEmpfohlen));
            }
            else if (zusatzgeneratorData.Parameter.NumberOfPhases != 1 && netz.IsEinPhasig)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.XphasenZusatzgenerator, 1, 1), ErrorType.NichtEmpfohlen));
            }

            if (zusatzgeneratorData.Parameter.NumberOfPhases == 3 && netz.IsZweiPhasig)
            {
                this.errorMessages.Add(new Error(string.Format(ErrorMessages.XphasenZusatzgenerator, 2, 2), ErrorType.NichtEmpfohlen));
            }

            // The lower bound is compared after rounding both values to integers with Math.Round's
            // default to-even rounding, the upper bound after rounding to one decimal; e.g. a
            // current of 9.6 and a MinStrom of 10.4 both round to 10, so no message.
            if ((Math.Round(zusatzgeneratorData.Generatorstrom.Value) < Math.Round(zg.MinStrom)) ||
                AlsavexExtensionMethods.Round(zusatzgeneratorData.Generatorstrom.Value, 1) > AlsavexExtensionMethods.Round(zg.MaxStrom, 1))
            {
                this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorStromnichtEmpfohlen, ErrorType.PRINZIPVoraussetzungFehlt));
            }

            // Power limits are checked only when consumption is present; because of the else-if,
            // power outside the allowed range gives only the not-permitted message, not also the
            // not-recommended one.
            if (ModelClass.Instance.VerbrauchData.Verbrauch.Vorhanden)
            {
                if (zusatzgeneratorData.Dauerleistung_GesamtPhasen > zg.MaxLeistung ||
                zusatzgeneratorData.Dauerleistung_GesamtPhasen < zg.MinLeistung)
                {
                    this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorNichtZulaessig, ErrorType.NichtEmpfohlen));
                }
                else if (zusatzgeneratorData.Dauerleistung_GesamtPhasen > zg.MaxEmpLeistung ||
                         zusatzgeneratorData.Dauerleistung_GesamtPhasen < zg.MinEmpLeistung)
                {
                    this.errorMessages.Add(new Error(ErrorMessages.ZusatzgeneratorNichtEmpfohlen,
                                                 ErrorType.PRINZIPVoraussetzungFehlt));
                }
            }
        }

        /// <summary>
        /// Each pass compares every remaining cluster with the first remaining one by |1 −
        /// other/first| ≥ 0.3, reports each flagged pair, then drops the first. E.g. 10, 14, 20:
        /// pass one flags 14 (0.4) and 20 (1.0), pass two flags 20 against 14 (0.43), pass three
        /// compares 20 with itself (0). The earlier cluster is always the base.
        /// </summary>
        private void CheckCapacithy(ClusterkonfigurationModel clusterkonfig)
        {
            // ToList makes a separate list, so the RemoveAt calls below shrink only this copy and
            // leave the configuration's Clusters unchanged.
            List<ClusterModel> clusters = clusterkonfig.Clusters.ToList();
            List<ClusterModel> uneinigeCluster;
            do
            {
                uneinigeCluster =
                    clusters.FindAll(
                        w => Math.Abs(1 - (w.BattKapKWh / clusters[0].BattKapKWh)) >= .3).ToList();

                if (uneinigeCluster.Count != 0)
                {
                    foreach (var uCluster in uneinigeCluster)
                    {
                        errorMessages.Add(new Error(
                                              string.Format(ErrorMessages.Kapazitaetsdifferenz,
                                                            clusters[0].ClusterName, uCluster.ClusterName),
                                              ErrorType.PRINZIPVoraussetzungFehlt));
                    }
                }
                clusters.RemoveAt(0);
            } while (clusters.Count > 0);
        }
    }
}
