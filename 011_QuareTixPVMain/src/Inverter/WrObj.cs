/*
 * Holds one inverter choice and its list of MPPTracker objects, each tied to a module area and
 * carrying a BezugsMPPs list of indexes that places it on the inverter's tracker inputs. The
 * constructors, Fill and Copy build the tracker list. AngleichenMppListe, AdaptMpPs, ForceMpps,
 * RemoveEmptyMpPs and SortMppList then rewrite the BezugsMPPs lists, and several of them write the
 * result back into Inverter.Eintrag so the wrapper matches the trackers. The read-only properties
 * recompute counts, texts and per-area module sums from MppListe on every access. Inverter must be
 * set before any member that reads it, since those members use it without a null check.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Main.DB;

namespace QuareTix.PV.Main.Inverter
{
    public class WrObj
    {
        /// <summary>
        /// Starts at 2; the constructor sets it again, and the Haeufigkeit setter ignores values
        /// below 1, so it stays at least 1.
        /// </summary>
        private int _haeufigkeit = 2;
        /// <summary>
        /// These three public counters are read here only by PhasenText, where any value above 0
        /// adds one line of text.
        /// </summary>
        public int AnzahlPhase1;
        public int AnzahlPhase2;
        public int AnzahlPhase3;
        private bool _hasLeistungsOpt;
        private InverterWrapper _inverter;
        private List<MPPTracker> _mppListe;
        private Guid _wrGuid;
        private int _wrid;


        /// <summary>
        /// Chains to the parameterless constructor first, so WrGuid and the empty list exist before
        /// the first tracker is added with 1 string of 9 in series on the given area; entry 0 in
        /// its BezugsMPPs links it to the inverter's first input.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public WrObj(Guid moduleAreaId) : this()
        {
            MppListe.Add(new MPPTracker(1, 9, moduleAreaId, WrGuid));
            MppListe[0].BezugsMPPs.Add(0);
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public WrObj()
        {
            // Each new object gets a fresh GUID, which every tracker built here carries, except
            // those built by Copy.
            WrGuid = Guid.NewGuid();
            _haeufigkeit = 2;
            MppListe = new List<MPPTracker>();
        }


        /// <summary>
        /// Builds a new distinct list on each call, so its Count is the number of different areas,
        /// which IsAnlagenWr relies on.
        /// </summary>
        public List<Guid> ConnectedModulAreaIDs
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return MppListe.Select(a => a.ModuleAreaID).Distinct().ToList(); }
        }


        /// <summary>
        /// Balances the total number of BezugsMPPs entries across all trackers against
        /// Inverter.NumberOfMpPs. The first loop shrinks by dropping surplus trackers of areas that
        /// have several, then reassigning inputs. The second loop grows by adding trackers on the
        /// first tracker's area, with the string layout of the last non-free tracker.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void AngleichenMppListe()
        {
            // Wie viele Moduleingänge sind insgesamt vorhanden
            var sumModuleEingang = MppListe.Sum(a => a.BezugsMPPs.Count);
            var anzahlMpp = Inverter.NumberOfMpPs;
            // angleichen auf Anzahl Modulareafields
            while (anzahlMpp < sumModuleEingang)
            {
                // The count before the pass lets the loop stop once a pass removes no tracker,
                // since otherwise nothing would change between turns; it can end with more entries
                // than inputs.
                var anzahlVorher = MppListe.Count;
                DeleteMppWithMoreModulAreaIDs();
                AdaptMpPs();
                sumModuleEingang = MppListe.Sum(a => a.BezugsMPPs.Count);
                if (MppListe.Count == anzahlVorher) break;
            }
            // angleichen auf Anzahl MPPs!!!
            while (anzahlMpp > sumModuleEingang)
            {
                // 9 and 1 are used only when every tracker is free; otherwise the last non-free
                // tracker in list order wins, because each turn overwrites both values.
                var numberInSeries = 9;
                var strings = 1;
                foreach (var a in MppListe.Where(a => !a.IsFree))
                {
                    numberInSeries = a.NumberInSeries;
                    strings = a.Strings;
                }
                // Indexes MppListe[0], so the list must hold at least one tracker when this loop
                // runs.
                var newMpp = new MPPTracker(strings, numberInSeries, MppListe[0].ModuleAreaID, WrGuid);
                MppListe.Add(newMpp);
                AdaptMpPs();
                sumModuleEingang = MppListe.Sum(a => a.BezugsMPPs.Count);
            }
            AdaptMpPs();
            // Set even when AdaptMpPs returned early because the counts differed, so Eintrag
            // matches ParallelList on return.
            Inverter.Eintrag = ParallelList;
        }


        /// <summary>
        /// Values below 1 are dropped and the previous value kept, for example when Fill's integer
        /// division gives 0.
        /// </summary>
        public int Haeufigkeit
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _haeufigkeit; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { if (value >= 1) 
                _haeufigkeit = value; }
        }


        public bool HasTrafo
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return Inverter.WithTransformer; }
        }


        public bool HasLeistungsoptimierer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _hasLeistungsOpt; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { _hasLeistungsOpt = value; }
        }


        public InverterWrapper Inverter
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _inverter; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { _inverter = value; }
        }


        /// <summary>
        /// True once the trackers span more than one distinct area.
        /// </summary>
        public bool IsAnlagenWr
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return ConnectedModulAreaIDs.Count > 1; }
        }


        public List<MPPTracker> MppListe
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _mppListe; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { _mppListe = value; }
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int MppCount(Guid anAreaID)
        {
            // Gives 0 for an area that no tracker uses.
            return MppListe.Count(anMpp => anMpp.ModuleAreaID == anAreaID);
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public MPPTracker MPPForModulArea(Guid anAreaID)
        {
            // Returns the first matching tracker in list order; First throws
            // InvalidOperationException when none match, so check MppCount beforehand.
            return MppListe.Where(mpp => mpp.ModuleAreaID == anAreaID).ToList().First();
        }


        public int MPPCountWithoutFreeMPP
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return MppListe.Count(a => !a.IsFree); }
        }


        /// <summary>
        /// Indexes 1 to 3 give a conductor label for a one-phase inverter and a line-to-line label
        /// for NumberOfPhases 2; any other phase count or index gives an empty string, and
        /// PhasenText then shows only the count and "x ".
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private string GetPhasenBezeichnung(int a)
        {
            if (Inverter.NumberOfPhases == 1)
            {
                if (a == 1) return "Leiter L1";
                if (a == 2) return "Leiter L2";
                if (a == 3) return "Leiter L3";
            }

            if (Inverter.NumberOfPhases == 2)
            {
                if (a == 1) return "Außenleiterspannung L1-L2";
                if (a == 2) return "Außenleiterspannung L2-L3";
                if (a == 3) return "Außenleiterspannung L3-L1";
            }

            return "";
        }


        /// <summary>
        /// Example: AnzahlPhase1 = 2 and AnzahlPhase3 = 1 on a one-phase inverter give "2x Leiter
        /// L1" and "1x Leiter L3"; counts of 0 or less are skipped.
        /// </summary>
        public List<string> PhasenText
        {

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                var phasenText = new List<string>();
                if (AnzahlPhase1 > 0)
                {
                    phasenText.Add($"{AnzahlPhase1}x {GetPhasenBezeichnung(1)}");
                }
                if (AnzahlPhase2 > 0)
                {
                    phasenText.Add($"{AnzahlPhase2}x {GetPhasenBezeichnung(2)}");
                }
                if (AnzahlPhase3 > 0)
                {
                    phasenText.Add($"{AnzahlPhase3}x {GetPhasenBezeichnung(3)}");
                }

                return phasenText;
            }
        }


        /// <summary>
        /// Joins the trackers' texts with "; " in list order; an empty list gives an empty string.
        /// </summary>
        public string MppText
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                var text = string.Empty;
                foreach (var mpp in MppListe)
                {
                    var mppText = mpp.GetMPPText();
                    text = text.IsEmpty() ? mppText : $"{text}; {mppText}";
                }
                return text;
            }
        }


        public int Modulanzahl
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return MppListe.Sum(a => a.AnzahlModule); }
        }


        /// <summary>
        /// Builds a new ParallelEintrag on each call, holding the trackers' BezugsMPPs lists in
        /// MppListe order.
        /// </summary>
        public ParallelEintrag ParallelList
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                var parallelEintrag = new ParallelEintrag();
                parallelEintrag.AddRange(MppListe.Select(a => a.BezugsMPPs).ToList());
                return parallelEintrag;
            }
        }


        /// <summary>
        /// Example: two trackers on area A with 10 and 8 modules and one on B with 12 give A → 18
        /// and B → 12.
        /// </summary>
        public Dictionary<Guid, int> VerschalteteModuleProModulfeld
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                var verschalteteModuleProModulfeld = new Dictionary<Guid, int>();
                foreach (var mpp in MppListe)
                {
                    if (verschalteteModuleProModulfeld.ContainsKey(mpp.ModuleAreaID))
                    {
                        verschalteteModuleProModulfeld[mpp.ModuleAreaID] = verschalteteModuleProModulfeld[mpp.ModuleAreaID] + mpp.AnzahlModule;
                    }
                    else
                    {
                        verschalteteModuleProModulfeld.Add(mpp.ModuleAreaID, mpp.AnzahlModule);
                    }
                }
                return verschalteteModuleProModulfeld;
            }
        }


        /// <summary>
        /// Passed into the trackers built by the constructor, AngleichenMppListe and Fill; Copy
        /// uses its own wrGuid argument and leaves this value unchanged.
        /// </summary>
        public Guid WrGuid
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _wrGuid; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { _wrGuid = value; }
        }


        public int WrId
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            get { return _wrid; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] 
            set { _wrid = value; }
        }


        /// <summary>
        /// Acts only when the tracker count equals Inverter.NumberOfMpPs: it clears each tracker's
        /// BezugsMPPs, calls SetBezugsMPP(i, 0) for the tracker at position i, and stores
        /// ParallelList in Inverter.Eintrag. With any other count it leaves both the lists and
        /// Eintrag as they were, which is why AngleichenMppListe assigns Eintrag itself afterwards.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void AdaptMpPs()
        {
            //__anzahlMpps darf maximal von Anzahl MPPTrakcker sein, gegebenenfalls muss die Ausgangsparallelanzahlliste verändert werden
            if (Inverter.NumberOfMpPs != MppListe.Count) return;
            for (var i = 0; i < MppListe.Count; i++)
            {
                MppListe[i].BezugsMPPs.Clear();
                MppListe[i].SetBezugsMPP(i, 0);
            }
            Inverter.Eintrag = ParallelList;
        }


        /// <summary>
        /// Appends to this object's MppListe instead of replacing it. The inverter wrapper is
        /// rebuilt from the source's DbInverter and ParallelList, and each copied tracker gets the
        /// source's entries, which AdaptMpPs may then overwrite when the counts match.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void Copy(WrObj anObj, Guid wrGuid)
        {
            Haeufigkeit = anObj.Haeufigkeit;
            Inverter = new InverterWrapper(anObj.Inverter.DbInverter, anObj.ParallelList);
            // Kopiert die MPPs des angegebenen WR-Objektes, man muss dazu auch die WR GUID kennen
            for (var i = 0; i < anObj.MppListe.Count; i++)
            {
                var mpp = new MPPTracker(anObj.MppListe[i].Strings, anObj.MppListe[i].NumberInSeries, anObj.MppListe[i].ModuleAreaID, wrGuid);
                MppListe.Add(mpp);
                mpp.BezugsMPPs.AddRange(anObj.MppListe[i].BezugsMPPs);
            }
            AdaptMpPs();
            WrId = anObj.WrId;
        }


        // Alle MPPTracker löschen, falls es von dem auf diesem MPPTracker eingetragenen Modulfeld mehr als einen MPPTracker gibt.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void DeleteMppWithMoreModulAreaIDs()
        {
            // Removes only the first tracker of each area that has more than one, for example A,
            // A, A, B becomes A, A, B, and AngleichenMppListe repeats the call. The loop walks the
            // separate ID list from ConnectedModulAreaIDs, so removing from MppListe does not
            // break the enumeration.
            foreach (var a in ConnectedModulAreaIDs.Where(a => MppCount(a) > 1).Select(a => MPPForModulArea(a)))
            {
                MppListe.Remove(a);
            }
        }


        /// <summary>
        /// listWrBerechnung must hold index WRIndex, and WrId becomes that index plus one.
        /// Haeufigkeit uses integer division, for example 7 / 3 gives 2. GetTupel receives MppListe
        /// before the loop below replaces its trackers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void Fill(ModulObj anMObj, List<WrBerechnungsObj> listWrBerechnung)
        {
            var wrBerechnung = listWrBerechnung[anMObj.WRIndex];
            WrId = anMObj.WRIndex + 1;
            Inverter = new InverterWrapper(wrBerechnung.GetInverter.DbInverter, wrBerechnung.GetInverter.Eintrag);
            Haeufigkeit = anMObj.Anzahl / wrBerechnung.GetTupel(anMObj.KombiIndex, MppListe);
            for (var i = 0; i < MppListe.Count; i++)
            {
                var mpp = new MPPTracker(MppListe[i].Strings, MppListe[i].NumberInSeries, MppListe[i].ModuleAreaID, WrGuid);
                // Passes the same list object, not a copy, so the new tracker keeps the old
                // tracker's entries.
                mpp.BezugsMPPs = MppListe[i].BezugsMPPs;
                MppListe[i] = mpp;
            }
            AdaptMpPs();
        }


        /// <summary>
        /// Asks TupelCalc for layouts given the inverter inputs, tracker count and ParallelMode,
        /// keeps those with one group per tracker, and applies the first: tracker i gets group i
        /// and Eintrag gets the whole layout. If no layout matches, nothing changes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ForceMpps()
        {
            var tupelCalc = new TupelCalc(Inverter.NumberOfMpPs, MppListe.Count, Inverter.ParallelMode);
            var list = tupelCalc.GetParallelMppListe().Where(a => a.Count == MppListe.Count).ToList();
            if (list.Count == 0) return;
            var _par = list[0];
            for (var i = 0; i < MppListe.Count; i++)
            {
                MppListe[i].BezugsMPPs = _par[i];
            }
            Inverter.Eintrag = _par;
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public int GetAllStrings()
        {
            return MppListe.Sum(a => a.Strings);
        }


        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void GetDescription()
        {
            var dbInverter = new DatabaseWrapper();
            dbInverter.Description(Inverter.DbInverter);
        }


        /// <summary>
        /// Example with non-free trackers on A, A, B: area A gives true and area B gives false. Any
        /// area is refused while exactly one tracker is non-free.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public bool FreeMPPIsAllowed(Guid AreaId)
        {
            if (ExternWarningFreeMpp()) return false;
            //not External Free and Area not in List
            return MppCount(AreaId) != 1;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool ExternWarningFreeMpp()
        {
            return MppListe.Count(a => !a.IsFree) == 1;
        }


        /// <summary>
        /// Only trackers marked with that BezugsText are changed. Each takes, in order, an inverter
        /// input index that no tracker already references; with 4 inputs and 0 and 1 in use, the
        /// marked trackers get 2, then 3.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void RemoveEmptyMpPs()
        {
            var added = MppListe.Where(a => a.BezugsText == "ext.Gruppe2Error").ToList();
            if (added.Count == 0) return;
            // unused mppList
            var availableMpPs = Inverter.MppWrapperListe.Select((a, b) => b).ToList();
            foreach (var i in MppListe.SelectMany(a => a.BezugsMPPs))
            {
                availableMpPs.Remove(i);
            }
            for (var i = 0; i < added.Count; i++)
            {
                added[i].SetBezugsMPP(availableMpPs[i], 0);
            }
        }


        /// <summary>
        /// Runs only when the inverter's trackers are equal and there is more than one tracker. It
        /// snapshots each tracker's entries in the old order, sorts the trackers by module count in
        /// descending order, then gives position i the snapshot from old position i. So inputs stay
        /// bound to positions: with trackers of 5 and 9 modules on [0] and [1], the 9-module
        /// tracker ends up on [0].
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void SortMppList()
        {
            if (!Inverter.MppAreEqual) return;
            if (MppListe.Count == 1) return;
            var list = new List<Gruppe>();
            foreach (var mpp in MppListe)
            {
                var gruppe = new Gruppe();
                gruppe.AddRange(mpp.BezugsMPPs);
                list.Add(gruppe);
            }
            MppListe = MppListe.OrderByDescending(a => a.AnzahlModule).ToList();
            for (var i = 0; i < MppListe.Count; i++)
            {
                MppListe[i].BezugsMPPs = list[i];
            }
        }
    }
}
