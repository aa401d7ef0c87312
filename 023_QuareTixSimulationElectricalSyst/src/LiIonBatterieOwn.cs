/*
 * Simulates a battery pack. When a new requested power arrives, the pack splits it across its
 * series and parallel cells, solves iteratively for the cell current whose average voltage over
 * the step delivers that power, and integrates the charge. Cell voltage is an open-circuit term
 * plus exponential end-of-range terms, with current-dependent coefficients chosen by the active
 * material. Discharge steps also advance a cycle-load state read from a depth-of-discharge to
 * cycle-count table; that load shrinks usable capacity and SOH, and on passing full wear it counts
 * a replacement. When the request is zero, or the charge is outside the allowed range for its
 * direction, the charge only self-discharges. Initialise must run before stepping, because it
 * builds the table and the discharge floor.
 */
namespace QuareTix.SimulationElectricalSystems
{
    using System;
    using System.Linq;
    using QuareTix.Simulation;
    using QuareTix.Simulation.MathHelpers;

    /// <summary>
    /// Main model class LiIonBatterie.
    /// </summary>
    public partial class LiIonBatterie : QuareTix.Simulation.Component
    {
        /// <summary>
        /// Locals are defined here.
        /// </summary>
        private const double _SelfDischargeInterval = 2630016.0;
        //SelfDischargeInterval  ~ 1month 
        private double _CBatMinThreshold;
        /// <summary>
        /// Chosen in Initialise from the integer AktivMaterialSwitch: 0 selects the LiFePO4
        /// coefficients and 1 the LiNiO2 coefficients in every voltage helper.
        /// </summary>
        private AktivMaterial _AktivMaterial;
        /// <summary>
        /// Depth-of-discharge to cycle-count table built by sort in Initialise and read by the
        /// degradation methods, so it is null until Initialise has run.
        /// </summary>
        LinearInterpolation daten;

        /// <summary>
        /// Constructor of model class LiIonBatterie in order to do some
        /// initial operations.
        /// </summary>
        /// <param name="name">Instance name of model class LiIonBatterie.</param>
        /// <param name="info">Simulation info.</param> 
        public LiIonBatterie(string name, SimulationInfo info)
            : base(name, info)
        {
            //
            // For each port we instantiate it here. Ports are named and typed.
            // Ports are visible and are used for accessing (reading or writing)
            // during simulation. Parameters are instantiated here as well. They
            // stay constant during simulation and can be changed once before 
            // simulation starts. We also create instances of state variables 
            // which are internal memory for the local algorithms. State variables
            // are "visible" to the process of simulation, so they can be used later
            // or written to disk. The variables may be vector, matrices or single
            // element valued. Single element values are scalars.
            //
            PReq = new Port<double>(this, "PReq", info, PowerContext.Instance, PortClassification.Input);
            // Output ports for charge, delivered power and state of charge; all three are written
            // on every step that sees a new PReq value.
            CBatOut = new Port<double>(this, "CBatOut", info, Capacitance.Instance, PortClassification.Output);
            PBat = new Port<double>(this, "PBat", info, PowerContext.Instance, PortClassification.Output);
            SOCOut = new Port<double>(this, "SOCOut", info, Faktor0bis1.Instance, PortClassification.Output);
            // CBat is the integrated charge in ampere-hours, given a step size in seconds; every
            // branch of SimulateTimeStep adds its step to it.
            CBat = new StateVariable<double>(this, "CBat", info, Capacitance.Instance);
            CBatSelfDischarge = new StateVariable<double>(this, "CBatSelfDischarge", info, Capacitance.Instance);
            CBatStep = new StateVariable<double>(this, "CBatStep", info, Capacitance.Instance);
            CBatCharged = new StateVariable<double>(this, "CBatCharged", info, Capacitance.Instance);
            CBatDischarged = new StateVariable<double>(this, "CBatDischarged", info, Capacitance.Instance);
            CBatMax = new StateVariable<double>(this, "CBatMax", info, Capacitance.Instance);
            CDisRated = new StateVariable<double>(this, "CDisRated", info, Capacitance.Instance);
            CRate = new StateVariable<double>(this, "CRate", info, NumberOf.Instance);
            CRateRated = new StateVariable<double>(this, "CRateRated", info, NumberOf.Instance);
            DOD = new StateVariable<double>(this, "DOD", info, Faktor0bis1.Instance);
            IBat = new StateVariable<double>(this, "IBat", info, CurrentContext.Instance);
            IBatRated = new StateVariable<double>(this, "IBatRated", info, CurrentContext.Instance);
            ICell = new StateVariable<double>(this, "ICell", info, CurrentContext.Instance);
            PCell = new StateVariable<double>(this, "PCell", info, PowerContext.Instance);
            PReqCell = new StateVariable<double>(this, "PReqCell", info, PowerContext.Instance);
            Ri = new StateVariable<double>(this, "Ri", info, Resistance.Instance);
            Zyklenbelastung = new StateVariable<double>(this, "Zyklenbelastung", info, Faktor0bis1.Instance);
            BatterieTausch = new StateVariable<int>(this, "BatterieTausch", info, NumberOf.Instance);
            ZyklenbelastungBeimTausch = new StateVariable<double>(this, "ZyklenbelastungBeimTausch", info, Faktor0bis1.Instance);
            SOH = new StateVariable<double>(this, "SOH", info, Faktor0bis1.Instance);
            VBat = new StateVariable<double>(this, "VBat", info, VoltageContext.Instance);
            VCell = new StateVariable<double>(this, "VCell", info, VoltageContext.Instance);
            VCellStep = new StateVariable<double>(this, "VCellStep", info, VoltageContext.Instance);
            VDrop = new StateVariable<double>(this, "VDrop", info, VoltageContext.Instance);
            vexpFunction = new StateVariable<double>(this, "vexpFunction", info, VoltageContext.Instance);
            vexptopFunction = new StateVariable<double>(this, "vexptopFunction", info, VoltageContext.Instance);
            vocFunction = new StateVariable<double>(this, "vocFunction", info, VoltageContext.Instance);
            // NumCelPar and NumCelSer divide the pack request into a per-cell request and scale
            // cell results back up to the pack.
            CBatRated = new Parameter<double>(this, "CBatRated", Capacitance.Instance);
            DODRated = new Parameter<double>(this, "DODRated", Faktor0bis1.Instance);
            NumCelPar = new Parameter<int>(this, "NumCelPar", NumberOf.Instance);
            NumCelSer = new Parameter<int>(this, "NumCelSer", NumberOf.Instance);
            RiRated = new Parameter<double>(this, "RiRated", Resistance.Instance);
            VBatRated = new Parameter<double>(this, "VBatRated", VoltageContext.Instance);
            SelfDischarge = new Parameter<double>(this, "SelfDischarge", Faktor0bis1.Instance);
            AktivMaterialSwitch = new Parameter<int>(this, "AktivMaterialSwitch", NumberOf.Instance);
            // sort reads these two arrays by index side by side, so entry i of one pairs with
            // entry i of the other.
            ZyklenDOD = new ParameterArray<double>(this, "ZyklenDOD", Faktor0bis1.Instance);
            ZyklenAnzahl = new ParameterArray<double>(this, "ZyklenAnzahl", NumberOf.Instance);
        }

        /// <summary>
        /// Initialise the model in order to put all local variables to
        /// a state where simulation can start.
        /// </summary>
        protected override void Initialise()
        {
            base.Initialise();

            //
            // Set initial values for all local variables.
            //
            Zyklenbelastung.Value = 0.0;
            // Built once here; Degradation relies on it from the first discharging step onward.
            daten = sort(ZyklenDOD.Value, ZyklenAnzahl.Value);
            BatterieTausch.Value = 0;
            ZyklenbelastungBeimTausch.Value = 0.0;
            // A fresh pack has no cycle load, so GetCBatMax starts at exactly CBatRated.
            SOH.Value = 1.0;
            // CRate therefore divides current by rated capacity, e.g. 5 A on a 2.5 Ah pack gives
            // 2.
            CRateRated.Value = CBatRated.Value;
            Ri.Value = RiRated.Value;
            // Discharging stops at this charge: with DODRated 0.8 and CBatRated 2.5 Ah the floor
            // is 0.5 Ah. It is fixed from rated capacity, not from faded capacity.
            _CBatMinThreshold = (1.0 - DODRated.Value) * CBatRated.Value;
            // Values other than 0 and 1 have no coefficients in the helper switches.
            _AktivMaterial = (AktivMaterial)AktivMaterialSwitch.Value;
        }

        /// <summary>
        /// True only when the PReq port carries a fresh value in this step.
        /// </summary>
        private Boolean InputNewValueAvailable()
        {
            if (PReq.NewValueAvailable)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Method that implements the model simulation for a single time step.
        /// </summary>
        /// <param name="requestedStepSize">If non-null requests a step size different from the current for the next integration.</param>
        /// <param name="requestedNextStepSize">If non-null requests a step size different from the current for the next invocation.</param>
        protected override SimulationStatus SimulateTimeStep(ref Double? requestedStepSize, ref Double? requestedNextStepSize)
        {
            // Without a new request nothing is recomputed, not even self-discharge, and the solver
            // is told the state did not change.
            if (!InputNewValueAvailable())
            {
                return SimulationStatus.NoChange;
            }

            // Per-cell power: 100 W on 10 parallel by 4 series cells is 2.5 W per cell. Positive
            // values raise CBat (charging) and negative values lower it.
            PReqCell.Value = PReq.NewValue / (NumCelPar.Value * NumCelSer.Value);

            
            // Charging is allowed up to and including the faded maximum, so one more step may
            // carry CBat slightly above it.
            if (PReqCell.Value > 0 && CBat.Value <= GetCBatMax())
            {

                // If the solver gives up, its result has zero current and power, so CBat stays
                // unchanged and the step still reports Continue.
                var res = bisektion(PReqCell.Value);

                ICell.Value = res.currentC;
                IBat.Value = ICell.Value * NumCelPar.Value;
                VCell.Value = res.vcell; 
                VBat.Value = VCell.Value * NumCelSer.Value;
                vocFunction.Value = res.vocFunc;
                vexpFunction.Value = res.vexpFunc;
                vexptopFunction.Value = res.vexptop;
                CRate.Value = CRateFromIBat(IBat.Value, CRateRated.Value);
                // Converts ampere-seconds to ampere-hours: 10 A over a 60 s step adds 0.1667 Ah.
                CBatStep.Value = IBat.Value * info.StepSize / 3600.0;
                CBat.Value += CBatStep.Value;
                // The solver returns per-cell power, which is scaled back to the whole pack here.
                PBat.NewValue = res.PBat * (NumCelPar.Value * NumCelSer.Value);
                CBatOut.NewValue = CBat.Value;
                SOCOut.NewValue = SOCFromCBat(CBat.Value);
            
                return SimulationStatus.Continue;
            }

            else if (PReqCell.Value < 0 && CBat.Value > _CBatMinThreshold)
            {
                
                // With a negative request the solver works in the negative direction, so the
                // current and CBatStep come out negative.
                var res = bisektion(PReqCell.Value);
                ICell.Value = res.currentC;
                IBat.Value = ICell.Value * NumCelPar.Value;
                VCell.Value = res.vcell;
                VBat.Value = VCell.Value * NumCelSer.Value;
                vocFunction.Value = res.vocFunc;
                vexpFunction.Value = res.vexpFunc;
                vexptopFunction.Value = res.vexptop;
                CRate.Value = CRateFromIBat(IBat.Value, CRateRated.Value);
                CBatStep.Value = IBat.Value * info.StepSize / 3600.0;
                CBat.Value += CBatStep.Value;
                // Accumulates the negative discharged charge; only this branch updates it.
                CBatDischarged.Value += CBatStep.Value;
                PBat.NewValue = res.PBat * (NumCelPar.Value * NumCelSer.Value);
                CBatOut.NewValue = CBat.Value;
                SOCOut.NewValue = SOCFromCBat(CBat.Value);
                // Cycle wear is counted only on discharge steps, and only after CBatStep holds
                // this step's charge change.
                Degradation();
                return SimulationStatus.Continue;
            }


            else
            {
                
                // Spreads the per-interval self-discharge fraction over the step: CBat 2.0 Ah,
                // SelfDischarge 0.03 and a 3600 s step give about -8.2e-5 Ah.
                CBatStep.Value = CBatInflowSelfDischarge(CBat.Value) * info.StepSize / _SelfDischargeInterval;
                CBat.Value += CBatStep.Value;
                // CBatInflowSelfDischarge has just overwritten this variable with CBat times
                // SelfDischarge, so after this line it holds that product plus the negative step,
                // not a running total.
                CBatSelfDischarge.Value += CBatStep.Value;
                var SOC = SOCFromCBat(CBat.Value);
                // The charge step is divided by StepSize and multiplied by 3600 to give a current.
                ICell.Value = CBatStep.Value / info.StepSize * 3600.0;
                // With only the tiny self-discharge current flowing, the cell voltage is the
                // open-circuit value alone, without resistive or exponential terms.
                vocFunction.Value = EvaluateVocFunction(_AktivMaterial, ICell.Value, SOC);
                VCell.Value = vocFunction.Value;
                VBat.Value = VCell.Value * NumCelSer.Value;
                IBat.Value = ICell.Value * NumCelPar.Value;

                // No power flows to or from the load in this branch.
                PBat.NewValue = 0.0;
                SOCOut.NewValue = SOC;
                CBatOut.NewValue = CBat.Value;

                return SimulationStatus.Continue;
            }
        }


        /// <summary>
        /// Returns the negative charge lost over one self-discharge interval as the fraction
        /// SelfDischarge of the given charge, and stores the positive amount in CBatSelfDischarge
        /// on the way.
        /// </summary>
        private double CBatInflowSelfDischarge(double x)
        {
            CBatSelfDischarge.Value = x * SelfDischarge.Value;
            return -CBatSelfDischarge.Value;
        }

        //Solves a non-linear equation regarding the power and the Ri using the bisektion algorithm. 
        private LiIonBatterie.BisektionResult bisektion(double power)
        {
            // Sign of the request, +1 or -1. Power is never zero here because both calling
            // branches require a strictly signed value.
            var direction = power / Math.Abs(power);

            var check = false;
            double errP = 0.0;
            // Target energy for the step in watt-seconds, always positive: 2.5 W over 60 s is 150.
            double currentC = direction * power * info.StepSize;
            // The starting current guess assumes a cell voltage of 3.3 V.
            double currentS = direction * power / 3.3;
            // Relative mismatch between target and computed energy; starting at 0.1 makes the
            // first current 1.1 times the guess.
            double A = 0.1;
            int counter = 0;
            double pbat = 0;
            double powerEnd = 0;

            double vocIni = 0;
            double vocFunc = 0;
            double vexpFunc = 0; //voltage by exponential function at end time
            double vexptop = 0; //voltage by exponential top function at end time
            double vexptopIni = 0;
            double vexpbotIni = 0;

            // State of charge at the start of the step, held fixed for the start-voltage terms.
            var SOC = SOCFromCBat(CBat.Value);

            var _SOC = SOC;

            //While the ratio between the power and the calculated power is higher
            //than 0.001 the loop will be continued to minimize the error.
            while (Math.Abs(A) > 0.001)
            {
                // Scales the current by target energy over the last computed energy, pulling the
                // delivered power toward the request.
                currentS = currentS * (A + 1.0);
                // Charge in ampere-hours that this current would move during the step, carrying
                // the sign of the request.
                var currentC_current = direction * currentS * info.StepSize / 3600.0;

                // Magnitude of the resistive drop. The direction sign below makes it raise the
                // voltage when charging and lower it when discharging.
                VDrop.Value = DiameterResistance(currentS, Ri.Value);
                vocIni = EvaluateVocFunction(_AktivMaterial, currentS, SOC);
                vexpbotIni = EvaluteVexpFunction(_AktivMaterial, currentS, SOC);
                vexptopIni = EvaluateVexpTop(_AktivMaterial, currentS, SOC);


                // Cell voltage at the start of the step. The top term is subtracted when charging
                // and added when discharging.
                pbat = vocIni + (direction * VDrop.Value) - vexpbotIni - (direction * vexptopIni);

                // State of charge the cell would reach by the end of the step with this current.
                _SOC = SOCFromCBat(CBat.Value + currentC_current);

                vocFunc = EvaluateVocFunction(_AktivMaterial, currentS, _SOC);
                vexpFunc = EvaluteVexpFunction(_AktivMaterial, currentS, _SOC);
                vexptop = EvaluateVexpTop(_AktivMaterial, currentS, _SOC);

                // Cell voltage at the end of the step, from the same formula with the end state of
                // charge.
                powerEnd = vocFunc + (direction * VDrop.Value) - vexpFunc - (direction * vexptop);

                var powerIniValue = currentS * pbat;
                var powerEndValue = currentS * powerEnd;

                // Average power is current times the mean of start and end voltage; e.g. 1.1 A
                // with 3.3 V at both ends gives 3.63 W.
                errP = (powerIniValue + powerEndValue) / 2.0;

                var powerWorkVolt = info.StepSize * errP;

                // With a 3.3 J target and 3.63 J computed, A is about -0.091, so the next pass
                // scales 1.1 A down to 1.0 A. The loop ends once the absolute value of A is at
                // most 0.001.
                A = currentC / powerWorkVolt - 1.0;

                counter++;

                // Gives up when the end voltage is not positive, exceeds 50, or the count passes
                // 20. On a 21st pass the break happens even if A has just converged.
                if (powerEnd <= 0.0 || powerEnd > 50 || counter > 20)
                {
                    check = true;
                    break;
                }
            }

            // The result is accepted only if the loop converged, the end voltage is above 2.8 and
            // at most 4.3, and the end state of charge is below 1.
            if (!check && powerEnd <= 4.3 && _SOC < 1.0 && powerEnd > 2.8)
            {
                // Voltages and voltage terms are averages of the start and end values; current and
                // power carry the request's sign.
                return new BisektionResult()
                {
                    PBat = direction * errP,
                    currentC = direction * currentS,
                    vcell = (pbat + powerEnd) / 2.0,
                    vocFunc = (vocIni + vocFunc) / 2.0,
                    vexpFunc = (vexpbotIni + vexpFunc) / 2.0,
                    vexptop = (vexptopIni + vexptop) / 2.0

                };
            }

            // Failure result: only vcell is set, to the previous cell voltage, and every other
            // field is zero.
            return new BisektionResult() { vcell = VCell.Value };
        }

        /// <summary>
        /// Magnitude of current over capacity, the same for either direction.
        /// </summary>
        private double CRateFromIBat(double IBatStep, double CBatR)
        {
            return Math.Abs(IBatStep) / CBatR;
        }

        /// <summary>
        /// State of charge relative to faded capacity, so the same charge reads as a higher SOC on
        /// a worn pack.
        /// </summary>
        private double SOCFromCBat(double x)
        {
            return x / GetCBatMax();
        }

        private double GetCBatMax()
        {
            // Stores the faded capacity on every call. With a cycle load of 0.5 since the last
            // replacement and CBatRated 2.5 Ah, it is 2.25 Ah.
            CBatMax.Value = CBatRated.Value * QCapMax(Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value);
            return CBatMax.Value;
        }

        /// <summary>
        /// Returns a magnitude only; callers apply the sign.
        /// </summary>
        private double DiameterResistance(double I, double Ri)
        {
            return Math.Abs(I) * Ri;
        }

        /// <summary>
        /// For LiFePO4 at zero current and SOC 0.5 the log term vanishes, giving 2.92284 - 0.044543
        /// + 0.389913 = 3.26821 V.
        /// </summary>
        private double EvaluateVocFunction(AktivMaterial material, double currentC, double _SOC)
        {
            var VocCoef = GetVocCoefficient(material, currentC);

            var V0 = VocCoef[0];
            var alpha = VocCoef[1];
            var beta = VocCoef[2];

            var Rech = 8.3144621;
            var T = 293.15;
            var F = 96485.3365;
            var n = 3.0;
            var SOCD = 1 - _SOC;
            // The log factor R*T/(n*F) is about 0.00842 V. At SOC exactly 0 or 1 the logarithm is
            // infinite, so Voc is not finite.
            var Voc = V0 - (Rech * T / (n * F)) * Math.Log((SOCD) / (1 - (SOCD)), Math.E) + (alpha * SOCD + beta);


            return Voc;

        }



        /// <summary>
        /// Returns the coefficients in the order EvaluateVocFunction reads them: V0, alpha, beta.
        /// </summary>
        private double[] GetVocCoefficient(AktivMaterial material, double I)
        {
            double V0 = HelpFunctionV0(I, material);
            double alpha = HelpFunctionAlpha(I, material);
            double beta = HelpFunctionBeta(I, material);

            return new double[3] { V0, alpha, beta };
        }

        /// <summary>
        /// Linear in the magnitude of current, a*|I| + b, with the pair chosen by material.
        /// </summary>
        private double HelpFunctionV0(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] v0Cof = new double[1];
            // Any other material value keeps the one-element default array, so reading index 1
            // below throws IndexOutOfRangeException.
            switch (material)
            {
                case AktivMaterial.LiFePO4: v0Cof = new double[2] { 0.000750243, 2.92284 }; break;
                case AktivMaterial.LiNiO2: v0Cof = new double[2] { 0, 3.19383 }; break;
            }

            a = v0Cof[0];
            b = v0Cof[1];
            c = a * Math.Abs(I) + b;

            return c;
        }
        private double HelpFunctionAlpha(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;
            double d = 0.0;

            double[] alpCof = new double[2];
            switch (material)
            {
                case AktivMaterial.LiFePO4: alpCof = new double[3] { 0, 0.000666861, -0.089086 }; break;
                case AktivMaterial.LiNiO2: alpCof = new double[3] { 0.00107752, -0.0122293, -0.799744 }; break;
            }

            a = alpCof[0];
            b = alpCof[1];
            c = alpCof[2];

            d = a * Math.Pow(I, 2) + b * Math.Abs(I) + c;

            return d;
        }
        /// <summary>
        /// Same linear form as HelpFunctionV0, for the beta offset.
        /// </summary>
        private double HelpFunctionBeta(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] betCof = new double[1];
            switch (material)
            {
                case AktivMaterial.LiFePO4: betCof = new double[2] { 0.000750063, 0.389913 }; break;
                case AktivMaterial.LiNiO2: betCof = new double[2] { 0, 0.900903 }; break;
            }

            a = betCof[0];
            b = betCof[1];
            c = a * Math.Abs(I) + b;

            return c;
        }



        /// <summary>
        /// The delt coefficient is negative for both materials, so the term grows as the cell
        /// empties. For LiFePO4 at zero current it is about 0.0018 V at SOC 0.9 and about 0.69 V at
        /// SOC 0.
        /// </summary>
        private double EvaluteVexpFunction(AktivMaterial material, double I, double _SOC)
        {
            var vexpCoef = GetvexpCoefficient(material, I);

            var gam = vexpCoef[0];
            var delt = vexpCoef[1];
            var F = vexpCoef[2];

            var SOCD = 1 - _SOC;

            var bat = gam * Math.Exp(-delt * (SOCD)) + F;



            return bat;
        }

        private double[] GetvexpCoefficient(AktivMaterial material, double I)
        {
            double gam, delt, F;


            gam = HelpFunctiongam(I, material);

            delt = HelpFunctiondelt(I, material);

            F = HelpFunctionF(I, material);


            return new double[3] { gam, delt, F };
        }

        /// <summary>
        /// LiFePO4 uses a quadratic in current. LiNiO2 returns its own form directly. Any other
        /// value yields 0 from the zero-filled default array.
        /// </summary>
        private double HelpFunctiongam(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] gamCof = new double[3];
            switch (material)
            {
                case AktivMaterial.LiFePO4: gamCof = new double[3] { 0, 1.9497e-13, 1.49454e-11 };break;
                //Y(I) = (p + (s + pq)*abs(x))*exp(-q*abs(x))
                case AktivMaterial.LiNiO2: var p = 5.23364e-09; var s = 5.61317e-09; var q = 0.275552;
                     return (p + (s + p * q) * Math.Abs(I))*Math.Exp(-q * Math.Abs(I));
            }

            a = gamCof[0];
            b = gamCof[1];
            c = gamCof[2];

            return a * Math.Pow(I, 2) + b * Math.Abs(I) + c;
         
        }

        /// <summary>
        /// Linear in the magnitude of current; this is the exponential rate used by
        /// EvaluteVexpFunction.
        /// </summary>
        private double HelpFunctiondelt(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] deltCof = new double[1];
            switch (material)
            {
                case AktivMaterial.LiFePO4: deltCof = new double[2] { 0, -24.5561 }; break;
                case AktivMaterial.LiNiO2: deltCof = new double[2] { -0.14122, -17.847 }; break;
            }

            a = deltCof[0];
            b = deltCof[1];
            c = a * Math.Abs(I) + b;

            return c;

          
        }

        /// <summary>
        /// Quadratic in current; this is the constant offset added to the exponential term.
        /// </summary>
        private double HelpFunctionF(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] FCof = new double[2];
            switch (material)
            {
                case AktivMaterial.LiFePO4: FCof = new double[3] { 0, 0,0.00176841 }; break;
                case AktivMaterial.LiNiO2: FCof = new double[3] { 1.46088e-05, -0.000166779, -8.3297e-05 }; break;
            }

            a = FCof[0];
            b = FCof[1];
            c = FCof[2];

            return a * Math.Pow(I, 2) + b * Math.Abs(I) + c;
        }


        /// <summary>
        /// The decay rate F is large, so the term matters mainly near full charge. For LiFePO4 at
        /// zero current it is -0.0223 V at SOC 1 and about -0.0035 V at SOC 0.9.
        /// </summary>
        private double EvaluateVexpTop(AktivMaterial material, double currentC, double SOC)
        {
            var VexpCoef = GetVexp_topCoefficient(material, currentC);

            var ga = VexpCoef[0];
            var de = VexpCoef[1];
            var F = VexpCoef[2];

            var SOCD = 1 - SOC;

            var DAA4 = (ga + (de + ga * F) * SOCD) * Math.Exp(-F * SOCD);

            return DAA4;
        }


        /// <summary>
        /// Here F is the decay rate from HelpFunctionFFunction, not the offset used by the other
        /// exponential term.
        /// </summary>
        private double[] GetVexp_topCoefficient(AktivMaterial material, double I)
        {
            double gama, delta, F;

            gama = HelpFunctiongama(I, material);

            delta = HelpFunctiondelta(I, material);

            F = HelpFunctionFFunction(I, material);


            return new double[3] { gama, delta, F };
        }

        /// <summary>
        /// Quadratic in current; this is the value of the top term at full charge.
        /// </summary>
        private double HelpFunctiongama(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] gamaCof = new double[2];
            switch (material)
            {
                case AktivMaterial.LiFePO4: gamaCof = new double[3] { 0, 0.00130705, -0.0223469 }; break;
                case AktivMaterial.LiNiO2: gamaCof = new double[3] { 0.00066, -0.0145, 0.05 }; break;
            }

            a = gamaCof[0];
            b = gamaCof[1];
            c = gamaCof[2];

            return a * Math.Pow(I, 2) + b * Math.Abs(I) + c;
        }

        /// <summary>
        /// Quadratic in current; this is the part of the top term's prefactor that scales with
        /// depth of discharge.
        /// </summary>
        private double HelpFunctiondelta(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] deltaCof = new double[2];
            switch (material)
            {
                case AktivMaterial.LiFePO4: deltaCof = new double[3] { 0, -0.0485269, -0.535084 }; break;
                case AktivMaterial.LiNiO2: deltaCof = new double[3] { 0.00620175, -0.201819, -1.5 }; break;
            }

            a = deltaCof[0];
            b = deltaCof[1];
            c = deltaCof[2];

            return a * Math.Pow(I, 2) + b * Math.Abs(I) + c;
        }


        /// <summary>
        /// Linear in the magnitude of current. It is about 38 for LiFePO4 at zero current, so by
        /// SOC 0.9 the exponential factor has fallen to about 0.022.
        /// </summary>
        private double HelpFunctionFFunction(double I, AktivMaterial material)
        {
            double a = 0.0;
            double b = 0.0;
            double c = 0.0;

            double[] FCof = new double[1];
            switch (material)
            {
                case AktivMaterial.LiFePO4: FCof = new double[2] { -0.173939, 38.2758 }; break;
                case AktivMaterial.LiNiO2: FCof = new double[2] { -0.812995, 35.1421 }; break;
            }

            a = FCof[0];
            b = FCof[1];
            c = a * Math.Abs(I) + b;

            return c;
        }


        /// <summary>
        /// Keeps the input order of the pairs and adds end points where the data stop short of DOD
        /// 0 or DOD 1.
        /// </summary>
        private LinearInterpolation sort(double[] DOD, double[] ZA)
        {
            var tDOD = DOD.ToList();
            var tZA = ZA.ToList();

            // This table over the raw data is used only to read the cycle count at the first DOD.
            var tabelle = new LinearInterpolation(tDOD.ToArray(), tZA.ToArray());

            double add;
            double AddPos;

            var min_DOD = double.PositiveInfinity;
            var max_DOD = double.NegativeInfinity;

            foreach (double AddPos_loopVariable in DOD)
            {
                AddPos = AddPos_loopVariable;
                min_DOD = Math.Min(min_DOD, AddPos);
                max_DOD = Math.Max(max_DOD, AddPos);
            }

            if (min_DOD > 0)
            {
                tDOD.Insert(0, 0.01);

                add = DOD.First();
                // Prepends DOD 0.01 with a count that keeps DOD times cycles equal to the first
                // entry's: first DOD 0.1 at 3000 cycles gives 30000 at 0.01. The first entry is
                // used, not the minimum.
                tZA.Insert(0, (add * tabelle.GetLinearY(add) / tDOD[0]));
            }

            if (max_DOD < 1)
            {
                var slope = (tZA.Last() - tZA[tZA.Count() - 2]) / (tDOD.Last() - tDOD[tDOD.Count() - 2]);

                tDOD.Insert(tDOD.Count(), 1);
                // Extends the last segment's slope to DOD 1: points (0.6, 1500) and (0.8, 1000)
                // give slope -2500 and 500 cycles at DOD 1.
                tZA.Insert(tZA.Count(), tZA.Last() + (1 - tDOD[tDOD.Count() - 2]) * slope);
            }


            // The returned table covers the extended lists; the raw parameter arrays are left as
            // they are.
            return new LinearInterpolation(tDOD.ToArray(), tZA.ToArray());
        }





        /// <summary>
        /// Adds this discharge step's share of lifetime charge throughput to Zyklenbelastung, then
        /// derives SOH from the load since the last replacement.
        /// </summary>
        private void Degradation()
        {
            var abhC = GetConsumedCapacity(DOD.Value, daten);
            // CBatStep is negative on discharge, so this is the positive discharged charge,
            // weighted by the DOD factor.
            var mn = abhC * -CBatStep.Value;
            Zyklenbelastung.Value += CycleMor(mn, daten, CBatRated.Value);
            SOH.Value = ((1.0 - (Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value)));
            // When the load passes 1, the overshoot carries into a new pack. Load 1.02 gives SOH
            // -0.02, then SOH 0.98, one replacement, and ZyklenbelastungBeimTausch 1.0, so the
            // next SOH continues from 0.98.
            if (SOH.Value < 0.0)
            {
                double mnwS = SOH.Value;
                SOH.Value = 1.0 + mnwS;
                BatterieTausch.Value += 1;
                ZyklenbelastungBeimTausch.Value = Zyklenbelastung.Value + mnwS;
            }
        }

        /// <summary>
        /// Weighting factor (0.8*N(0.8)) / (DOD*N(DOD)), where N is the table; a DOD of exactly 0
        /// returns 1 instead of dividing by zero.
        /// </summary>
        private double GetConsumedCapacity(double DOD, LinearInterpolation namil)
        {
            if (DOD == 0)
            {
                return 1;
            }

            var ZAt = DODToZyklen(namil);

            var ZAi = namil.GetLinearY(ZAt);

            var con = ZAt * ZAi / DOD / namil.GetLinearY(DOD);

            return con;
        }

        private double CycleMor(double consumed_Cap, LinearInterpolation namil, double CBatRated)
        {
            var mn34u = DODToZyklen(namil);

            var ZAi = namil.GetLinearY(mn34u);


            // With 1000 cycles at DOD 0.8 and CBatRated 2.5 Ah the lifetime throughput is 2000 Ah,
            // so discharging 0.1 Ah adds 0.00005.
            var consumed_zyklenbelastung = consumed_Cap / (ZAi * mn34u * CBatRated);

            return consumed_zyklenbelastung;
        }

        /// <summary>
        /// Fixed reference DOD of 0.8; the table argument is not read.
        /// </summary>
        private double DODToZyklen(LinearInterpolation namil)
        {
            return 0.8;
        }

        /// <summary>
        /// Capacity factor that falls linearly from 1 at no load to 0.8 at load 1.
        /// </summary>
        private double QCapMax(double a)
        {
            return 1.0 - 0.2 * a;
        }

        /// <summary>
        /// Per-cell solver output: average power, signed current, and voltage terms averaged over
        /// the step.
        /// </summary>
        private class BisektionResult
        {
            public double PBat;
            public double currentC;
            public double vcell;
            public double vocFunc;
            public double vexpFunc;
            public double vexptop;
        }
    }
}
