/*
 * Scores automatically generated PV system variants (AutomaticPvSystem) on two criteria: how close
 * each inverter's sizing factor is to an optimum, and the efficiency loss. The parameterless
 * constructor derives the optimum and the point step sizes from the global Verschaltungsgrenzen.
 * Fill needs the two-argument constructor, because only that one sets VsListe and moduleAreas.
 * Fill writes Punkte into each list entry and then raises MaxPoints.
 */
using System.Collections.Generic;
using QuareTix.Common;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class PunkteAnlagenWr
    {
        /// <summary>
        /// Each weight unit is worth PunkteJeWichtung points, so sizing can give up to 16*3=48
        /// points and efficiency up to 4*3=12, 60 in total.
        /// </summary>
        public const int WichtungGesamtDim = 16;
        public const int WichtungWirkungsgrad = 4;
        private const int PunkteJeWichtung = 3;

        protected List<AutomaticPvSystem> VsListe;
        protected ModuleAreaList moduleAreas;

        private double abstandDim;


        private double abstandWirkungsgrad;

        private double maxDimFaktor;
        private int maxPunkte;
        private double maxWirkungsgrad;

        private double minDimFaktor;
        private double optDimFaktor;
        private double spannBreiteDimFaOptimum;
        private double minWirkungsgrad;




     
        /// <summary>
        /// Example: RelMin 0.9, RelMax 1.1 gives Opt 0.9+0.75*0.2=1.05; AbsMax 1.3 and AbsMin 0.7
        /// give distances 0.25 and 0.35, so the width is 0.35 and AbstandDim is 0.35/48≈0.00729;
        /// efficiency gives 0.1/12≈0.00833.
        /// </summary>
        public PunkteAnlagenWr()
        {
            VerschaltungsGrenzen verschaltungsgrenzen = ModelClass.Instance.InverterData.Verschaltungsgrenzen;


            this.MaxDimFak = verschaltungsgrenzen.AbsMaxDimFaktor.Value;

            this.MinDimFak = verschaltungsgrenzen.AbsMinDimFaktor.Value;
            this.OptDimFak = verschaltungsgrenzen.RelMinDimFaktor.Value + 0.75 * (verschaltungsgrenzen.RelMaxDimFaktor.Value - verschaltungsgrenzen.RelMinDimFaktor.Value);

            var abstandMax = (double) System.Math.Abs((double) (this.OptDimFak - verschaltungsgrenzen.AbsMaxDimFaktor.Value));
            var abstandMin = (double) System.Math.Abs((double) (this.OptDimFak - verschaltungsgrenzen.AbsMinDimFaktor.Value));

            // The larger distance is used, so any factor between the absolute limits scores zero
            // or more.
            this.BreiteDimFakVonOpt = System.Math.Max(abstandMax, abstandMin);

            // A loss of 0.1 scores zero efficiency points; a loss of 0 scores the full 12.
            this.MaxWirkungsgrad = 10.0f/100.0;
            this.MinWirkungsgrad = 0;
            this.AbstandDim = this.BreiteDimFakVonOpt/((double) PunkteAnlagenWr.WichtungGesamtDim*(double) PunkteJeWichtung);
            this.AbstandWirkungsgrad = (MaxWirkungsgrad - MinWirkungsgrad)/
                                       ((double) PunkteAnlagenWr.WichtungWirkungsgrad*(double) PunkteJeWichtung);
        }

        public PunkteAnlagenWr(List<AutomaticPvSystem> aVsListe, ModuleAreaList areaList):this()
        {
   
            VsListe = aVsListe;
            moduleAreas = areaList;
        }


        public double AbstandDim
        {
            get { return this.abstandDim; }
            set { this.abstandDim = value; }
        }

        public double AbstandWirkungsgrad
        {
            get { return this.abstandWirkungsgrad; }
            set { this.abstandWirkungsgrad = value; }
        }

       
        public double MaxDimFak
        {
            get { return this.maxDimFaktor; }
            set { this.maxDimFaktor = value; }
        }

        public int MaxPoints
        {
            get { return this.maxPunkte; }
            set { this.maxPunkte = value; }
        }

        public double MaxWirkungsgrad
        {
            get { return this.maxWirkungsgrad; }
            set { this.maxWirkungsgrad = value; }
        }

        public double MinDimFak
        {
            get { return this.minDimFaktor; }
            set { this.minDimFaktor = value; }
        }

        public double OptDimFak
        {
            get { return this.optDimFaktor; }
            set { this.optDimFaktor = value; }
        }

        /// <summary>
        /// absolut 
        /// </summary>
        public double BreiteDimFakVonOpt
        {
            get { return this.spannBreiteDimFaOptimum; }
            set { this.spannBreiteDimFaOptimum = value; }
        }


        public string ProzentOptDimFak
        {
            get
            {
                return (this.OptDimFak*100.0).Round(1) + " %";
            }
        }

        /// <summary>
        /// Wirkungsgradgrenze gleich  Verlustgrenze
        /// </summary>
        public double MinWirkungsgrad
        {
            get { return this.minWirkungsgrad; }
            set { this.minWirkungsgrad = value; }
        }



        #region Methods

        /// <summary>
        /// MaxPoints is added to and never reset, so calling Fill twice doubles it.
        /// </summary>
        public virtual void Fill()
        {
            this.VsListe.ForEach(a => a.Punkte = this.VSPunkte(a));
            this.BerechneMaxPunkte();
        }

        /// <summary>
        /// Averages ProzentDimFaktor over the inverters, weighted by Haeufigkeit times Modulanzahl
        /// and divided by the system's Modulanzahl. Returns -1 when AbstandDim is zero; a system
        /// with zero modules yields NaN or infinity from the double division.
        /// </summary>
        public double ProzentDimFak(PvSystem anVsSystem, bool withPoints)
        {
            if (this.AbstandDim == 0) return -1; 

            double wert = 0;
            foreach (WrObj invObj in anVsSystem)
            {
                wert += this.ProzentDimFaktor(invObj, withPoints) * invObj.Haeufigkeit * invObj.Modulanzahl;
            }
            return wert / anVsSystem.Modulanzahl;
        }

        private double ProzentDimFaktor(WrObj objekt, bool withPoints)
        {
            var dimFaktor = new ValidationWr(objekt, moduleAreas.AreaList(objekt.ConnectedModulAreaIDs)).Dimensionierungsfaktor;
            var abstand = withPoints ? AbstandDim : BreiteDimFakVonOpt;

            // Example: width 0.35, optimum 1.05, factor 1.0 gives 0.30; that is ≈41.1 points with
            // withPoints and 0.857 without. Factors beyond the width from the optimum go negative.
            var dimFak = (BreiteDimFakVonOpt - System.Math.Abs(OptDimFak - dimFaktor)) / abstand;
            
            return dimFak; 
        }

        public double ProzentWirkungsgradverlust(double wirkungsgrad)
        {
            if (AbstandWirkungsgrad == 0d) return -1; 

            // Example: a loss of 0.02 gives (0.1-0.02)/0.1=0.8.
            return (MaxWirkungsgrad - wirkungsgrad) * 1d / MaxWirkungsgrad;
        }

        /// <summary>
        /// Each part is rounded up separately. Example: 41.1 becomes 42, and a loss of 0.02 gives
        /// 0.08/0.00833=9.6, which becomes 10, for 52 in all.
        /// </summary>
        private int VSPunkte(AutomaticPvSystem vsObj)
        {
            int vsPunkte = 0;
            if (this.AbstandDim != 0)
            {
                vsPunkte += System.Convert.ToInt32(System.Math.Ceiling(this.ProzentDimFak(vsObj, true)));
            }

            if (this.AbstandWirkungsgrad != 0)
            {
                vsPunkte += System.Convert.ToInt32(System.Math.Ceiling((this.MaxWirkungsgrad - vsObj.Wirkungsgradverlust)/this.AbstandWirkungsgrad)) ;
            }

            return vsPunkte;
        }

        /// <summary>
        /// Adds only the parts whose step is non-zero, the same parts VSPunkte scores.
        /// </summary>
        private void BerechneMaxPunkte()
        {
            if (this.AbstandDim != 0d)
            {
                this.MaxPoints = this.MaxPoints + PunkteJeWichtung * PunkteAnlagenWr.WichtungGesamtDim;
            }
            if (this.AbstandWirkungsgrad != 0d)
            {
                this.MaxPoints = this.MaxPoints + PunkteJeWichtung * WichtungWirkungsgrad;
            }
        }

        #endregion
    }
}
