/*
 * Simulates a battery bank as a component. Each step takes the bank current from InI, splits it
 * evenly over the parallel strings, and derives the terminal voltage, the state of charge and the
 * state of health from it. Initialise must run first. It builds the voltage-versus-SOC spline, the
 * nominal capacity Cnenn and the lifetime charge throughput cNenn_Gesamt, all of which
 * SimulateTimeStep reads. Within a step, the voltage and the self-discharge use the state left by
 * the previous step. SOH is then aged, and only after that is SOC integrated with an efficiency
 * factor that already sees the new SOH.
 */
namespace QuareTix.SimulationElectricalSystems
{
    using QuareTix.Simulation;
    using QuareTix.Simulation.MathHelpers;
    using System.Runtime.CompilerServices;
    using XPort = QuareTix.Simulation.Port<double>;

    public class Batterie : Component
    {
        public Parameter<double> ReihenBatterien;
        public Parameter<double> ParallelBatterien;
        public Parameter<double> ReihenZellen;
        public Parameter<double> LadeWK;
        public Parameter<double> EntladeWK;
        public Parameter<double> Selbstentladung;
        public GuidParameter BauartId;
        public BatterieBauart batterieBauart;

        /// <summary>
        /// C_y and I_x are paired by index. Cnenn_Kennlinie fits a spline with I_x as x and C_y as
        /// y, and the Initialise loop reads both at the same index.
        /// </summary>
        public ParameterArray<double> C_y, I_x;
        public Parameter<double> U0_nenn;
        public Parameter<double> Ri_nenn;
        public Parameter<double> Zyklen;

        public XPort InT;
        public XPort InI;

        public XPort OutU;
        public XPort OutSOC;
        public XPort OutSOH;
        public XPort Uverluste;
        public XPort Ieff;

        public StateVariable<double> SOC;
        public StateVariable<double> SOH;
        public StateVariable<double> Zyklenbelastung;
        /// <summary>
        /// Maps SOC in percent (0 to 100) to a relative open-circuit voltage factor. It is built in
        /// Initialise and is unset until then.
        /// </summary>
        Spline U0_Kennlinie;
        public NoticeStateVariable Meldungen;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Batterie(string name, SimulationInfo info) : base(name, info)
        {
            this.InT = new XPort(this, "T in", info, TemperatureContext.Instance);
            this.InI = new XPort(this, "I in", info, CurrentContext.Instance, PortClassification.ClassifiedConstrainedConstArgs);
            this.Ieff = new XPort(this, "I_eff", info, CurrentContext.Instance, PortClassification.ClassifiedCurrentSynchronized);
            this.OutU = new XPort(this, "U out", info, VoltageContext.Instance, PortClassification.ClassifiedCurrentSynchronized);
            this.OutSOC = new XPort(this, "SOC out", info, SOCContext.Instance, PortClassification.ClassifiedCurrentSynchronized);
            this.OutSOH = new XPort(this, "SOH out", info, Faktor0bis1.Instance, PortClassification.ClassifiedCurrentSynchronized);
            this.Uverluste = new XPort(this, "U_verluste out", info, VoltageContext.Instance, PortClassification.ClassifiedCurrentSynchronized);


            this.ReihenZellen = new Parameter<double>(this, "Reihenzellen in Serie (V_s)", NumberOf.Instance);
            this.ReihenBatterien = new Parameter<double>(this, "Reihenbatterien, Menge", NumberOf.Instance);
            this.ParallelBatterien = new Parameter<double>(this, "Parallelbatterien, Menge", NumberOf.Instance);
            this.Selbstentladung = new Parameter<double>(this, "selbstentladung_monat", Faktor0bis1.Instance);
            
            this.LadeWK = new Parameter<double>(this, "Ladewirkungsgrad", Faktor0bis1.Instance);
            this.EntladeWK = new Parameter<double>(this, "Entladewirkungsgrad", Faktor0bis1.Instance);
            this.C_y = new ParameterArray<double>(this, "C(y)", Capacitance.Instance);
            this.I_x = new ParameterArray<double>(this, "I(x)", HourTime.Instance);

            this.U0_nenn = new Parameter<double>(this, "U0_Nenn", VoltageContext.Instance);
            this.Ri_nenn = new Parameter<double>(this, "Ri_Nenn", Resistance.Instance);
            this.Zyklen = new Parameter<double>(this, "Zyklustabilitat", NumberOf.Instance);

            this.BauartId = new GuidParameter(this, "Bauartid", GuidContext.Instance);

            this.SOC = new StateVariable<double>(this, "SOC", info, Faktor0bis1.Instance);
            this.Zyklenbelastung = new StateVariable<double>(this, "Zyklenbelastung", info);
            this.SOH = new StateVariable<double>(this, "SOH", info, Faktor0bis1.Instance);
            this.Meldungen = new NoticeStateVariable(this, "Meldungen", info, NoticeContext.Instance);
        }
        /// <summary>
        /// Returns the factor applied to the cell current before it is integrated into SOC. A
        /// negative current (charging) stores only LadeWK·(0.5+0.5·SOH), for example 0.9·0.9 = 0.81
        /// at SOH 0.8. Discharging removes (1.4−0.4·SOH)/EntladeWK, for example 1/0.95 ≈ 1.053 at
        /// SOH 1, so aged cells lose charge faster.
        /// </summary>
        double Funktionswirkungsgrad(double a)
        {
            double WK, roa;
            //laden
            if (a < 0)
            {
                WK = LadeWK.Value;
                roa = WK;
                roa = roa * (1d / 2d + 1d / 2d * SOH.Value);
            }
            //entladen
            else
            {
                WK = EntladeWK.Value;
                roa = (7d / 5d - 2d / 5d * SOH.Value) / WK;
            }
            return roa;
        }

        /// <summary>
        /// Integrates one step of charge out of the cell. For example, SOC 0.5, an effective
        /// current of 10 A, a step size of 60 and Cnenn 100 give 0.5 − 10·60/3600/100 ≈ 0.49833. A
        /// change larger than 0.005 is tested on the unclamped value and sets Meldung, which makes
        /// the caller report iteration instead of convergence. The returned value is clamped to [0,
        /// 1].
        /// </summary>
        double SOC_berechnung(double I_zelle, double I_selbst, double I_WK, ref bool Meldung)
        {
            double currentSOC;
            // SOC-Berechnung
            currentSOC = SOC.Value - ((I_zelle * I_WK) + I_selbst) * info.StepSize / (3600) / Cnenn;

            // The published effective current includes both the efficiency factor and the
            // self-discharge current, so it is what SOC actually loses.
            Ieff.NewValue = (I_zelle * I_WK + I_selbst);
            if (System.Math.Abs(currentSOC - SOC.Value) > 0.005)
            {
                Meldung = true;
            }
            if (currentSOC < 0)
            {
                return 0;
            }
            else if (currentSOC > 1)
            {
                return 1;
            }
            else
                return currentSOC;
        }
        /// <summary>
        /// Turns the monthly self-discharge fraction into a current, spread over 31·24 = 744 hours
        /// and proportional to the present charge SOC·Cnenn. Sealed gel and AGM types use the rate
        /// as given. Other types scale it by (3−2·SOH), which is ×1 when new and ×2 at SOH 0.5. For
        /// example, 0.03·1·100/744 ≈ 0.00403.
        /// </summary>
        double Selbstentladung_berechnung()
        {
            double Selbstentladung_korr;
            if (batterieBauart.Bauart == Bauart.VerschlossenGel || batterieBauart.Bauart == Bauart.VerschlossenAGM)
            {
                Selbstentladung_korr = Selbstentladung.Value;
            }
            else
            {
                Selbstentladung_korr = Selbstentladung.Value * (3d - 2 * SOH.Value);
            }
            return (Selbstentladung_korr) * SOC.Value * Cnenn / (31 * 24);
        }
        /// <summary>
        /// Ages the cell only while it is being discharged, counting self-discharge, that is while
        /// I_zelle+I_selbst &gt; 0. Each step's charge throughput is divided by cNenn_Gesamt, then
        /// subtracted from SOH and added to Zyklenbelastung. Draining below SOC 0.01 forces SOH to
        /// 0 and rounds the cycle count up.
        /// </summary>
        void Aktualisierung(double I_zelle, double I_selbst)
        {
            double SOH_loc = SOH.Value;
            if (I_zelle + I_selbst > 0)
            {
                if (SOC.Value > 0.01)
                {
                    double Zyklenbelastung_zelle = System.Math.Abs(I_zelle + I_selbst) * info.StepSize / cNenn_Gesamt;
                    SOH_loc -= Zyklenbelastung_zelle;
                    Zyklenbelastung.Value += Zyklenbelastung_zelle;
                }
                else
                {
                    SOH_loc = 0;
                    Zyklenbelastung.Value = System.Math.Ceiling(Zyklenbelastung.Value);
                }
            }
            // Reaching SOH 0 replaces the module: SOH and SOC are reset to 1 and 0.8. This SOC is
            // what SOC_berechnung integrates from in the same step.
            if (SOH_loc <= 0)
            {
                SOH.Value = 1;
                SOC.Value = 0.8;
                Meldungen.Value = "SOH_Zelle = 0! Neues Modul vorausgesetzt! SOH=1 , SOC=0,8";
            }
            else
                SOH.Value = SOH_loc;
        }
        /// <summary>
        /// Builds the cell-string voltage from the SOC spline and an internal-resistance drop.
        /// Ri_nenn is scaled by 1.04−0.04·SOH, so the factor is 1.0 when new and 1.04 at SOH 0. For
        /// example, a sealed type at SOC 0.5 gives a factor of 1.02; with U0_nenn 2 V and 6 cells,
        /// U0 = 12.24 V, and 10 A through 0.01 Ω leaves 12.14 V.
        /// </summary>
        double Spannung_berechnung(double I_zelle, out double U0, ref bool Meldung)
        {
            double U_verlust_loc;
            double Ri;
            double OCV = 1.04 - 0.04 * SOH.Value;
            Ri = OCV * Ri_nenn.Value;
            U0 = (U0_Kennlinie.GetY(SOC.Value * 100)) * U0_nenn.Value * ReihenZellen.Value;
            U_verlust_loc = Ri * I_zelle;
            double U_out_loc = U0 - U_verlust_loc;
            Uverluste.NewValue = U_verlust_loc;
            // A non-positive voltage sets the flag, and SimulateTimeStep aborts on it before SOC
            // or SOH change.
            if (U_out_loc <= 0)
            {
                Meldungen.Value = "Spannung negativ!";
                Meldung = true;
            }
            return U_out_loc;
        }
        /// <summary>
        /// Nominal cell capacity, read once in Initialise from the C(y)/I(x) curve at x = 10. It is
        /// the denominator for both SOC and self-discharge.
        /// </summary>
        double Cnenn;
        /// <summary>
        /// Total charge the cell may pass over its life: Zyklen × Cnenn × 3600, times 0.4 for
        /// sealed types or 0.6 otherwise. For example, 1000·0.4·100·3600 = 1.44e8, so 10 A for 60
        /// takes about 4.2e-6 off SOH.
        /// </summary>
        double cNenn_Gesamt;
        // Calculation
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            var retVal = default(SimulationStatus);
            // Clearing the message first means any text set later in this step belongs to this
            // step only.
            Meldungen.Value = "";
            bool constSC = false;
            bool MeldungBati = false;
            // Check for conditions that meet the calculation parameters
            if (!this.InI.NewValueAvailable) return retVal;

            // Update the calculation parameters - input for the model
            // Genutzte Batteriezellen
            var I_Gesamt = InI.NewValue;
            // Every parallel string carries an equal share of the bank current.
            var I_zelle = I_Gesamt / this.ParallelBatterien.Value;

            // calculate the output values for the model
            double U0;
            var U_out = Spannung_berechnung(I_zelle, out U0, ref MeldungBati);
            if (MeldungBati) return SimulationStatus.InvalidDataOrCalculation;
            // Selbstentladung
            double I_selbst = Selbstentladung_berechnung();

            // Aging runs before the efficiency factor and the SOC update, so both already see this
            // step's SOH.
            Aktualisierung(I_zelle, I_selbst);
            double WK;
            WK = Funktionswirkungsgrad(I_zelle);
            SOC.Value = SOC_berechnung(I_zelle, I_selbst, WK, ref constSC);

            // Series-connected batteries add their voltages, so the string voltage is multiplied
            // by their count.
            OutU.NewValue = (U_out * ReihenBatterien.Value);
            OutSOC.NewValue = (SOC.Value);
            OutSOH.NewValue = SOH.Value;

            // Requests a next step size of 60.
            requestedNextStepSize = 60;
            if (constSC) retVal = SimulationStatus.IteratingPropertiesOfComponent;
            else if (MeldungBati) return SimulationStatus.InvalidDataOrCalculation;
            else retVal = SimulationStatus.Converged;

            return retVal;
            
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // The construction type is resolved before the spline and the cycle-life factor,
            // because both depend on whether it is sealed.
            batterieBauart = new BatterieBauart(BauartId.Value);

            double[] yx;
            double[] yy;
            yx = new double[] { 0, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100 };
            if (batterieBauart.IsVerschlossen)
            {
                yy = new double[] { .965, .976, .987, .998, 1.009, 1.02, 1.031, 1.042, 1.053, 1.064, 1.075 };
                U0_Kennlinie = new Spline(yx, yy);
            }
            else
            {
                yy = new double[] { 0.975, 0.9825, 0.99, 0.9975, 1.005, 1.0125, 1.02, 1.0275, 1.035, 1.0425, 1.05 };
                U0_Kennlinie = new Spline(yx, yy);
            }

            // Kennlinien
            var I_x2 = new double[this.I_x.Value.Length];
            // amper - stunden
            for (int i = 0; i < this.I_x.Value.Length; i++) I_x2[i] = this.C_y.Value[i] / this.I_x.Value[i];

            // cNenn_Gesamt is derived from Cnenn, so this assignment must come before it.
            Cnenn = Cnenn_Kennlinie();
            if (batterieBauart.IsVerschlossen)
            {
                cNenn_Gesamt = Zyklen.Value * 0.4 * Cnenn * 3600;
            }
            else
            {
                cNenn_Gesamt = Zyklen.Value * 0.6 * Cnenn * 3600;
            }
        }
        /// <summary>
        /// Fits a fresh spline through the capacity table each time it is called and evaluates it
        /// at 10. Initialise calls it once.
        /// </summary>
        double Cnenn_Kennlinie()
        {
            Spline myspline;
            myspline = new Spline(I_x.Value, C_y.Value);
            return myspline.GetY(10);
        }
    }
}
