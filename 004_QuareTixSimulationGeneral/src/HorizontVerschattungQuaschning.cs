/*
 * Reduces irradiance on a tilted window for horizon shading. Initialise builds a list of horizon
 * points from the two parallel angle arrays and gives each a hoehenWinkelR from the window tilt
 * and orientation. It then integrates the shaded sky area between neighbouring points and divides
 * the sum by a tilt-dependent sky area to get one mean shading fraction. Each step,
 * SimulateTimeStep uses that list and fraction: it drops the anisotropic part when the sun is
 * below the matching point's angle and scales the isotropic part by the fraction.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;



namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Horizontverschattung nach dem Verfahren von Quaschning
    /// </summary>
    public class HorizontVerschattungQuaschning : Component
    {
        /// <summary>
        /// Share of isotropic irradiance lost to the horizon, set once in Initialise and applied
        /// unchanged every step.
        /// </summary>
        private double _mittlereFensterVerschattung;

        /// <summary>
        /// Stützteilungspunkt für Component
        /// </summary>
        class HorizontPunktQuaschning
        {
            /// <summary>
            /// Azimuth and horizon elevation come from the parameter arrays; hoehenWinkelR is set
            /// by BerechnungHoehenwinkelQuaschning.
            /// </summary>
            public double azimutWinkelO;
            public double hoehenwinkelO;
            public double hoehenWinkelR;

            public double verschattungsQuerschnittsflaeche;

            /// <summary>
            /// The sun counts as blocked below the larger of the horizon elevation and
            /// hoehenWinkelR.
            /// </summary>
            [MethodImpl(MethodImplOptions.NoInlining)]
            public double WinkelMax()
            {
                return System.Math.Max(hoehenwinkelO, hoehenWinkelR);
            }

        }
        
        
        /// <summary>
        /// Kept in HorizontWinkel order; both the pairing in Initialise and the lookup in
        /// SimulateTimeStep depend on it.
        /// </summary>
        private List<HorizontPunktQuaschning> _listHorizontPunkte;

        /// <summary>
        /// Standorasuführungswinkel der Solaranlage für die Berechnung der Verschattung.
        /// </summary>
        public Parameter<double> festerAufstellWinkel;

        /// <summary>
        /// Winkel für die Ausrichtung der Anlage
        /// </summary>
        public Parameter<double> festerAusrichtungsWinkel;

        /// <summary>
        /// Horizontwinkel  des Punktgitters 
        /// </summary>
        public ParameterArray<double> HoehenWinkel;

        /// <summary>
        /// Horizontszahl des Punktgitters 
        /// </summary>
        public ParameterArray<double> HorizontWinkel;

        /// <summary>
        /// Azimutwinkel der Sonne
        /// </summary>
        public Port<double> azimutSonneIn;

        /// <summary>
        /// Anisotrope Sonneneinstrahlung die an die Fenster angetragen wird
        /// </summary>
        public AveragePort einstrahlungAnisotropIn;

        /// <summary>
        /// Anisotrope Einstralung nachdem die Verschattung angetragen wurde.
        /// </summary>
        public AveragePort einstrahlungAnisotropOut;



        /// <summary>
        /// Brutto einstrahlung (Kann für die Berechnung an die mittlere Solarenergie benutzt werden)
        /// </summary>
        public AveragePort einstrahlungBruttoOut;

        /// <summary>
        /// Isotrope Sonneneinstrahlung
        /// </summary>
        public AveragePort einstrahlungIsotropIn;

        /// <summary>
        /// Reduzierte nutzbare isotrope Einstrahlung durch das Verschatten der Fenster
        /// </summary>
        public AveragePort einstrahlungIsotropOut;

        /// <summary>
        /// Hoehenwinkel der Sonne
        /// </summary>
        public Port<double> hoehenWinkelSonneIn;

        /// <summary>
        /// Brutto Einstrahlungsenergie
        /// </summary>
        public SumPort strahlungsEnergieBruttoOut;

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            if (!azimutSonneIn.NewValueAvailable || !hoehenWinkelSonneIn.NewValueAvailable ||
                !einstrahlungAnisotropIn.NewValueAvailable
                || !einstrahlungIsotropIn.NewValueAvailable)
                return SimulationStatus.Invalid;


            // Last takes the final point in list order whose azimuth is below the sun's, which is
            // the nearest lower one only for ascending azimuths; if no point is below, it throws
            // InvalidOperationException.
            var horizontPunkt = _listHorizontPunkte.Last(h => h.azimutWinkelO < azimutSonneIn.NewValue);

            // direktSonne is true when the sun is under WinkelMax of that point, and in that case
            // the anisotropic output is 0.
            bool direktSonne = horizontPunkt.WinkelMax() > hoehenWinkelSonneIn.NewValue;

            var anisotrop = einstrahlungAnisotropIn.NewValue;
            einstrahlungAnisotropOut.NewValue = direktSonne ? 0 : anisotrop;
            // Applied regardless of the sun's position: a fraction of 0.1 turns 200 into 180.
            einstrahlungIsotropOut.NewValue = (1 - _mittlereFensterVerschattung)*einstrahlungIsotropIn.NewValue;
            

            double strahlung = einstrahlungAnisotropOut.NewValue + einstrahlungIsotropOut.NewValue;
            einstrahlungBruttoOut.NewValue = strahlung;
            // Brutto is the anisotropic plus the isotropic output after shading, and the energy is
            // that sum times info.StepSize.
            strahlungsEnergieBruttoOut.NewValue = strahlung*info.StepSize;

            return SimulationStatus.Valid;
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        public HorizontVerschattungQuaschning(string name, SimulationInfo info) : base(name, info)
        {
            HorizontWinkel = new ParameterArray<double>(this, "HorizontWinkel", AngleContext.Instance);
            HoehenWinkel = new ParameterArray<double>(this, "HoehenWinkel", AngleContext.Instance);
            festerAusrichtungsWinkel = new Parameter<double>(this, "FensterAusrichtungsWinkelRad", AngleContext.Instance);
            festerAufstellWinkel = new Parameter<double>(this, "FensterAufstellwinkelRad", AngleContext.Instance);

            azimutSonneIn = new Port<double>(this, "AzimutSonneRad", info, AngleContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn = new Port<double>(this, "HoehenwinkelSonneRad", info, AngleContext.Instance, PortClassification.Input);

            einstrahlungIsotropIn = new AveragePort(this, "EinstrahlungIsotropIn", info, RadiationContext.Instance, PortClassification.Input);
            einstrahlungAnisotropIn = new AveragePort(this, "EinstrahlungAnisotropIn", info, RadiationContext.Instance, PortClassification.Input);

            einstrahlungIsotropOut= new AveragePort(this, "EinstrahlungIsotropOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungAnisotropOut = new AveragePort(this, "EinstrahlungAnisotropOut", info, RadiationContext.Instance, PortClassification.Output);
            einstrahlungBruttoOut = new AveragePort(this, "EinstrahlungBruttoOut", info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieBruttoOut = new SumPort(this, "StrahlungsEnergieBrutto", info, RadiationEnergyContext.Instance, PortClassification.Output);
            
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // Anlegen der Horizontpunkte
            _listHorizontPunkte = new List<HorizontPunktQuaschning>(360);


            // HoehenWinkel is read with the same index, so it needs at least as many entries as
            // HorizontWinkel.
            for (int i = 0; i < HorizontWinkel.Value.Length; i++)
            {
                _listHorizontPunkte.Add(new HorizontPunktQuaschning()
                 {
                     azimutWinkelO = HorizontWinkel.Value[i],
                     hoehenwinkelO = HoehenWinkel.Value[i]
                 });
            }

            //berechnung der höhenwinkelr
            foreach (HorizontPunktQuaschning punkt in _listHorizontPunkte)
            {
                // This must finish for all points first, because the next loop reads hoehenWinkelR
                // of both the current and the following point.
                BerechnungHoehenwinkelQuaschning(punkt);
            }

            //Iteration durch die Horizontpunkte
            int i1 = 1;
            foreach (HorizontPunktQuaschning punkt1 in _listHorizontPunkte)
            {
                HorizontPunktQuaschning punkt2;
                // The last point pairs with a synthetic one a degree further on that carries the
                // first point's elevation, so the closing segment spans one degree; its
                // hoehenWinkelR is never computed and stays 0.
                if (i1 < HorizontWinkel.Value.Length)
                {
                    punkt2 = _listHorizontPunkte[i1];
                }
                else
                {
                    punkt2 = new HorizontPunktQuaschning()
                    {
                        azimutWinkelO = punkt1.azimutWinkelO + System.Math.PI/180,
                        hoehenwinkelO = _listHorizontPunkte[0].hoehenwinkelO
                    };
                }
                //Berchnung der Querschnittsflächen

                punkt1.verschattungsQuerschnittsflaeche = Querschnittsflaeche(punkt1.azimutWinkelO,
                                                                              punkt2.azimutWinkelO,
                                                                              punkt1.hoehenwinkelO,
                                                                              punkt2.hoehenwinkelO);
                
                // Where the window plane's angle is positive at either end, the area below
                // hoehenWinkelR is taken off; a negative remainder is clamped to 0 next.
                if (punkt1.verschattungsQuerschnittsflaeche > 0 && (punkt1.hoehenWinkelR > 0 || punkt2.hoehenWinkelR > 0))
                {
                    punkt1.verschattungsQuerschnittsflaeche -= Querschnittsflaeche(punkt1.azimutWinkelO, punkt2.azimutWinkelO,
                                                                                  punkt1.hoehenWinkelR,
                                                                                  punkt2.hoehenWinkelR);
                }

                if (punkt1.verschattungsQuerschnittsflaeche < 0)
                    punkt1.verschattungsQuerschnittsflaeche = 0;

                i1++;
            }

            // The divisor is pi for a flat window and pi/2 for a vertical one, so a sum of 0.157
            // on a vertical window gives about 0.1.
            double querschnittsFlaecheGesamt = _listHorizontPunkte.Sum(h => h.verschattungsQuerschnittsflaeche);
            _mittlereFensterVerschattung = querschnittsFlaecheGesamt /
                                          (System.Math.PI/2*(1 + System.Math.Cos(festerAufstellWinkel.Value)));

        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        void BerechnungHoehenwinkelQuaschning(HorizontPunktQuaschning horizontPunkt)
        {
            // At a tilt of 30 degrees and a point azimuth equal to the orientation, cos(pi) is -1
            // and hoehenWinkelR is about -30 degrees.
            if (festerAufstellWinkel.Value < System.Math.PI/2)
            {
                double test = System.Math.Tan(festerAufstellWinkel.Value)*
                              System.Math.Cos(horizontPunkt.azimutWinkelO - festerAusrichtungsWinkel.Value + System.Math.PI);

                horizontPunkt.hoehenWinkelR = System.Math.Atan(test);
            }
            else
            {
                // From pi/2 upward tan is not used, and only the sign of the cosine decides
                // between plus and minus pi/2; a cosine of exactly 0 gives -pi/2.
                if (System.Math.Cos(horizontPunkt.azimutWinkelO - festerAusrichtungsWinkel.Value + System.Math.PI) > 0)
                {
                    horizontPunkt.hoehenWinkelR = System.Math.PI/2;
                }
                else
                {
                    horizontPunkt.hoehenWinkelR = -System.Math.PI/2;
                }
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        double Querschnittsflaeche(double azimutO, double azimutR, double hoehenO, double hoehenR)
        {
              // Equal elevations use the limit of the general formula, which tends to sin²(h) and
              // would divide by zero here; a one-degree step (0.01745) at 30 degrees gives about
              // 0.00218.
              if (hoehenR == hoehenO)
                return 0.5*(azimutR - azimutO)*System.Math.Pow(System.Math.Sin(hoehenR), 2);
              else
                return 0.5*(azimutR - azimutO)*(0.5 + 0.25*(System.Math.Sin(2*hoehenR) - System.Math.Sin(2*hoehenO))/(hoehenO - hoehenR));
        }
    }
}
