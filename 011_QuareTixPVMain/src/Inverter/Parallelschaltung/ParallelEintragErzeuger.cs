/*
 * Lists the ways an inverter's module areas can be split into consecutive groups, and turns each
 * split into a ParallelEintrag. The constructor numbers the areas in ModulFlaechen,
 * BildeMppGruppen builds the MppAufteilung count lists, and BerechneParallelEintraege converts
 * them, so the entry list is complete once construction returns. Callers then read the entries as
 * text, find an entry's index from an inverter box's trackers, and apply the entry at a chosen
 * index to a box with UebernehmeEintrag.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter.Parallelschaltung
{
    class ParallelEintragErzeuger
    {
        /// <summary>
        /// Anzahl-Modul-Flächen
        /// </summary>
        int anzModul;
        /// <summary>
        /// Liste aller Einträge-MPP's
        /// </summary>
        System.Collections.Generic.List<QuareTix.PV.Main.Inverter.ParallelEintrag> eintraege;
        /// <summary>
        /// Anzahl-MPP
        /// </summary>
        int anzMPP;
        /// <summary>
        /// Parallelbetrieb
        /// </summary>
        QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb parallelbetrieb;
        /// <summary>
        /// MPP-Aufteilung
        /// </summary>
        System.Collections.Generic.List<MppAufteilung> mppAufteilungen;
        /// <summary>
        /// Liste der Modulflächen
        /// </summary>
        int[] modulFlaechen;
        #region constructor

        public ParallelEintragErzeuger(int aAnzModul, int aAnzMPP, QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb aParallel)
        {
            Parallelbetrieb    = aParallel;
            mAnzMPP            = aAnzMPP;
            mAnzModul          = aAnzModul;
            // ModulFlaechen must be sized before BildeMppGruppen fills it, and that call must come
            // first because BerechneParallelEintraege reads the splits it produces.
            modulFlaechen      = new int[mAnzModul];
            mppAufteilungen    = new System.Collections.Generic.List<MppAufteilung>();
            Eintraege          = new System.Collections.Generic.List<QuareTix.PV.Main.Inverter.ParallelEintrag>();
            BildeMppGruppen();
            BerechneParallelEintraege();
        }
        #endregion
        #region Methoden

        /// <summary>
        /// Liste mit den Parallelen Einträgen.
        /// </summary>
        public System.Collections.Generic.List<QuareTix.PV.Main.Inverter.ParallelEintrag> ParallelEinträge
        {
            get
            {
                return Eintraege;
            }
        }
        /// <summary>
        /// Anzahl der  MPPs.
        /// </summary>
        private int mAnzMPP
        {
            get
            {
                return anzMPP;
            }
            set
            {
                anzMPP = value;
            }
        }
        /// <summary>
        /// Anzahl Module.
        /// </summary>
        private int mAnzModul
        {
            get
            {
                return anzModul;
            }
            set
            {
                anzModul = value;
            }
        }
        private QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb Parallelbetrieb
        {
            get
            {
                return parallelbetrieb;
            }
            set
            {
                parallelbetrieb = value;
            }
        }
        /// <summary>
        /// Parallle Einträge.
        /// </summary>
        private System.Collections.Generic.List<QuareTix.PV.Main.Inverter.ParallelEintrag> Eintraege
        {
            get
            {
                return eintraege;
            }
            set
            {
                eintraege = value;
            }
        }
        private System.Collections.Generic.List<MppAufteilung> MppAufteilungen
        {
            get
            {
                return mppAufteilungen;
            }
            set
            {
                mppAufteilungen = value;
            }
        }
        private int[] ModulFlaechen
        {
            get
            {
                return modulFlaechen;
            }
            set
            {
                modulFlaechen = value;
            }
        }
        #endregion

        #region Inverter Wrapper Extension

        /// <summary>
        /// Übernimmt den Parallelen Eintrag in die InverterBox.
        /// </summary>
        /// <param name="aParaInverterbox">Parrallele InverterBox.</param>
        /// <param name="aIndex">Index des Parallelen Eintrages.</param>        
        public bool UebernehmeEintrag(QuareTix.PV.Main.Inverter.WrObj aParaInverterbox,int aIndex)
        {
            //Zuweisung Parallelen Eintrag Num.
            QuareTix.PV.Main.Inverter.ParallelEintrag aPEintrag = this.Eintraege[aIndex];

            // Compare ignores group and element order, so an entry that only reorders the box's
            // current groups counts as already applied: nothing changes and false is returned.
            if (aParaInverterbox.Inverter.Eintrag.Compare(aPEintrag)==true)
            {
                return false;
            }
            // Shrinks the tracker list until there is one tracker per group; the loop ends only
            // once DeleteMppWithMoreModulAreaIDs lowers the count.
            while (aPEintrag.Count < aParaInverterbox.MppListe.Count)
            {
                aParaInverterbox.DeleteMppWithMoreModulAreaIDs();
            }

            while (aPEintrag.Count > aParaInverterbox.MppListe.Count)
            {
                // New trackers copy the ModuleAreaID of the first tracker, so growing the list
                // needs at least one tracker already present.
                QuareTix.PV.Main.Inverter.MPPTracker aMPP = new QuareTix.PV.Main.Inverter.MPPTracker(0,0,aParaInverterbox.MppListe[0].ModuleAreaID,aParaInverterbox.WrGuid);
                aParaInverterbox.MppListe.Add(aMPP);
            }
            // Group i becomes the BezugsMPPs of tracker i, in entry order.
            for (int i = 0; i < aPEintrag.Count; i++)
            {
                QuareTix.PV.Main.Inverter.Gruppe aGroup = aPEintrag[i];
                aParaInverterbox.MppListe[i].BezugsMPPs = aGroup;
            }
            //Parallelen Eintrag in InverterBox übergeben.
            aParaInverterbox.Inverter.Eintrag = aPEintrag;
            aParaInverterbox.AngleichenMppListe();
            return true;
        }

        /// <summary>
        /// gibt eine Liste mit den Einträgen der Parallelschaltung zurück.
        /// </summary>        
        public System.Collections.Generic.List<string> GetEintraegeAlsText()
        {
            // Keeps the order of Eintraege, so position k in this list is the aIndex to pass to
            // UebernehmeEintrag.
            return this.Eintraege.Select<QuareTix.PV.Main.Inverter.ParallelEintrag, string>(s => s.ConvertToText()).ToList<string>();
        }

        /// <summary>
        /// Liefert den Index zu dem übergebenen Parallelen Eintrag.
        /// </summary>
        /// <param name="aPEintrag">Parallelen Eintrag.</param>
        public int GetEintragIndex(QuareTix.PV.Main.Inverter.ParallelEintrag aPEintrag)
        {
            for (int i = 0; i < Eintraege.Count; i++)
            {

                QuareTix.PV.Main.Inverter.ParallelEintrag aEintrag = this.Eintraege[i];
                if (aEintrag.Compare(aPEintrag) == true)
                {
                    return i;
                }
            }
            // When nothing matches, 0 is returned, the same value as a match on the first entry,
            // which is built from the all-ones split.
            return 0;
        }

        /// <summary>
        /// Liefert den Index des Eintrages, der zur übergebenen InverterBox passt.
        /// </summary>
        /// <param name="aInverterBox">Übergebene InverterBox.</param>
        public int GetInverterBoxIndex(QuareTix.PV.Main.Inverter.WrObj aInverterBox)
        {

            // Rebuilds an entry from the box, one Gruppe per tracker in list order, so it can be
            // matched with the order-insensitive Compare.
            QuareTix.PV.Main.Inverter.ParallelEintrag aPEintrag1 = new QuareTix.PV.Main.Inverter.ParallelEintrag();
            foreach (QuareTix.PV.Main.Inverter.MPPTracker aTracker in aInverterBox.MppListe)
            {
                QuareTix.PV.Main.Inverter.Gruppe aGroup1 = new QuareTix.PV.Main.Inverter.Gruppe();
                aGroup1.AddRange(aTracker.BezugsMPPs);
                aPEintrag1.Add(aGroup1);
            }
            return GetEintragIndex(aPEintrag1);

        }
        #endregion
        #region Methoden

        /// <summary>
        /// Erzeugt alle möglichen MPP Kombinationen.
        /// </summary>
        private void BerechneParallelEintraege()
        {
            // aGRCounter is the next unused position in ModulFlaechen, so each count takes the
            // next run of consecutive areas. Example with 3 areas and the split [2,1,0]: the first
            // group takes areas 0 and 1, the second takes area 2, and the zero count gives an
            // empty group that is dropped, leaving {0,1},{2}.
            int aGRCounter = 0;
            //Berechnen Paralelle Einträge
            for (int i = 0; i < MppAufteilungen.Count; i++)
            {
                MppAufteilung agroup1 = this.MppAufteilungen[i];
                QuareTix.PV.Main.Inverter.ParallelEintrag aPEintrag = new QuareTix.PV.Main.Inverter.ParallelEintrag();

                for (int j = 0; j < agroup1.Count; j++)
                {
                    int aCount = agroup1[j];
                    QuareTix.PV.Main.Inverter.Gruppe aGroup = new QuareTix.PV.Main.Inverter.Gruppe();

                    for (int k = 0; k < aCount; k++)
                    {
                        aGroup.Add(ModulFlaechen[(k + aGRCounter)]);
                    }
                    aGRCounter = aGRCounter + aCount;

                    if (aGroup.Count > 0)
                    {
                        aPEintrag.Add(aGroup);
                    }

                }
                // Reset so that the next split starts again at area 0.
                aGRCounter = 0;
                this.Eintraege.Add(aPEintrag);
            }
        }
        /// <summary>
        /// Gruppierung der MPP- Tracker.
        /// </summary>
        private void BildeMppGruppen()
        {
            int i = 0;
            while (i < mAnzModul)
            {
                ModulFlaechen[i] = i;
                ++i;
            }

            // AG1_jAGroup is the running split that the loop below changes across iterations. The
            // all-ones split is added first and without the PruefeMppAnzahl check, so it is
            // present in every mode.
            MppAufteilung AG1_jAGroup = new MppAufteilung(mAnzModul);
            MppAufteilung AnzahlBildenGroup = new MppAufteilung(mAnzModul); // mit nur  Einsen

            AnzahlBildenGroup.Kopieren(AG1_jAGroup);

            this.MppAufteilungen.Add(AnzahlBildenGroup);

            if (Parallelbetrieb == QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb.KeinParallelbetrieb)
                return;
            else if (mAnzModul != 1 && Parallelbetrieb == QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb.KeinParallelbetriebUndAlleMpp)
            {
                // Puts all areas on the first tracker. PruefeMppAnzahl sees the last non-zero
                // count at index 0 and accepts this only when mAnzMPP is 1 or less. With a single
                // area the branch is not taken, and the loop in the else branch does not run
                // either.
                MppAufteilung Gruppe = new MppAufteilung(mAnzModul);
                Gruppe.AlleAufErstes();
                if (Gruppe.PruefeMppAnzahl(mAnzMPP))
                {
                    this.MppAufteilungen.Add(Gruppe);
                }
                return;
            }
            else
            {
                //Berechnen der MPP Zahlen für die Module
                for (int i1 = 2; i1 <= mAnzModul; i1++)
                {
                    // Raising the first count to i1 adds one area, and VerringereLetzten removes
                    // one from the last non-zero count after index 0, so the sum stays mAnzModul.
                    // For 4 areas, [1,1,1,1] becomes [2,1,1,0], then [3,1,0,0] at i1=3 and
                    // [4,0,0,0] at i1=4.
                    AG1_jAGroup[0] = i1;
                    AG1_jAGroup.VerringereLetzten();

                    // A split is accepted only when its last non-zero count is at index mAnzMPP-1
                    // or later; for 3 areas and 3 trackers, [2,1,0] is rejected.
                    if (AG1_jAGroup.PruefeMppAnzahl(mAnzMPP))
                    {
                        // Added as a copy because AG1_jAGroup keeps changing in later iterations.
                        MppAufteilung aG1_jAGroup1 = new MppAufteilung(mAnzModul);
                        aG1_jAGroup1.Kopieren(AG1_jAGroup);
                        this.MppAufteilungen.Add(aG1_jAGroup1);
                    }
                    // Tries more splits with the same first count: each step moves one area from
                    // the last non-zero count to the first count that differs from its left
                    // neighbour. From [2,1,1,0] this gives [2,2,0,0]; the next step raises and
                    // lowers the same index 2, so aC1 equals aC2 and the loop stops.
                    MppAufteilung aGruppe8 = new MppAufteilung(mAnzModul);
                    aGruppe8.Kopieren(AG1_jAGroup);// Kopieren Gruppe;
                    int aC1 = aGruppe8.ErhoeheErstenAbweichenden();
                    int aC2 = aGruppe8.VerringereLetzten();
                    while (aC1 != aC2)
                    {
                        // For 4 areas the collected splits are [1,1,1,1], [2,1,1,0], [2,2,0,0],
                        // [3,1,0,0] and [4,0,0,0], before the tracker check filters them.
                        bool check = aGruppe8.PruefeMppAnzahl(mAnzMPP);
                        if (check)
                        {
                            MppAufteilung aG2_jAGroup = new MppAufteilung(mAnzModul);
                            aG2_jAGroup.Kopieren(aGruppe8);
                            this.MppAufteilungen.Add(aG2_jAGroup);
                        }
                        aC1 = aGruppe8.ErhoeheErstenAbweichenden();
                        aC2 = aGruppe8.VerringereLetzten();
                    }
                }
            }
        }
        #endregion
    }
}
