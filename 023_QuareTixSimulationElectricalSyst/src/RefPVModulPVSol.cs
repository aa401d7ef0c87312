/*
 * Models a reference PV module as a current-voltage curve. Initialise sets up the thermal model,
 * then the electric parameters, and then creates the coefficient store. The electric parameters
 * come from the TL values, or from STC-derived standard parameters when U0_TL is not positive.
 * Each Simulate call recomputes the curve's key points (U0, I0, Umpp, Impp) from Modul's
 * irradiance and temperature, fits the coefficients that GetI evaluates, and samples them into the
 * current-to-voltage table that GetU reads. State is shared through Modul and the single
 * Koeffizienten object, so Initialise must come before Simulate, and Simulate before GetI and
 * GetU.
 */
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using System.Collections.Concurrent;

namespace QuareTix.SimulationElectricalSystems {
    public class RefPVModulPVSol : SubComponent, IRefModul {
        public Parameter<double> GTL;
        public Parameter<double> I0TL;
        public Parameter<double> U0TL;
        public Parameter<double> UmppTL;
        public Parameter<double> ImppTL;
        public Parameter<int> Einbau;
        public RefPVModul Modul { get; set; }
        /// <summary>
        /// Holds one fitted curve. rho, bv, mv and kv are fitted over the 0 to Umpp span, and bn,
        /// mn and kn over the Umpp to U0 span. It also keeps the support points last sampled from
        /// it.
        /// </summary>
        public class Fitkoeffizienten {
            internal double bv;
            internal double mv;
            internal double kv;
            internal double bn;
            internal double mn;
            internal double kn;
            internal double rho;
            internal double reserve1;
            internal double reserve2;
            internal double reserve3;
            internal double reserve4;
            internal double reserve5;
            internal double[] spannungen;
            internal double[] stroeme;
        }
        /// <summary>
        /// Set during InitialiseElectric and read on every BerechneKennlinienPunkte call; these TL
        /// currents carry the same Herstellerabweichung correction as Modul's STC currents.
        /// </summary>
        internal double IscTLKorrigiert;
        internal double ImppTLKorrigiert;
        internal double bI0;
        internal double mI0;
        internal double mI0TL;
        internal double bVImppI0;
        internal double mVImppI0;
        internal double g0;
        internal double[] ffWerte;
        internal double reserveWert1;
        internal double reserveWert2;
        internal double reserveWert3;
        private Fitkoeffizienten Koeffizienten { get; set; }
        public LinearInterpolation UvonIKennlinie { get; set; }
        public LinearInterpolation UvonIKennlinieDiffus { get; set; }
        public ConcurrentDictionary<string, LinearInterpolation> SchonGerechneteUvonIKennlinie { get; set; }
        /// <summary>
        /// Split in two equal halves: the first 10 points run from U0 down to Umpp, the last 10
        /// from 0.9·Umpp down to 0.
        /// </summary>
        private int anzahlStuetzstellen = 20;
        public RefPVModulPVSol(Component parent, string name) : base(parent, name) {
            TypesOfComponentThatUseThisClass.Add(typeof(PVGenerator));
            GTL = new Parameter<double>(this, "G_TL", RadiationContext.Instance);
            I0TL = new Parameter<double>(this, "I0_TL", CurrentContext.Instance);
            U0TL = new Parameter<double>(this, "U0_TL", VoltageContext.Instance);
            UmppTL = new Parameter<double>(this, "Umpp_TL", VoltageContext.Instance);
            ImppTL = new Parameter<double>(this, "Impp_TL", CurrentContext.Instance);
            Einbau = new Parameter<int>(this, "Montageart", IndikatorNumber.Instance);
            // Modul is built with the same parent and name and holds the key points, irradiance
            // and temperature that every method here reads or writes.
            Modul = new RefPVModul(parent, this, name);
        }
        private void BerechneStandardParameter() {
            int zellTyp = Modul.CellTypeID.Value;
            PVSolModel.CalcutateStandardParameters(Modul.U0STC.Value, Modul.I0STC.Value, Modul.UmppSTC.Value, Modul.ImppSTC.Value, zellTyp);
        }
        public void Initialise(SimulationInfo info) {
            InitialiseThermics(info);
            InitialiseElectric();
            // Created last; Simulate and GetI dereference it, so calling them before Initialise
            // throws, and every Initialise drops the previously fitted values.
            Koeffizienten = new Fitkoeffizienten();
        }
        public void InitialiseElectric() {
            Modul.InitialiseParameterArrays();
            // A non-positive U0_TL is taken as the switch to fall back to standard parameters
            // derived from the STC values.
            Modul.KennlinieAusSTC = U0TL.Value <= 0.0;
            if (Modul.KennlinieAusSTC) {
                BerechneStandardParameter();
            } else {
                PVSolModel.ModelParameter.UocTL = U0TL.Value;
                PVSolModel.ModelParameter.IscTL = I0TL.Value;
                PVSolModel.ModelParameter.UmppTL = UmppTL.Value;
                PVSolModel.ModelParameter.ImppTL = ImppTL.Value;
            }
            // Only currents are corrected by Herstellerabweichung; voltages are used as given.
            // This runs after the branch above because the TL currents are read back from
            // PVSolModel.ModelParameter.
            Modul.I0STCKorrigiert = Modul.KorrigiereUmHerstellerabweichung(Modul.I0STC.Value, Modul.Herstellerabweichung.Value);
            Modul.ImppSTCKorrigiert = Modul.KorrigiereUmHerstellerabweichung(Modul.ImppSTC.Value, Modul.Herstellerabweichung.Value);
            IscTLKorrigiert = Modul.KorrigiereUmHerstellerabweichung(PVSolModel.ModelParameter.IscTL, Modul.Herstellerabweichung.Value);
            ImppTLKorrigiert = Modul.KorrigiereUmHerstellerabweichung(PVSolModel.ModelParameter.ImppTL, Modul.Herstellerabweichung.Value);
            // Both helpers read the corrected currents computed just above, so they must come
            // after the four corrections.
            InitialisiereStromParameter(Modul);
            InitialisiereFuellFaktoren(Modul);
            Modul.PmppSTC = Modul.ImppSTC.Value * Modul.UmppSTC.Value;
        }
        public void InitialiseThermics(SimulationInfo info) {
            // Einbau picks the thermal model's modultyp, which is set before Init runs.
            Modul.modulThermie = new ModulThermieKlassisch(info) { modultyp = Einbau.Value };
            Modul.modulThermie.Init();
        }
        public void Simulate(bool withDiffuse) {
            SchonGerechneteUvonIKennlinie = new ConcurrentDictionary<string, LinearInterpolation>();
            BerechneKennlinienPunkte(Modul, false);
            BerechneFitkoeffizienten(Modul, Koeffizienten);
            UvonIKennlinie = ErzeugeUvonIKennlinie(Modul, Koeffizienten);
            if (Modul.Umpp != 0.0 && Modul.Impp != 0.0) {
                // Example: dEta_dT = -0.004 and mTmodul = 323.15 give -(-0.004)·25 = 0.1, while
                // mTmodul = 298.15 gives no loss. A curve with Umpp or Impp of zero also gets no
                // loss.
                double etaVerlust = -Modul.dEta_dT.Value * (Modul.mTmodul.Value - 298.15);
                Modul.EtaTemperaturverlust = etaVerlust;
            } else {
                Modul.EtaTemperaturverlust = 0.0;
            }
            if (withDiffuse) {
                // The diffuse curve reuses the same code by swapping the irradiance for a moment;
                // it is restored afterwards so the direct value holds again after the call. The
                // direct curve's points and coefficients are then computed again.
                double einstrahlung = Modul.Einstrahlung;
                Modul.Einstrahlung = Modul.DiffusEinstrahlung;
                BerechneKennlinienPunkte(Modul, false);
                BerechneFitkoeffizienten(Modul, Koeffizienten);
                UvonIKennlinieDiffus = ErzeugeUvonIKennlinie(Modul, Koeffizienten);
                Modul.Einstrahlung = einstrahlung;
                BerechneKennlinienPunkte(Modul, false);
                BerechneFitkoeffizienten(Modul, Koeffizienten);
            }
        }
        /// <summary>
        /// The U0 and Umpp passed here come from modul, not from the coefficients, so they must be
        /// the points the coefficients were last fitted on.
        /// </summary>
        private double BerechneIvonU(double spannung, RefPVModul modul, Fitkoeffizienten koeffizienten) {
            return PVSolModel.GetIvonU(koeffizienten.bv, koeffizienten.mv, koeffizienten.kv, koeffizienten.bn, koeffizienten.mn, koeffizienten.kn, koeffizienten.rho, modul.U0, modul.Umpp, spannung);
        }
        public double GetI(double u) {
            // Uses the shared Koeffizienten, which after a diffuse Simulate hold the direct
            // curve's fit again.
            return BerechneIvonU(u, Modul, Koeffizienten);
        }
        private double BerechneUvonI(double strom) {
            // The table is looked up by current and is always the direct curve, not the diffuse
            // one.
            return UvonIKennlinie.GetLinearY(strom);
        }
        public double GetU(double i) {
            return BerechneUvonI(i);
        }
        private void InitialisiereStromParameter(RefPVModul modul) {
            // Order matters here: bI0 needs mI0, and bVImppI0 needs mVImppI0.
            mI0 = PVSolModel.GetMI0(modul.I0STCKorrigiert, IscTLKorrigiert, GTL.Value);
            bI0 = PVSolModel.GetBI0(modul.I0STCKorrigiert, mI0);
            mI0TL = PVSolModel.GetMI0TL(IscTLKorrigiert, GTL.Value);
            double vImppI0STC = PVSolModel.GetVImppI0STC(modul.ImppSTCKorrigiert, modul.I0STCKorrigiert);
            mVImppI0 = PVSolModel.GetMvImppI0(vImppI0STC, PVSolModel.GetVImppI0TL(ImppTLKorrigiert, IscTLKorrigiert), GTL.Value);
            bVImppI0 = PVSolModel.GetBvImppI0(vImppI0STC, mVImppI0);
            g0 = PVSolModel.GetG0(modul.U0STC.Value, PVSolModel.ModelParameter.UocTL, GTL.Value);
        }
        private void InitialisiereFuellFaktoren(RefPVModul modul) {
            ffWerte = PVSolModel.GetFFValues(PVSolModel.GetFFSTC(modul.U0STC.Value, modul.UmppSTC.Value, modul.I0STCKorrigiert, modul.ImppSTCKorrigiert), PVSolModel.GetFFTL(PVSolModel.ModelParameter.UocTL, PVSolModel.ModelParameter.UmppTL, IscTLKorrigiert, ImppTLKorrigiert), GTL.Value);
        }
        private double BerechneKennlinienPunkte(RefPVModul modul, bool ohneTemperatur) {
            // Passing true for ohneTemperatur zeroes all three temperature terms; every call shown
            // passes false.
            double dU0 = ohneTemperatur ? 0.0 : PVSolModel.GetDU0(modul.dU_dT.Value, modul.mTmodul.Value);
            double dI0 = ohneTemperatur ? 0.0 : PVSolModel.GetDI0(modul.dI_dT.Value, modul.mTmodul.Value);
            double dEta = ohneTemperatur ? 0.0 : modul.dEta_dT.Value;
            double sqrtFEta = PVSolModel.GetSqrtFEta(PVSolModel.GetFEta(modul.U0STC.Value, modul.I0STCKorrigiert, dU0, dI0, dEta, modul.mTmodul.Value));
            modul.FuellFaktor = PVSolModel.GetFF(modul.Einstrahlung, ffWerte);
            // The key points are recomputed only when CheckAmAnfang returns true. Otherwise U0,
            // Umpp, I0 and Impp keep whatever it left in them through the ref arguments.
            if (PVSolModel.CheckAmAnfang(ref modul.U0, ref modul.Umpp, ref modul.I0, ref modul.Impp, modul.U0STC.Value, modul.Einstrahlung, g0, modul.FuellFaktor, dU0)) {
                modul.U0 = PVSolModel.GetU0(modul.U0STC.Value, g0, dU0, modul.Einstrahlung);
                modul.I0 = PVSolModel.GetI0(mI0, bI0, GTL.Value, dI0, modul.Einstrahlung);
                double vImppI0 = PVSolModel.GetVImppI0(bVImppI0, mVImppI0, GTL.Value, modul.Einstrahlung, IscTLKorrigiert, ImppTLKorrigiert, sqrtFEta);
                double vUmppU0 = PVSolModel.GetVUmppU0(modul.FuellFaktor, vImppI0, sqrtFEta);
                // Both ratios may be changed here before Impp and Umpp are derived from them.
                PVSolModel.AdjustVImppI0VUmppU0(ref vImppI0, ref vUmppU0, sqrtFEta);
                modul.Impp = PVSolModel.GetImpp(modul.I0, vImppI0, sqrtFEta);
                modul.Umpp = PVSolModel.GetUmpp(modul.U0, vUmppU0, sqrtFEta);
                PVSolModel.CheckKennlinieZumSchluss(ref modul.U0, ref modul.Umpp, ref modul.I0, ref modul.Impp);
            }
            // The callers shown ignore this return value; the results live in modul.
            return modul.Umpp;
        }
        private void BerechneFitkoeffizienten(RefPVModul modul, Fitkoeffizienten koeffizienten) {
            // A curve needs positive U0 and I0 and an MPP beyond half of both. Example: U0 = 40
            // with Umpp = 18 fails, because 18 <= 20.
            bool ungueltig = modul.U0 <= 0.0 || modul.I0 <= 0.0 || modul.Impp <= (modul.I0 / 2.0) || modul.Umpp <= (modul.U0 / 2.0);
            if (!ungueltig) {
                koeffizienten.rho = PVSolModel.GetRho(modul.I0, modul.Impp, modul.Umpp);
                double rhoUmpp = koeffizienten.rho * modul.Umpp;
                double rhoDeltaU = koeffizienten.rho * (modul.U0 - modul.Umpp);
                koeffizienten.kv = PVSolModel.GetKv(modul.I0, modul.Impp, modul.Umpp, rhoUmpp);
                double expKvUmpp = PVSolModel.GetExpKvUmpp(koeffizienten.kv, modul.Umpp);
                koeffizienten.mv = PVSolModel.GetMv(modul.I0, modul.Impp, expKvUmpp, rhoUmpp);
                koeffizienten.bv = PVSolModel.GetBv(modul.I0, modul.Impp, expKvUmpp, rhoUmpp);
                koeffizienten.kn = PVSolModel.GetKn(modul.U0, modul.Umpp);
                koeffizienten.mn = PVSolModel.GetMn(modul.U0, modul.Umpp, modul.Impp, rhoDeltaU, koeffizienten.kn);
                koeffizienten.bn = PVSolModel.GetBn(modul.U0, modul.Umpp, modul.Impp, rhoDeltaU, koeffizienten.kn);
            }
            // Only mn is checked for NaN or infinity. In that case, or for an invalid curve,
            // slopes and offsets are zeroed, kv and kn set to 1 and rho to 0.
            if (ungueltig || double.IsNaN(koeffizienten.mn) || double.IsInfinity(koeffizienten.mn)) {
                koeffizienten.bv = 0.0;
                koeffizienten.mv = 0.0;
                koeffizienten.kv = 1.0;
                koeffizienten.bn = 0.0;
                koeffizienten.mn = 0.0;
                koeffizienten.kn = 1.0;
                koeffizienten.rho = 0.0;
            }
        }
        private LinearInterpolation ErzeugeUvonIKennlinie(RefPVModul modul, Fitkoeffizienten koeffizienten) {
            // Uses the same validity test as BerechneFitkoeffizienten; an invalid curve yields the
            // single point (0, 0).
            bool ungueltig = modul.U0 <= 0.0 || modul.I0 <= 0.0 || modul.Impp <= (modul.I0 / 2.0) || modul.Umpp <= (modul.U0 / 2.0);
            if (ungueltig) {
                koeffizienten.spannungen = new double[1];
                koeffizienten.stroeme = new double[1]; koeffizienten.spannungen[0] = 0;
                koeffizienten.stroeme[0] = 0;
            } else {
                koeffizienten.spannungen = new double[anzahlStuetzstellen];
                koeffizienten.stroeme = new double[anzahlStuetzstellen];
                for (int k = 0; k < anzahlStuetzstellen; k++) {
                    if (k < (anzahlStuetzstellen / 2)) {
                        // k/9.0 is computed in double arithmetic: k = 0 gives U0 and k = 9 gives
                        // Umpp.
                        koeffizienten.spannungen[k] = modul.U0 - (modul.U0 - modul.Umpp) * (k / ((anzahlStuetzstellen / 2.0) - 1));
                    } else {
                        // (k - 9)/10: k = 10 gives 0.9·Umpp and k = 19 gives 0, so voltages fall
                        // strictly from U0 to 0 with no repeated point at Umpp.
                        koeffizienten.spannungen[k] = modul.Umpp - (modul.Umpp - 0) * ((k - ((anzahlStuetzstellen / 2.0) - 1)) / (anzahlStuetzstellen / 2.0));
                    }
                    // GetI reads the Koeffizienten property, not the koeffizienten argument; the
                    // two are the same object in every call shown.
                    koeffizienten.stroeme[k] = GetI(koeffizienten.spannungen[k]);
                }
            }
            // Currents are passed first as the lookup axis, so GetLinearY turns a current into a
            // voltage.
            return new LinearInterpolation(koeffizienten.stroeme, koeffizienten.spannungen);
        }
        /// <summary>
        /// Straight lines through (0, I0), (Umpp, Impp) and (U0, 0). Example: I0 = 8, Impp = 7.5,
        /// Umpp = 30, U0 = 37 and u = 33.5 give 7.5 - 7.5/7·3.5 = 3.75.
        /// </summary>
        public double IULinear(double u, RefPVModul modul) {
            if (u > modul.Umpp) {
                return modul.Impp + (0 - modul.Impp) / (modul.U0 - modul.Umpp) * (u - modul.Umpp);
            } else
                return modul.I0 + (modul.Impp - modul.I0) / (modul.Umpp - 0) * (u - 0);
        }
        /// <summary>
        /// Inverse of IULinear over the same three points: i = 0 gives U0, i = Impp gives Umpp, and
        /// i = I0 gives 0.
        /// </summary>
        public double UILinear(double i, RefPVModul modul) {
            if (i < modul.Impp) {
                return modul.Umpp + (modul.U0 - modul.Umpp) / (0 - modul.Impp) * (i - modul.Impp);
            } else
                return 0 + (modul.Umpp - 0) / (modul.Impp - modul.I0) * (i - modul.I0);
        }
    }
}
