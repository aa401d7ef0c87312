/*
 * Scores each automatically generated wiring proposal and sets the highest reachable score. The
 * constructor derives ranges and step sizes from the proposal list. Fill then writes each
 * proposal's points through Bewertung and computes MaxPoints. Points grow with fewer inverter
 * types, fewer entries, fewer inverters, smaller DiffTeilDim and lower Wirkungsgradverlust. Each
 * step-based criterion is skipped, in both score and maximum, when its step size is zero.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Inverter
{
    public class PunkteVS : PunkteAnlagenWr
    {
        public const int MaxAnzahlWr = 3;

        private const int PunkteEinTyp = 3;

        private const int PunkteZweiTypen = 2;

        private const int PunkteMehrereTypen = 1;

        private const int GewichtAnzahlWrTypen = 16;

        private const int GewichtAnzahlWr = 32;

        private const int GewichtAnzahlModultypen = 16;

        private const int GewichtDimFak = 16;

        public PunkteVS(List<AutomaticPvSystem> aVsListe, PvField.ModuleAreaList areaList)
        {
            VsListe = aVsListe;
            moduleAreas = areaList;
            MinAnzahlWR = 1;
            // Max throws on an empty list, so aVsListe must hold at least one proposal. The upper
            // bound is never below 10.
            MaxAnzahlWR = Math.Max(10, VsListe.Max(zei => zei.GesAnzahlAutomatic));
            MaxTeilDim = MaxDimFak - MinDimFak;
            MinTeilDim = 0;
            // Splits the inverter-count range into 96 steps. With MaxAnzahlWR 10 and MinAnzahlWR
            // 1, a step is 9/96 = 0.09375.
            AbstandWr = (MaxAnzahlWR - MinAnzahlWR * 1.0) / 96;
            // Uses 48 steps over the partial-dimension range, matching the 48 points added for it
            // in berechneAnzahlPunkte.
            AbstandTeilDim = (MaxTeilDim - MinTeilDim) / 48;
        }

        public double AbstandTeilDim
        { get; set; }

        public double AbstandWr
        { get; set; }

        public int MaxAnzahlWR
        { get; set; }

        public int MaxPunkte
        { get; set; }

        public double MaxTeilDim
        { get; set; }

        public int MinAnzahlWR
        { get; set; }

        public int MinPunkte
        { get; set; }

        public double MinTeilDim
        { get; set; }

        public override void Fill()
        {
            VsListe.ForEach(a => a.Punkte = Bewertung(a));
            this.berechneAnzahlPunkte();
        }

        /// <summary>
        /// Linear in the count: 1 gives 1.0, 2 gives 0.5, 3 gives 0, and larger counts go negative.
        /// </summary>
        public double ProzentAnzahlVerschaltungen(int anzahlVs)
        {
            return (3 - anzahlVs) * 1.0 / 2;
        }

        /// <summary>
        /// Returns -1 when the step is zero. Otherwise the result is 1.0 at MinAnzahlWR and 0 at
        /// MaxAnzahlWR.
        /// </summary>
        public double ProzentAnzahlWR(int anzahlWR)
        {
            if (AbstandWr == 0)
            {
                return -1;
            }
            return ((MaxAnzahlWR - anzahlWR) * 1.0) / (((MaxAnzahlWR) - MinAnzahlWR) * 1.0);
        }

        public double ProzentAnzahlWRTyp(int anzahlWRTyp)
        {
            return (3 - anzahlWRTyp) * 1.0 / 2;
        }

        /// <summary>
        /// Returns -1 when the step is zero. Otherwise the result is 1.0 at MinTeilDim (0) and 0 at
        /// MaxTeilDim.
        /// </summary>
        public double ProzentTeilDim(double teilDim)
        {
            if (AbstandTeilDim == 0)
            {
                return -1;
            }
            return (MaxTeilDim - teilDim) * 1.0 / ((MaxTeilDim - MinTeilDim));
        }

        private int Bewertung(AutomaticPvSystem a)
        {
            // Each getIndex result is 1 to 3, so these two terms give at most 3*16 + 3*16 = 96.
            var punkteHoch = getIndex(a.AnzahlWrTypen) * GewichtAnzahlWrTypen +
                             getIndex(a.Count) * GewichtAnzahlModultypen;

            if (AbstandWr != 0)
            {
                // With the step above, a proposal with 4 inverters earns ceil((10 - 4) / 0.09375)
                // = 64 points.
                punkteHoch += Convert.ToInt32(Math.Ceiling((MaxAnzahlWR - (a.GesAnzahlAutomatic)) / AbstandWr));
            }
            if (AbstandDim != 0)
            {
                punkteHoch += Convert.ToInt32(Math.Ceiling(ProzentDimFak(a, true)));
            }
            if (AbstandTeilDim != 0)
            {
                punkteHoch += Convert.ToInt32(Math.Ceiling((MaxTeilDim - a.DiffTeilDim) / AbstandTeilDim));
            }
            if (AbstandWirkungsgrad != 0)
            {
                punkteHoch += Convert.ToInt32(Math.Ceiling((MaxWirkungsgrad - a.Wirkungsgradverlust) / AbstandWirkungsgrad));
            }
            return punkteHoch;
        }

        /// <summary>
        /// Maps 1 to 3 and 2 to 2; anything else, including 0 or negative values, maps to 1.
        /// </summary>
        private int getIndex(int a)
        {
            switch (a)
            {
                case 1:
                    return 3;
                case 2:
                    return 2;
                default:
                    return 1;
            }
        }

        private void berechneAnzahlPunkte()
        {
            // Uses the constant 3 as the top getIndex value, so this matches the 96 reachable from
            // the two weighted terms in Bewertung.
            MaxPoints = GewichtAnzahlWrTypen * MaxAnzahlWr +
                GewichtAnzahlModultypen * MaxAnzahlWr;
            // Each added maximum mirrors a criterion that Bewertung scores under the same non-zero
            // step condition.
            if (AbstandWr != 0)
            {
                MaxPoints += 96;
            }
            if (AbstandDim != 0)
            {
                MaxPoints += 48;
            }
            if (AbstandTeilDim != 0)
            {
                MaxPoints += 48;
            }
            if (AbstandWirkungsgrad != 0)
            {
                MaxPoints += 12;
            }
        }
    }
}
