/*
 * Picks a DC operating point on a sampled voltage-to-current curve within an inverter's voltage
 * window and its current and power limits, and books produced and curtailed energy per time step.
 * SimulateTimeStep runs in two phases tracked by loop. Phase 0 needs the STC power and the curve,
 * computes the unconstrained maximum and a constrained point, and publishes that point's power
 * after efficiency. Phase 1 needs an AC-side power limit, recomputes the point if that limit
 * differs, then publishes voltage, currents and energies. FindOperatingPoint combines a coarse
 * scan over the samples with a refining grid search.
 */
using System;
using System.Linq;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    public class MPPTracker : Component
    {
        public Parameter<bool> WRcheck;
        public Parameter<double> Uwr_min;
        public Parameter<double> Uwr_max;
        public Parameter<double> ETA_Mpp_20;
        public Parameter<double> ETA_Mpp_100;
        public Parameter<double> P_DC_Nenn;
        public Parameter<double> I_DC_max;
        public Parameter<double> P_DC_max;
        public Parameter<bool> Leistungsoptimierer;
        /// <summary>
        /// UdcM holds the operating voltage and PdcM the operating current; both carry over from
        /// phase 0 into phase 1 when the AC limit matches.
        /// </summary>
        private double UdcM;
        private double PdcM;
        /// <summary>
        /// Number of grid points per refinement pass in FindOperatingPoint.
        /// </summary>
        private int no;
        /// <summary>
        /// pdc is the power at the unconstrained maximum; psc is the phase-0 power after
        /// efficiency, which phase 1 compares with the AC limit.
        /// </summary>
        private double pdc;
        private double psc;
        /// <summary>
        /// Curtailment flags set through the ref parameters of FindOperatingPoint and read at the
        /// end of phase 1 to route the lost energy.
        /// </summary>
        private bool abregelungI;
        private bool com;
        private bool abregelungP;
        private bool abregelungPAC;
        /// <summary>
        /// customZ is the factor applied to the curve currents and published as
        /// OutPPoptimizerAbregelung; customY keeps the STC power, where 0 means not yet received.
        /// </summary>
        private double customZ;
        private double customY;
        /// <summary>
        /// Extra multiplier on the scaling factor; the constructor sets it to 1.0.
        /// </summary>
        private double kofL;
        public Port<LinearInterpolation> InKennlinie;
        public Port<double> OutPPoptimizerAbregelung;
        public Port<double> InPDCmaxACAbregelung;
        public Port<double> InSTCPower;
        public Port<double> OutUDC;
        public Port<double> OutIDC;
        public Port<double> OutIFeld;
        public Port<double> OutPDCTest;
        public Port<double> OutSTCPower;
        public SumPort Ea;
        public SumPort Eb;
        public SumPort EverlustAbregelungU;
        public SumPort EverlustAbregelungI;
        public SumPort EverlustAbregelungP;
        public SumPort EverlustAbregelungPAC;
        
        public MPPTracker(String name, SimulationInfo info)
            : base(name, info)
        {
            no = 20;
            pdc = 0.0;
            psc = 0.0;
            customY = 0.0;
            kofL = 1.0;
            customZ = 1.0;
            InKennlinie = new Port<LinearInterpolation>(this, "MPPTracker_InKennlinie", info, UnspecificContext.Instance, PortClassification.Input);
            InPDCmaxACAbregelung = new Port<double>(this, "InPDCmaxACAbregelung", info, PowerContext.Instance, PortClassification.Input);
            InSTCPower = new Port<double>(this, "InSTCPower", info, PowerContext.Instance, PortClassification.Input);
            OutPPoptimizerAbregelung = new Port<double>(this, "MPPTracker_OutPPoptimizerAbregelung", info, Faktor0bis1.Instance, PortClassification.Output);
            OutUDC = new Port<double>(this, "OutUDC", info, VoltageContext.Instance, PortClassification.Output);
            OutIDC = new Port<double>(this, "OutIDC", info, CurrentContext.Instance, PortClassification.Output);
            OutPDCTest = new Port<double>(this, "OutPDCTest", info, PowerContext.Instance, PortClassification.Output);
            OutIFeld = new Port<double>(this, "MPPTracker_OutIFeld", info, CurrentContext.Instance, PortClassification.Output);
            OutSTCPower = new Port<double>(this, "OutSTCPower", info, PowerContext.Instance, PortClassification.Output);
            Ea = new SumPort(this, "MPPTracker_Ea", info, EnergyContext.Instance, PortClassification.Output);
            Eb = new SumPort(this, "MPPTracker_Eb", info, EnergyContext.Instance, PortClassification.Output);
            EverlustAbregelungU = new SumPort(this, "MPPTracker_EverlustAbregelungU", info, EnergyContext.Instance, PortClassification.Output);
            EverlustAbregelungI = new SumPort(this, "MPPTracker_EverlustAbregelungI", info, EnergyContext.Instance, PortClassification.Output);
            EverlustAbregelungP = new SumPort(this, "MPPTracker_EverlustAbregelungP", info, EnergyContext.Instance, PortClassification.Output);
            EverlustAbregelungPAC = new SumPort(this, "MPPTracker_EverlustAbregelungPAC", info, EnergyContext.Instance, PortClassification.Output);
            WRcheck = new Parameter<bool>(this, "WRcheck", YesNo.Instance);
            Uwr_min = new Parameter<double>(this, "Uwr_min", VoltageContext.Instance);
            Uwr_max = new Parameter<double>(this, "Uwr_max", VoltageContext.Instance);
            ETA_Mpp_20 = new Parameter<double>(this, "Wirkungsgrad EtaMpp 20%", Faktor0bis1.Instance);
            ETA_Mpp_100 = new Parameter<double>(this, "Wirkungsgrad EtaMpp 100%", Faktor0bis1.Instance);
            P_DC_Nenn = new Parameter<double>(this, "P_DC_nenn", PowerContext.Instance);
            I_DC_max = new Parameter<double>(this, "I_DCmax", CurrentContext.Instance);
            P_DC_max = new Parameter<double>(this, "P_DCmax", PowerContext.Instance);
            Leistungsoptimierer = new Parameter<bool>(this, "Leistungsoptimierer", YesNo.Instance);
        }
        
        private bool IsAbove(double value, double limit)
        {
            if (value > limit)
            {
                return true;
            }
            return false;
        }
        
        /// <summary>
        /// Compares current with maxPower / voltage, so for positive voltage this tests whether
        /// voltage * current exceeds maxPower; a NaN maxPower makes the comparison false, so no
        /// power limit applies.
        /// </summary>
        private bool IsAbovePowerLimit(double current, double maxPower, double voltage)
        {
            if (current > maxPower / voltage)
            {
                return true;
            }
            return false;
        }
        
        /// <summary>
        /// Searches kennlinie for the highest-power point within [minVoltage, maxVoltage] that
        /// stays within maxCurrent and maxPower, returns {voltage, current}, and reports through
        /// the ref flags whether current or power limiting was active.
        /// </summary>
        private double[] FindOperatingPoint(LinearInterpolation kennlinie, int number, double minVoltage, double maxVoltage, double maxCurrent, double maxPower, ref bool currentLimitering, ref bool powerLimitering)
        {
            double bestPower = 0.0;
            // bestVoltage starts at 1.0 so the divisions by bestVoltage below yield 0 when no
            // sample lies in the window.
            double bestVoltage = 1.0;
            double bestCurrent = 0.0;
            double lowerVoltage = minVoltage;
            // The upper bound cannot exceed the last curve voltage; if the window is then empty,
            // {0, 0} is returned.
            maxVoltage = Math.Min(maxVoltage, kennlinie.xWerte[kennlinie.xWerte.Length - 1]);
            if (maxVoltage < minVoltage)
            {
                return new double[2];
            }
            double upperVoltage = maxVoltage;
            bool limited = true;
            for (int i = 0; i < kennlinie.xWerte.Length; i++)
            {
                double voltage = kennlinie.xWerte[i];
                if (voltage >= minVoltage && voltage <= maxVoltage)
                {
                    double current = kennlinie.yWerte[i];
                    if (voltage * current > bestPower)
                    {
                        bestPower = voltage * current;
                        bestVoltage = voltage;
                        bestCurrent = current;
                        // Coarse stage: each new best sample narrows the later search to ±10%
                        // around it, clipped to the window, e.g. 100 V gives 90–110 V.
                        lowerVoltage = Math.Max(minVoltage, voltage * 0.9);
                        upperVoltage = Math.Min(maxVoltage, voltage * 1.1);
                    }
                }
            }
            // Current limiting takes priority: power limiting is only flagged when the current
            // limit is not exceeded.
            currentLimitering = IsAbove(bestPower / bestVoltage, maxCurrent);
            powerLimitering = !currentLimitering && IsAbovePowerLimit(bestPower / bestVoltage, maxPower, bestVoltage);
            if (currentLimitering)
            {
                // Takes the first sample whose current is below maxCurrent and searches between
                // the previous sample and that one.
                for (int j = 0; j < kennlinie.yWerte.Length; j++)
                {
                    double current = kennlinie.yWerte[j];
                    if (current < maxCurrent)
                    {
                        bestPower = kennlinie.xWerte[j] * kennlinie.yWerte[j];
                        bestVoltage = kennlinie.xWerte[j];
                        bestCurrent = kennlinie.yWerte[j];
                        lowerVoltage = Math.Max(minVoltage, kennlinie.xWerte[j - 1]);
                        upperVoltage = Math.Min(maxVoltage, kennlinie.xWerte[j]);
                        break;
                    }
                }
            }
            if (powerLimitering)
            {
                bestPower = 0.0;
                // With a zero power limit the first sample is used; otherwise the sample just
                // before the first one whose power exceeds maxPower, with a hit on the first
                // sample treated as a hit on the second.
                if (maxPower == 0.0)
                {
                    bestPower = kennlinie.xWerte[0] * kennlinie.yWerte[0];
                    bestVoltage = kennlinie.xWerte[0];
                    bestCurrent = kennlinie.yWerte[0];
                    lowerVoltage = Math.Max(minVoltage, bestVoltage);
                    upperVoltage = Math.Min(maxVoltage, kennlinie.xWerte[1]);
                }
                else
                {
                    for (int k = 0; k < kennlinie.yWerte.Length; k++)
                    {
                        if (kennlinie.xWerte[k] * kennlinie.yWerte[k] > maxPower)
                        {
                            if (k == 0)
                            {
                                k = 1;
                            }
                            bestPower = kennlinie.xWerte[k - 1] * kennlinie.yWerte[k - 1];
                            bestVoltage = kennlinie.xWerte[k - 1];
                            bestCurrent = kennlinie.yWerte[k - 1];
                            lowerVoltage = Math.Max(minVoltage, kennlinie.xWerte[k - 1]);
                            upperVoltage = Math.Min(maxVoltage, kennlinie.xWerte[k]);
                            break;
                        }
                    }
                }
            }
            limited = true;
            // Refinement runs at most four passes, each laying number - 1 equal steps over the
            // search window; it stops early when a pass neither hits a limit nor improves, the
            // window is empty, or the step drops below 0.01.
            bool improved = true;
            double searchMin = lowerVoltage;
            double searchMax = upperVoltage;
            int l = 0;
            while (limited || improved)
            {
                if (l >= 4 || searchMin >= searchMax)
                {
                    break;
                }
                limited = false;
                improved = false;
                // For number 20 and a 90–110 V window the step is 20 / 19 ≈ 1.05 V.
                double step = 1.0 / (double)(number - 1) * (searchMax - searchMin);
                if (step < 0.01)
                {
                    break;
                }
                // The grid of this pass uses lowerVoltage and upperVoltage, so updates of
                // searchMin and searchMax inside the loop only shape the next pass.
                lowerVoltage = searchMin;
                upperVoltage = searchMax;
                for (int m = 1; m < number; m++)
                {
                    double voltage = lowerVoltage + (double)m * step;
                    if (voltage > upperVoltage)
                    {
                        break;
                    }
                    double current = kennlinie.GetY(voltage);
                    if (IsAbove(current, maxCurrent))
                    {
                        // Over the current limit: the next pass starts one step above this
                        // voltage.
                        searchMin = voltage;
                        searchMin += step;
                        limited = true;
                        break;
                    }
                    if (IsAbovePowerLimit(current, maxPower, voltage))
                    {
                        // Over the power limit: the next pass covers only the step just below this
                        // voltage.
                        searchMin = voltage - step;
                        searchMax = voltage;
                        limited = true;
                        break;
                    }
                    // A point must beat the best by more than 0.1 to count; a later improvement in
                    // the same pass overwrites the next window.
                    if (voltage * current > bestPower + 0.1)
                    {
                        bestPower = voltage * current;
                        bestVoltage = voltage;
                        bestCurrent = current;
                        improved = true;
                        searchMin = voltage;
                        searchMax = voltage + step;
                    }
                }
                l++;
            }
            return new double[]
            {
                bestVoltage,
                bestCurrent
            };
        }
        
        /// <summary>
        /// Below 20% of nominal power the efficiency rises linearly and reaches etaFull at 20%
        /// load; with etaFull 0.98 and etaLow 0.96, load 0.1 gives 0.96 and load 0 gives 0.94. At
        /// 20% load and above, etaFull is returned.
        /// </summary>
        private double GetEfficiency(double voltage, double current, double nominalPower, double etaFull, double etaLow)
        {
            double load = voltage * current / nominalPower;
            if (load < 0.2)
            {
                return etaFull - 2.0 * (etaFull - etaLow) + load / 0.2 * 2.0 * (etaFull - etaLow);
            }
            return etaFull;
        }
        
        /// <summary>
        /// Returns Waiting while inputs are missing, PartStepFinished after phase 0 and
        /// FinishedTimeStep after phase 1, which resets loop to 0.
        /// </summary>
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus result = SimulationStatus.Waiting;
            switch (loop)
            {
                case 0:
                    // The STC power is read only until a nonzero value arrives; before that, phase
                    // 0 returns Waiting.
                    if (this.customY.Equals(0.0))
                    {
                        if (InSTCPower.NewValueAvailable)
                        {
                            this.customY = InSTCPower.NewValue;
                        }
                        else
                        {
                            return result;
                        }
                    }
                    // Without a new curve the result stays Waiting and loop does not advance.
                    if (InKennlinie.NewValueAvailable)
                    {
                        // Limits of 0 and double.MaxValue give the unconstrained maximum, whose
                        // power becomes pdc; the flags this call sets are overwritten by the next
                        // call.
                        double[] unlimitedPoint = FindOperatingPoint(InKennlinie.NewValue, no, 0.0, double.MaxValue, double.MaxValue, double.MaxValue, ref abregelungI, ref abregelungP);
                        pdc = unlimitedPoint[0] * unlimitedPoint[1];
                        LinearInterpolation linearInterpolation = new LinearInterpolation(InKennlinie.NewValue.xWerte, InKennlinie.NewValue.yWerte);
                        customZ = 1.0;
                        // With the optimizer on and pdc above P_DC_max, all currents are scaled by
                        // P_DC_max / pdc times kofL, e.g. 4000 W over 5000 W gives 0.8.
                        if (Leistungsoptimierer.Value && pdc > P_DC_max.Value)
                        {
                            customZ = P_DC_max.Value / pdc;
                            for (int i = 0; i < linearInterpolation.yWerte.Length; i++)
                            {
                                linearInterpolation.yWerte[i] *= customZ * kofL;
                            }
                        }
                        // Constrained point within the inverter voltage window and limits; element
                        // 0 is the voltage and element 1 the current.
                        double[] operatingPoint = FindOperatingPoint(linearInterpolation, no, Uwr_min.Value, Uwr_max.Value, I_DC_max.Value, P_DC_max.Value, ref abregelungI, ref abregelungP);
                        UdcM = operatingPoint[0];
                        PdcM = operatingPoint[1];
                        // Scaling counts as power curtailment, not as current curtailment.
                        if (customZ < 1.0)
                        {
                            abregelungP = true;
                            abregelungI = false;
                        }
                        // The efficiency uses the current of the unscaled curve at UdcM.
                        psc = UdcM * PdcM * GetEfficiency(UdcM, InKennlinie.NewValue.GetY(UdcM), P_DC_Nenn.Value, ETA_Mpp_100.Value, ETA_Mpp_20.Value);
                        OutPDCTest.NewValue = psc;
                        OutSTCPower.NewValue = customY;
                        loop++;
                        result = SimulationStatus.PartStepFinished;
                    }
                    break;
                case 1:
                    // Phase 1 waits for the AC-side power limit; loop stays at 1 until it arrives.
                    customZ = 1.0;
                    if (InPDCmaxACAbregelung.NewValueAvailable)
                    {
                        abregelungPAC = false;
                        // If the limit equals psc within 1e-6, the phase-0 point is kept and
                        // abregelungPAC stays false.
                        if (!(Math.Abs(InPDCmaxACAbregelung.NewValue - psc) < 1E-06))
                        {
                            LinearInterpolation linearInterpolation2 = new LinearInterpolation(InKennlinie.NewValue.xWerte, InKennlinie.NewValue.yWerte);
                            if (Leistungsoptimierer.Value)
                            {
                                // A NaN limit leaves the factor at 1 and, since it is also passed
                                // as maxPower, turns off the power check.
                                if (double.IsNaN(InPDCmaxACAbregelung.NewValue))
                                {
                                    customZ = 1.0;
                                }
                                else
                                {
                                    // Scales currents so the unconstrained maximum matches the
                                    // limit, e.g. a limit of 4000 W with pdc 5000 W gives 0.8.
                                    customZ = InPDCmaxACAbregelung.NewValue / pdc * kofL;
                                }
                                for (int i = 0; i < linearInterpolation2.yWerte.Length; i++)
                                {
                                    linearInterpolation2.yWerte[i] *= customZ;
                                }
                            }
                            // abregelungP is not passed here, so it keeps its phase-0 value.
                            double[] operatingPoint = FindOperatingPoint(linearInterpolation2, no, Uwr_min.Value, Uwr_max.Value, I_DC_max.Value, InPDCmaxACAbregelung.NewValue, ref abregelungI, ref abregelungPAC);
                            UdcM = operatingPoint[0];
                            PdcM = operatingPoint[1];
                            if (!double.IsNaN(InPDCmaxACAbregelung.NewValue))
                            {
                                if (customZ < 1.0)
                                {
                                    abregelungPAC = true;
                                    abregelungI = false;
                                }
                            }
                        }
                        OutIFeld.NewValue = PdcM;
                        OutPPoptimizerAbregelung.NewValue = customZ;
                        OutUDC.NewValue = UdcM;
                        // The output current is the field current derated by the efficiency; Ea
                        // books the DC energy before this derating and Eb after it.
                        double outputCurrent = PdcM * GetEfficiency(UdcM, InKennlinie.NewValue.GetY(UdcM), P_DC_Nenn.Value, ETA_Mpp_100.Value, ETA_Mpp_20.Value);
                        OutIDC.NewValue = outputCurrent;
                        // AC curtailment only counts when neither current nor power curtailment is
                        // flagged.
                        abregelungPAC = (abregelungPAC && !abregelungI && !abregelungP);
                        bool voltageLimited = !abregelungI && !abregelungP && !abregelungPAC;
                        Ea.NewValue = UdcM * PdcM * info.StepSize;
                        // Energy lost per step is the gap between the unconstrained maximum and
                        // the chosen point; it goes to each flagged loss port, and to the voltage
                        // port when no flag is set.
                        double lostEnergy = (pdc - UdcM * PdcM) * info.StepSize;
                        EverlustAbregelungU.NewValue = ((!voltageLimited) ? 0.0 : lostEnergy);
                        EverlustAbregelungI.NewValue = ((!abregelungI) ? 0.0 : lostEnergy);
                        EverlustAbregelungP.NewValue = ((!abregelungP) ? 0.0 : lostEnergy);
                        EverlustAbregelungPAC.NewValue = ((!abregelungPAC) ? 0.0 : lostEnergy);
                        Eb.NewValue = UdcM * outputCurrent * info.StepSize;
                        loop = 0;
                        result = SimulationStatus.FinishedTimeStep;
                    }
                    break;
            }
            return result;
        }
    }
}
