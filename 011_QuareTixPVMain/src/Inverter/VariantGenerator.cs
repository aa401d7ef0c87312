/*
 * Builds candidate PV system wirings for the configured inverters and module areas, evaluates each
 * one and returns the list. With one area, it gathers the module counts each inverter
 * configuration can take, adds their whole multiples, and pairs counts that add up to the total
 * module count into systems of at most two entries. With several areas, for each inverter and
 * parallel entry it builds one calculation object per module area, reads every combination of
 * their MPP lists as a mixed-radix number, filters it, builds one inverter object, and keeps it
 * only if validation passes. All steps share the singleton's fields: SetSettings must come before
 * Calculate, and Reset clears the per-run lists. A true return from the setLabel callback stops
 * the run early and returns the systems gathered so far.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace QuareTix.PV.Main.Inverter
{
    class VariantGenerator
    {
        /// <summary>
        /// Calculation objects that filled their combinations; in the multi-area path there is one
        /// per module area, and their order matches the blocks in Offsets.
        /// </summary>
        readonly List<QuareTix.PV.Main.Inverter.WrBerechnungsObj> _calculationObjects = new List<QuareTix.PV.Main.Inverter.WrBerechnungsObj>();
        /// <summary>
        /// Module-count options from the filled calculation objects, plus their multiples and one
        /// zero-count placeholder; only the one-area path uses it.
        /// </summary>
        readonly List<QuareTix.PV.Main.Inverter.ModulObj> _moduleObjects = new List<QuareTix.PV.Main.Inverter.ModulObj>();
        readonly List<int> _candidateCounts = new List<int>();
        static VariantGenerator _instance;
        /// <summary>
        /// Tracker count of the current parallel entry; it caps the strings a combination may use
        /// and how many trackers are kept.
        /// </summary>
        int _trackerCount;
        int _inverterObjectCount;
        int[] _divisors;
        QuareTix.PV.Main.Inverter.InverterWrapper _inverterWrapper;
        int _totalModuleCount;
        /// <summary>
        /// Product of the MPP list counts of all calculation objects, so every number in
        /// 0.._combinationCount-1 stands for exactly one choice of lists.
        /// </summary>
        int _combinationCount;
        private List<int> _distinctCounts = new List<int>();
        private VariantEvaluator _evaluator;
        private List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> _results;
        private QuareTix.PV.Main.Inverter.AutomaticVsDTO _settings;
        /// <summary>
        /// Each array's last element is what GetMpp receives; the elements before it are entries,
        /// with -1 marking an unused slot.
        /// </summary>
        private List<int[]> _mppLists;
        private List<int> _offsets;

        public QuareTix.PV.Main.Inverter.AutomaticVsDTO GetSettings()
        {
            return _settings;
        }

        public void SetSettings(QuareTix.PV.Main.Inverter.AutomaticVsDTO settings)
        {
            _settings = settings;
        }

        protected VariantGenerator()
        {
        }

        public static VariantGenerator GetSharedInstance()
        {
            // Created on first use; every caller shares its fields, so two overlapping runs would
            // overwrite each other's state.
            return _instance ?? (_instance = new VariantGenerator());
        }

        private List<int[]> MppLists
        {
            get { return _mppLists; }
            set { _mppLists = value; }
        }

        private bool MppAreEqual
        {
            get { return _inverterWrapper.MppAreEqual; }
        }

        private List<int> Offsets
        {
            get { return _offsets; }
            set { _offsets = value; }
        }

        /// <summary>
        /// _settings must already be set, because Reset reads ModuleAreas from it.
        /// </summary>
        public List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> Calculate(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            Reset();
            return _settings.OneArea ? CalculateOneArea(setLabel) : CalculateMultipleAreas(setLabel);
        }

        private List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> CombineModuleCounts(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            var systems = new List<QuareTix.PV.Main.Inverter.AutomaticPvSystem>();
            if (_candidateCounts.Count == 0)
                return systems;
            var evaluator = new VariantEvaluator(new QuareTix.PV.Main.Inverter.PvSystem(), new QuareTix.PV.Main.PvField.ModuleAreaList());
            // Groups are keyed by module count; the zero-count placeholder forms the group that
            // completes a candidate equal to the total.
            var groups = _moduleObjects.GroupBy(modul => modul.Anzahl).ToList();
            foreach (var count in _candidateCounts)
            {
                var firstGroup = groups.Find(modul => modul.Key == count);
                // Both groups exist for every candidate, because FindCandidateCounts only keeps
                // counts whose remainder is also present, with the placeholder covering a
                // remainder of zero.
                var secondGroup =
                    groups.Find(
                        modul => modul.Key == _totalModuleCount - count);
                try
                {
                    foreach (var first in firstGroup)
                    {
                        foreach (var second in secondGroup)
                        {
                            // Skips pairing a configuration with itself or with its own multiple;
                            // the placeholder's WRIndex of -1 is exempt.
                            if (first.WRIndex != -1 && first.WRIndex == second.WRIndex && first.KombiIndex == second.KombiIndex)
                            {
                                continue;
                            }
                            var system = new QuareTix.PV.Main.Inverter.AutomaticPvSystem();
                            // A zero-count group stands for the empty partner, so nothing is added
                            // for it.
                            if (firstGroup.Key != 0) system.Add(first.ErgObj);
                            if (secondGroup.Key != 0) system.Add(second.ErgObj);
                            evaluator.Verschaltung = system;
                            evaluator.SetModuleAreas(_settings.ModuleAreas.AreaList(system.ConnectedModulAreaIDs));
                            evaluator.Evaluate(system);
                            systems.Add(system);
                        }
                    }
                    Application.DoEvents();

                    // Progress is reported per candidate count; a true return cancels and the
                    // systems built so far are returned.
                    if (setLabel(0, 0, _candidateCounts.IndexOf(count), _candidateCounts.Count))
                        return systems;
                    // Enumeration stops after five million systems, returning what has been built.
                    if (systems.Count > 5000000)
                    {
                        Application.DoEvents();
                        setLabel(0, 0, _candidateCounts.IndexOf(count), _candidateCounts.IndexOf(count));
                        return systems;
                    }
                }
                catch (OutOfMemoryException)
                {
                    return systems;
                }
            }
            return systems;
        }

        private bool TryDecodeCombination(int[] selection, long combination)
        {
            // Decodes the number digit by digit from the most significant place: with divisors
            // [4,1], offsets [0,3] and combination 9, the first quotient is 2 (list 2), leaving 1,
            // and the second is 1 (list 1+3=4).
            long rest = combination;
            var usedEntries = new List<int>();
            int stringSum = 0;
            for (int index = 0; index < _inverterObjectCount; index++)
            {
                int quotient = Convert.ToInt32(rest / _divisors[index]);
                int listIndex = quotient + Offsets[index];

                // selection[index-1] was written earlier in this same call, so stale values from a
                // previous combination are never compared.
                if (index != 0 && MppAreEqual)
                {
                    if (selection[index - 1] > listIndex)
                        return false;
                }

                // The last element is excluded because it is the GetMpp argument, not an entry.
                int length = MppLists[listIndex].Length - 1;
                int[] entries = MppLists[listIndex].Take(length).ToArray();

                if (MppAreEqual)
                {
                    // With equal MPPs, only the number of used entries matters; their total across
                    // all objects must stay within the tracker count.
                    var used = entries.Count(entry => entry != -1);
                    stringSum += used;
                    if (stringSum > _trackerCount)
                        return false;
                }
                else
                {
                    // With unequal MPPs, each non -1 entry may appear at most once across the
                    // whole combination.
                    for (int position = 0; position < length; position++)
                    {
                        if (entries[position] == -1)
                            continue;
                        if (usedEntries.Contains(entries[position]))
                            return false;
                        usedEntries.Add(entries[position]);
                    }
                }
                // The selection is written only after the checks pass.
                selection[index] = listIndex;
                rest -= quotient * _divisors[index];
            }

            return true;
        }

        private List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> CalculateOneArea(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            if (!FillCalculationObjects(setLabel))
                return new List<QuareTix.PV.Main.Inverter.AutomaticPvSystem>();
            // Multiples must be added before counts are collected, so that multiples can become
            // candidates.
            AddMultiples();
            CollectDistinctCounts();
            FindCandidateCounts();
            return CombineModuleCounts(setLabel);
        }

        private List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> CalculateMultipleAreas(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            return CalculateForAllInverters(setLabel);
        }

        private void Reset()
        {
            _moduleObjects.Clear();
            _calculationObjects.Clear();
            _candidateCounts.Clear();
            _distinctCounts.Clear();
            // Total modules over all areas; every pairing and multiple is measured against it.
            _totalModuleCount = _settings.ModuleAreas.ModulAnzahl;
        }

        private void CollectDistinctCounts()
        {
            _distinctCounts = _moduleObjects.Select(modul => modul.Anzahl)
                .Distinct()
                .ToList();
            // Sorting puts the zero placeholder first, which FindCandidateCounts relies on when it
            // starts at index 1.
            _distinctCounts.Sort();
        }

        private void EvaluateCombinations()
        {
            if (_combinationCount == 0)
                return;
            var selection = new int[_inverterObjectCount];
            CalculateDivisors();

            for (long combination = 0; combination < _combinationCount; combination++)
            {
                if (!TryDecodeCombination(selection, combination))
                    continue;

                var system = new QuareTix.PV.Main.Inverter.AutomaticPvSystem();
                var wrObj = new QuareTix.PV.Main.Inverter.WrObj {Haeufigkeit = 1};
                var trackers = new List<QuareTix.PV.Main.Inverter.MPPTracker>();

                foreach (int listIndex in selection)
                {
                    int[] mppList = MppLists[listIndex];
                    int objectIndex = GetCalculationObjectIndex(listIndex);
                    // All calculation objects in this path come from one inverter, so overwriting
                    // this in each pass leaves the same inverter.
                    wrObj.Inverter = _calculationObjects[objectIndex].GetInverter;
                    trackers.AddRange(_calculationObjects[objectIndex].GetMpp(mppList[mppList.Length - 1]));
                }
                // Trackers beyond the entry's tracker count are dropped, taking free trackers
                // first.
                while (trackers.Count > _trackerCount)
                    trackers.Remove(trackers.First(tracker => tracker.IsFree));

                // Unless free MPPs are allowed, a combination that still has a free tracker is
                // discarded.
                if (!QuareTix.PV.Main.ModelClass.Instance.InverterData.Verschaltungskriterien.IsFreeMPP)
                {
                    if (trackers.Any(tracker => tracker.IsFree))
                        continue;
                }

                int reference = 0;
                foreach (var tracker in trackers)
                {
                    // With equal MPPs, references are renumbered in sequence across all trackers:
                    // trackers with 2 and 1 references get [0,1] and [2].
                    if (MppAreEqual)
                    {
                        for (int index = 0; index < tracker.BezugsMPPs.Count; index++)
                        {
                            tracker.BezugsMPPs[index] = reference;
                            reference++;
                        }
                    }
                    var newTracker = new QuareTix.PV.Main.Inverter.MPPTracker(tracker.Strings, tracker.NumberInSeries, tracker.ModuleAreaID, wrObj.WrGuid)
                    {
                        BezugsMPPs = tracker.BezugsMPPs
                    };
                    // New trackers carry the inverter object's GUID and are kept ordered by their
                    // first reference.
                    InserString(wrObj, newTracker);
                    wrObj.RemoveEmptyMpPs();
                }
                // The inverter's entry list is replaced by the inverter object's parallel list
                // before evaluation.
                wrObj.Inverter.Eintrag = wrObj.ParallelList;
                system.Add(wrObj);

                _evaluator.Verschaltung = system;
                _evaluator.SetModuleAreas(_settings.ModuleAreas.AreaList(system.ConnectedModulAreaIDs));
                _evaluator.Evaluate(system);
                // Only systems that pass the ValidationWr IsWrOrange check are kept.
                if (!new QuareTix.PV.Main.Inverter.ValidationWr(wrObj,
                    _settings.ModuleAreas.AreaList(wrObj.ConnectedModulAreaIDs)).IsWrOrange())
                    continue;

                _results.Add(system);
            }
        }

        /// <summary>
        /// Inserts before the first tracker whose first reference is larger; equal references go
        /// after the existing ones. For firsts [0,2,5] and a new 2, the tracker goes in at position
        /// 2.
        /// </summary>
        private void InserString(QuareTix.PV.Main.Inverter.WrObj wrObj, QuareTix.PV.Main.Inverter.MPPTracker tracker)
        {
            for (int index = 0; index < wrObj.MppListe.Count; index++)
            {
                var existing = wrObj.MppListe[index];
                if (existing.BezugsMPPs[0] <= tracker.BezugsMPPs[0])
                    continue;
                wrObj.MppListe.Insert(index, tracker);
                return;
            }
            wrObj.MppListe.Add(tracker);
        }

        /// <summary>
        /// Place values run from the last object backwards: with list counts [3,4], the divisors
        /// are [4,1].
        /// </summary>
        private void CalculateDivisors()
        {
            _divisors = new int[_calculationObjects.Count];

            int verschaltungen = 1;
            for (int index = 0; index < _calculationObjects.Count; index++)
            {
                _divisors[_calculationObjects.Count - 1 - index] = verschaltungen;
                verschaltungen *= _calculationObjects[_calculationObjects.Count - 1 - index].MppListen().Count;
            }
        }

        private void PrepareCombinations(QuareTix.PV.Main.Inverter.ParallelEintrag eintrag, QuareTix.PV.Contracts.Model.Products_PVInvGridConn WrKonfig)
        {
            // With list counts 3 and 4, Offsets becomes [0,3], MppLists holds 7 arrays and
            // _combinationCount is 12.
            int offset = 0;
            _combinationCount = 1;
            MppLists = new List<int[]>();
            Offsets = new List<int>();
            _inverterObjectCount = _calculationObjects.Count;
            _trackerCount = eintrag.Count;

            foreach (var calculationObject in _calculationObjects)
            {
                var mppListen = calculationObject.MppListen();
                MppLists.AddRange(mppListen);
                Offsets.Add(offset);
                offset += mppListen.Count;
                _combinationCount *= mppListen.Count;
            }
            // The wrapper must exist before EvaluateCombinations, because MppAreEqual reads it.
            _inverterWrapper = new QuareTix.PV.Main.Inverter.InverterWrapper(WrKonfig, eintrag);
            EvaluateCombinations();
        }

        private bool FillCalculationObjects(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            foreach (var inverter in _settings.Inverters)
            {
                foreach (var parallelEintrag in GetParallelEntries(inverter, 1))
                {
                    var calculationObject = new QuareTix.PV.Main.Inverter.WrBerechnungsObj(inverter, _settings.Area, 1, parallelEintrag);

                    // Only objects that filled their combinations are kept; the index passed is
                    // the object's position in _calculationObjects.
                    if (calculationObject.FillCombinations())
                    {
                        _calculationObjects.Add(calculationObject);
                        _moduleObjects.AddRange(calculationObject.GetPossibleModulNumbers(_calculationObjects.Count - 1));
                    }
                }
                // A true return aborts before module objects are processed, so Calculate returns
                // an empty list.
                if (setLabel(_settings.Inverters.IndexOf(inverter) + 1, _settings.Inverters.Count, 0, 0))
                    return false;
                Application.DoEvents();
            }

            // Zero-count placeholder (count 0, WRIndex -1, KombiIndex -1) that lets a single
            // configuration match the full total on its own.
            if (_moduleObjects.Count > 0)
                _moduleObjects.Add(new QuareTix.PV.Main.Inverter.ModulObj(0, -1, -1));

            return true;
        }

        private List<QuareTix.PV.Main.Inverter.ParallelEintrag> GetParallelEntries(QuareTix.PV.Contracts.Model.Products_PVInvGridConn WrKonfig, int areasCount)
        {
            // Entries depend on the inverter's MPP tracker count, the number of areas and its
            // parallel-operation setting.
            var generator = new ParallelEntryCalc(WrKonfig.Anzahl_MPP_Tracker, areasCount, QuareTix.PV.Main.Inverter.InverterExtensions.Parallelbetrieb(WrKonfig));
            return generator.ParallelEntries();
        }

        private List<QuareTix.PV.Main.Inverter.AutomaticPvSystem> CalculateForAllInverters(QuareTix.PV.Main.Inverter.SetLabel setLabel)
        {
            _evaluator = new VariantEvaluator(new QuareTix.PV.Main.Inverter.PvSystem(), new QuareTix.PV.Main.PvField.ModuleAreaList());
            _results = new List<QuareTix.PV.Main.Inverter.AutomaticPvSystem>();

            foreach (var inverter in _settings.Inverters)
            {
                List<QuareTix.PV.Main.Inverter.ParallelEintrag> parallelEntries = GetParallelEntries(inverter, _settings.AreasCount);
                // Progress moves by one for each module area of each parallel entry, including
                // areas skipped after a failure.
                int total = _settings.ModuleAreas.Count * parallelEntries.Count;
                int progress = 0;
                foreach (QuareTix.PV.Main.Inverter.ParallelEintrag parallelEintrag in GetParallelEntries(inverter, _settings.AreasCount))
                {
                    bool allFilled = true;

                    _calculationObjects.Clear();
                    foreach (QuareTix.PV.Main.PvField.ModuleArea moduleArea in _settings.ModuleAreas)
                    {
                        progress++;
                        // Once one area fails, the rest are only counted for progress, and this
                        // parallel entry is not combined.
                        if (!allFilled)
                            continue;

                        var wrBerechnungsObj = new QuareTix.PV.Main.Inverter.WrBerechnungsObj(inverter, moduleArea, _settings.AreasCount, parallelEintrag);

                        if (!wrBerechnungsObj.FillCombinations())
                        {
                            allFilled = false;
                        }
                        else
                        {
                            Application.DoEvents();
                            if (
                                setLabel(progress, total, 0, 0))
                                return _results;
                            Application.DoEvents();
                            _calculationObjects.Add(wrBerechnungsObj);
                        }
                    }

                    if (setLabel(progress, total, _results.Count, 1))
                        return _results;


                    Application.DoEvents();
                    // Combinations are only enumerated when every module area produced a
                    // calculation object, so the blocks line up with the areas.
                    if (allFilled)
                    {
                        //WrBerechnungsObj einstellen (enhält Wechselrichter, ModulAreas des Sets und ParallelEintrag 
                        PrepareCombinations(parallelEintrag, inverter);
                    }
                    Application.DoEvents();
                    if (setLabel(progress, total, _results.Count, 1))
                        return _results;
                    Application.DoEvents();
                }
            }
            return _results;
        }

        /// <summary>
        /// Returns the last object whose offset is at most the value: with Offsets [0,3], value 2
        /// gives 0 and value 4 gives 1.
        /// </summary>
        private int GetCalculationObjectIndex(int value)
        {
            int result = 0;
            for (int index = 0; index < Offsets.Count; index++)
            {
                if (Offsets[index] > value)
                {
                    result = index - 1;
                    break;
                }
                result = index;
            }
            return result;
        }

        private void AddMultiples()
        {
            // Mehrfachnutzung der gleichen PV-Anlage
            for (int index = _moduleObjects.Count - 1; index >= 0; index--)
            {
                if (_moduleObjects[index].Anzahl == 0)
                    continue;
                // For a total of 20 and a count of 6, the largest factor is 3, so counts 12 and 18
                // are appended; counting down means the appended items are never revisited.
                int maxFactor = Convert.ToInt32(Math.Floor(_totalModuleCount * 1.0 / _moduleObjects[index].Anzahl));
                for (int factor = 2; factor <= maxFactor;
                    factor++)
                {
                    _moduleObjects.Add(new QuareTix.PV.Main.Inverter.ModulObj(
                        _moduleObjects[index].Anzahl*factor, _moduleObjects[index].WRIndex,
                        _moduleObjects[index].KombiIndex));
                }
            }

            foreach (QuareTix.PV.Main.Inverter.ModulObj modulObj in _moduleObjects)
            {
                // Every module object, including the multiples and the placeholder, is filled from
                // the calculation objects.
                modulObj.Fill(_calculationObjects);
            }
        }

        private void FindCandidateCounts()
        {
            //Anzahlen der Module, die optimale Verschaltung an sich rankommen können werden hier gleich in List eingetragen      

            _candidateCounts.AddRange(_distinctCounts.Where(count => count == _totalModuleCount).ToList());

            // Used only as a lookup set for remainders. For example, with a total of 20 and
            // distinct counts {0,8,10,12,20}, the candidates become 20, 10 and 12.
            var sortedCounts = new SortedList<int, int>();

            foreach (var count in _distinctCounts)
            {
                sortedCounts.Add(count, count);
            }


            // Starting at index 1 leaves out the zero placeholder, the smallest distinct count.
            for (int index = 1; index < _distinctCounts.Count; index++)
            {
                int count = _distinctCounts[index];
                int remainder = _totalModuleCount - count;
                // Only the larger member of each pair is recorded, so each pair is combined once;
                // a count of half the total is its own pair.
                if (remainder > count || count == _totalModuleCount)
                    continue;
                if (sortedCounts.ContainsKey(remainder))
                    _candidateCounts.Add(count);
            }
        }
    }
}
