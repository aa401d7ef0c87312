/*
 * Models a computed PV system as a list of inverter entries, each standing for Haeufigkeit
 * identical inverters. Most properties recompute on every read by walking the list. Module totals
 * and per-field module counts are weighted by Haeufigkeit, while the occupied MPP string count is
 * not. Assign deep-copies another system's inverters and trackers onto the end of this list, and
 * IsFree checks whether every tracker of a module field is free.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Entspricht einer Kollektion von WRs als Berechnungsergebnis
    /// </summary>
    public class PvSystem : List<WrObj>
    {
        /// <summary>
        /// GEs der WRs, die von diesem WRSystem angesteuert werden.
        /// </summary>
        public List<Guid> ConnectedModulAreaIDs
        {
            get
            {
                List<Guid> connectedGEs = new List<Guid>();
                for (int i = 0; i < this.Count; ++i)
                {
                    connectedGEs.AddRange(this[i].ConnectedModulAreaIDs);
                }

                // An area served by several inverters is listed once, and IsAnlagenWr counts on
                // this.
                return connectedGEs.Distinct().ToList();
            }
        }

        public int GesAnzahl
        {
            get { return this.Sum(a => a.Haeufigkeit); }
        }
      
        /// <summary>
        /// Anzahl der belegten MPP-TrackerStränge
        /// die bei der Berücksichtigung von RestMPP auch mal leer sein können
        /// </summary>
        public int AnzahlAllerBelegtenMPPStraenge
        {
            get
            {
                int anz = 0;
                // Adds MPPCountWithoutFreeMPP once per entry without multiplying by Haeufigkeit,
                // and an empty system yields 0.
                return this.Aggregate(anz, (acc, prod) => acc + prod.MPPCountWithoutFreeMPP); 
            }
        }

        public bool HasInverterWithMoreThanOnePhase
        {
            get
            {
                return this.Any(a => a.Inverter.NumberOfPhases > 1);
            }
        }

        public bool HasImportedAndChangedInverters
        {
            get
            {
                return this.Any(a => a.Inverter.ImportChangedInverter);
            }
        }

        public bool IsAnlagenWr
        {
            get { return ConnectedModulAreaIDs.Count > 1; }
        }

        public int Modulanzahl
        {
            get
            {
                // Example: entries with 20 modules × 3 and 10 modules × 1 give 70.
                return this.Sum(a => a.Modulanzahl * a.Haeufigkeit);
            }
        }

        public List<IGrouping<Guid, WrObj>> SameInverters
        {
            get
            {
                // Entries with the same Inverter.Id fall into one group even when their MPP
                // layouts differ.
                return (from wr in this
                         group wr by wr.Inverter.Id).ToList();
            }
        }

        public Dictionary<Guid, int> VerschalteteModuleProModulfeld
        {
            get
            {
                Dictionary<Guid, int> pvSystemModuleAnzahlImModulfeld = new Dictionary<Guid, int>();
                foreach (WrObj wrObj in this)
                {
                    foreach (KeyValuePair<Guid, int> moduleProModulfeld in wrObj.VerschalteteModuleProModulfeld)
                    {
                        // Counts for a module field from all entries are summed, each weighted by
                        // Haeufigkeit. For example, 12 modules on an entry with Haeufigkeit 2 plus
                        // 8 on one with Haeufigkeit 1 give 32.
                        if (pvSystemModuleAnzahlImModulfeld.ContainsKey(moduleProModulfeld.Key))
                        {
                            pvSystemModuleAnzahlImModulfeld[moduleProModulfeld.Key] += moduleProModulfeld.Value *
                                                                                       wrObj.Haeufigkeit;
                        }
                        else
                        {
                            pvSystemModuleAnzahlImModulfeld.Add(moduleProModulfeld.Key,
                                                                moduleProModulfeld.Value*wrObj.Haeufigkeit);
                        }
                    }
                }

                return pvSystemModuleAnzahlImModulfeld;
            }
        }

        /// <summary>
        /// Ersatz-Constructor
        /// </summary>
        /// <param name="anObj"></param>
        /// <param name="newGuid"></param>
        public void Assign(PvSystem anObj, Guid newGuid)
        {
            // Entries are appended without clearing this list, and each copy gets a new
            // InverterWrapper built from the source's DbInverter and Eintrag.
            foreach (WrObj wrOld in anObj)
            {
                WrObj wrNew = new WrObj();
                wrNew.Haeufigkeit = wrOld.Haeufigkeit;
                wrNew.Inverter = new InverterWrapper(wrOld.Inverter.DbInverter, wrOld.Inverter.Eintrag);

                foreach (MPPTracker tracker in wrOld.MppListe)
                {
                    // Every copied tracker takes newGuid as its module area, whatever area it had
                    // before, and is tied to the new entry through wrNew.WrGuid. Its BezugsMPPs
                    // are then copied value by value.
                    MPPTracker newTracker = new MPPTracker(tracker.Strings, tracker.NumberInSeries, newGuid, wrNew.WrGuid);
                    foreach (int bezMpP in tracker.BezugsMPPs)
                    {
                        newTracker.BezugsMPPs.Add(bezMpP);
                    }

                    wrNew.MppListe.Add(newTracker);
                }

                this.Add(wrNew);
            }
        }

        /// <summary>
        /// Prüfung ob Module vorhanden sind, die nicht belegt sind
        /// </summary>
        /// <param name="anModulfeldId">Id des Modulfeldes</param>
        /// <returns>Frei für vorne Belegung</returns>
        public bool IsFree(Guid anModulfeldId)
        {
            // Starts true, so a field with no tracker counts as free. Otherwise every matching
            // tracker across all entries must be free.
            bool isFree = true;
            foreach (WrObj aWRSys in this)
            {
                foreach (MPPTracker aMPP in aWRSys.MppListe)
                {
                    if (aMPP.ModuleAreaID == anModulfeldId)
                    {
                        isFree = isFree && aMPP.IsFree;
                    }
                }
            }

            return isFree;
        }
    }
}
