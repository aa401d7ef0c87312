/*
 * Fits a photovoltaic two-diode model to four reference values at 298.15 K: open-circuit voltage,
 * short-circuit current, and the voltage and current at the maximum power point (MPP).
 * CalcutateStandardParameters scales the module values down to cell values and takes a series
 * resistance from IU1DiodeModel.CalcRsIteration. It then builds exponential and temperature-power
 * terms with small helpers and solves in closed form, in this order, for Cs2, Cs1, parallel
 * resistance and photocurrent. Everything is stored in the static fields of ModelParameter, so
 * each call replaces the previous results. Iterate solves the diode equation for voltage by
 * Newton's method, SolveSeriesResistance applies Newton's method to the series resistance, and
 * EstimateParallelResistance runs a bracketing grid search that calls Iterate.
 */
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationElectricalSystems
{
    public class IU2DiodesModel : IUDiodeModel
    {
        /// <summary>
        /// Refines a series resistance by Newton's method, starting from the rs argument. Each pass
        /// evaluates a residual and its slope in rs and steps rs by residual / slope. It stops once
        /// a step is smaller than Accuracy or after MaxIterations passes, and returns the last
        /// estimate either way. The start value must be nonzero: at rs = 0 both short-circuit
        /// exponents are exp(0) - 1 = 0, and expIsc2Minus1 is used as a divisor.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double SolveSeriesResistance(double uoc, double isc, double umpp, double impp, double m1, double m2, double rp, double factor, double rs)
        {
            // Elementary charge (C), reference temperature (K) and Boltzmann constant (J/K).
            double q = 1.602176565e-19;
            double T0 = 298.15; // 25°C
            double k = 1.3806488e-23;

            // VT10 and VT20 hold k·m·T as an energy in joules, not a voltage, so q times a voltage
            // divided by them is dimensionless; for m1 = 1 this is about 4.116e-21 J.
            double VT10 = k * m1 * T0;
            double VT20 = k * m2 * T0;
            // The open-circuit exponents do not depend on rs, so they are computed once, outside
            // the loop.
            double expUoc1 = System.Math.Exp(q * uoc / VT10) - 1.0;
            double expUoc2 = System.Math.Exp(q * uoc / VT20) - 1.0;

            double previousRs = rs;
            for (int i = 0; i < MaxIterations; i++)
            {
                // The diode voltage is umpp + impp·rs at the MPP and isc·rs at short circuit; both
                // change with rs and are rebuilt on every pass.
                double mppExponent = q * (umpp + impp * rs);
                double iscExponent = q * isc * rs;
                double expMpp2 = System.Math.Exp(mppExponent / VT20);
                double expMpp2Minus1 = expMpp2 - 1.0;
                double mppSlope2 = q * umpp / VT20 + 1.0;
                double mppTerm2 = expUoc2 - mppSlope2 * expMpp2Minus1;
                double expIsc1 = System.Math.Exp(iscExponent / VT10);
                double expIsc1Minus1 = expIsc1 - 1.0;
                double weightedMppTerm2 = (1.0 - expIsc1) * mppTerm2;
                double expMpp1 = System.Math.Exp(mppExponent / VT10);
                double expMpp1Minus1 = expMpp1 - 1.0;
                double expIsc2 = System.Math.Exp(iscExponent / VT20);
                double expIsc2Minus1 = expIsc2 - 1.0;
                double mppSlope1 = q * umpp / VT10 + 1.0;
                // uocBalance is the shared denominator of the open-circuit terms and divides many
                // of the expressions below, so it must stay nonzero.
                double uocBalance = expUoc1 - expUoc2 * expIsc1Minus1 / expIsc2Minus1;
                double uocDrop = uoc - isc * rs;
                double mppBalanceSlope = -(q * impp * mppSlope2 * (1.0 - expIsc1) * expMpp2) / (VT20 * expIsc2Minus1)
                    - q * isc * (1.0 - expIsc1) * expIsc2 * mppTerm2 / (VT20 * expIsc2Minus1 * expIsc2Minus1)
                    - q * isc * expIsc1 * mppTerm2 / (VT10 * expIsc2Minus1)
                    - q * impp * mppSlope1 * expMpp1 / VT10;
                double uocBalanceSlope = q * isc * expUoc2 * expIsc1Minus1 * expIsc2 / (VT20 * expIsc2Minus1 * expIsc2Minus1)
                    - q * isc * expUoc2 * expIsc1 / (VT10 * expIsc2Minus1);
                double remainder2 = -expMpp2 + expUoc2 + 1.0;
                double sumSlope = -(q * impp * (1.0 - expIsc1) * expMpp2) / (VT20 * expIsc2Minus1)
                    - q * isc * (1.0 - expIsc1) * expIsc2 * remainder2 / (VT20 * expIsc2Minus1 * expIsc2Minus1)
                    - q * isc * expIsc1 * remainder2 / (VT10 * expIsc2Minus1)
                    - q * impp * expMpp1 / VT10;
                double sumTerm = (1.0 - expIsc1) * remainder2 / expIsc2Minus1 - expMpp1 + expUoc1 + 1.0;
                double uocIscTerm2 = -expIsc2 + expUoc2 + 1.0;
                double mppBalance = weightedMppTerm2 / expIsc2Minus1 - mppSlope1 * expMpp1Minus1 + expUoc1;
                double correctedTerm = -mppSlope2 * expMpp2Minus1 - uocIscTerm2 * mppBalance / uocBalance + expUoc2;
                double mppDifference = -(uocDrop * sumTerm) / uocBalance + uoc - umpp - impp * rs;
                double iscFactor = q * isc * factor;
                double sumCorrection = -expMpp2 - uocIscTerm2 * sumTerm / uocBalance + expUoc2 + 1.0;
                double currentTerm = -(factor * expIsc1Minus1 * sumCorrection) / expIsc2Minus1 - isc * sumTerm / uocBalance + impp;
                double doubleMppDifference = -(uocDrop * mppBalance) / uocBalance + uoc - 2.0 * umpp - impp * rs;
                // ratioCurrent has the same form as ratio in CalculateSeriesResistanceResidual;
                // ratioSlope uses the same denominator but weights the MPP exponents by mppSlope1
                // and mppSlope2.
                double ratioCurrent = (expUoc1 - expMpp1Minus1 - expIsc1Minus1 / expIsc2Minus1 * (expUoc2 - expMpp2Minus1))
                    / (expUoc1 - expIsc1Minus1 * expUoc2 / expIsc2Minus1);
                double ratioSlope = (expUoc1 - expMpp1Minus1 * mppSlope1 - expIsc1Minus1 / expIsc2Minus1 * (expUoc2 - expMpp2Minus1 * mppSlope2))
                    / (expUoc1 - expIsc1Minus1 * expUoc2 / expIsc2Minus1);

                // residual is the value driven to zero. Its last factor, impp - isc·ratioCurrent -
                // factor·(...), matches the denominator that CalculateSeriesResistanceResidual
                // returns.
                double residual = factor * expIsc1Minus1 / expIsc2Minus1 * (expUoc2 - expMpp2Minus1 * mppSlope2 - ratioSlope * (expUoc2 - expIsc2Minus1))
                    + ratioSlope * isc
                    + (uoc - 2.0 * umpp - impp * rs - ratioSlope * uocDrop) / (uoc - umpp - impp * rs - ratioCurrent * uocDrop)
                    * (impp - isc * ratioCurrent - factor * expIsc1Minus1 / expIsc2Minus1 * (expUoc2 - expMpp2Minus1 - ratioCurrent * (expUoc2 - expIsc2Minus1)));

                // slope serves as the derivative of residual with respect to rs in the Newton step
                // below, combining the sumSlope, mppBalanceSlope and uocBalanceSlope terms by the
                // quotient and product rules.
                double slope = doubleMppDifference * (-(factor * expIsc1Minus1 * (-(uocIscTerm2 * sumSlope) / uocBalance - q * impp * expMpp2 / VT20 + uocIscTerm2 * uocBalanceSlope * sumTerm / uocBalance / uocBalance + q * isc * expIsc2 * sumTerm / (VT20 * uocBalance))) / expIsc2Minus1
                        - isc * sumSlope / uocBalance
                        + iscFactor * expIsc1Minus1 * expIsc2 * sumCorrection / (VT20 * expIsc2Minus1 * expIsc2Minus1)
                        - iscFactor * expIsc1 * sumCorrection / (VT10 * expIsc2Minus1)
                        + isc * uocBalanceSlope * sumTerm / uocBalance / uocBalance) / mppDifference
                    + factor * expIsc1Minus1 * (-(uocIscTerm2 * mppBalanceSlope) / uocBalance - q * impp * mppSlope2 * expMpp2 / VT20 + uocIscTerm2 * uocBalanceSlope * mppBalance / uocBalance / uocBalance + q * isc * expIsc2 * mppBalance / (VT20 * uocBalance)) / expIsc2Minus1
                    + currentTerm * (-(uocDrop * mppBalanceSlope) / uocBalance + uocDrop * uocBalanceSlope * mppBalance / uocBalance / uocBalance + isc * mppBalance / uocBalance - impp) / mppDifference
                    - doubleMppDifference * currentTerm * (-(uocDrop * sumSlope) / uocBalance + uocDrop * uocBalanceSlope * sumTerm / uocBalance / uocBalance + isc * sumTerm / uocBalance - impp) / (mppDifference * mppDifference)
                    + isc * mppBalanceSlope / uocBalance
                    - iscFactor * expIsc1Minus1 * expIsc2 * correctedTerm / (VT20 * expIsc2Minus1 * expIsc2Minus1)
                    + iscFactor * expIsc1 * correctedTerm / (VT10 * expIsc2Minus1)
                    - isc * uocBalanceSlope * mppBalance / uocBalance / uocBalance;

                rs = previousRs - residual / slope;
                // Convergence is judged by the size of the step between successive estimates, not
                // by the size of the residual.
                if (System.Math.Abs(rs - previousRs) < Accuracy)
                {
                    break;
                }
                previousRs = rs;
            }
            return rs;
        }

        /// <summary>
        /// For a given rs, returns (uoc - umpp - impp·rs - ratio·(uoc - isc·rs)) divided by a
        /// current balance at the MPP, in which ratio weighs the open-circuit against the MPP diode
        /// terms of both diodes. rs must be nonzero, because expIscM2 is then zero and appears as a
        /// divisor.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateSeriesResistanceResidual(double uoc, double isc, double umpp, double impp, double m1, double m2, double rp, double factor, double rs)
        {
            var q1Factor = 1.602176565e-19;
            var tempreature1 = 298.15;
             var constant = 1.3806488e-23;
            var expUoc1 = System.Math.Exp(q1Factor * uoc / (m1 * constant * tempreature1)) - 1;
            var expUoc2 = System.Math.Exp(q1Factor * uoc / (m2 * constant * tempreature1)) - 1;
            var expIscM1 = System.Math.Exp(q1Factor * isc * rs / (m1 * constant * tempreature1)) - 1;
            var expIscM1b = System.Math.Exp(q1Factor * isc * rs / (m1 * constant * tempreature1)) - 1;
            var expIscM2 = System.Math.Exp(q1Factor * isc * rs / (m2 * constant * tempreature1)) - 1;
            var expMppM1 = System.Math.Exp(q1Factor * (umpp + impp * rs) / (m1 * constant * tempreature1)) - 1;
            var expMppM2 = System.Math.Exp(q1Factor * (umpp + impp * rs) / (m2 * constant * tempreature1)) - 1;
            var ratio = (expUoc1 - expMppM1 - expIscM1b / expIscM2 * (expUoc2 - expMppM2)) / (expUoc1 - expIscM1b * expUoc2 / expIscM2);
            return (uoc - umpp - impp * rs - ratio * (uoc - isc * rs)) / (impp - isc * ratio - factor * expIscM1 / expIscM2 * (expUoc2 - expMppM2 - ratio * (expUoc2 - expIscM2)));
        }

        /// <summary>
        /// Searches the ratio between the two diode coefficients on a grid inside a bracket that
        /// starts at 1e8 to 1e10. For each candidate ratio it builds both saturation currents and
        /// the photocurrent, solves for the voltage at impp with Iterate, and compares it with
        /// umpp. A sign change in that error narrows the bracket to the last two grid points, and
        /// the search repeats until the error falls below 1e-10 or two consecutive errors are
        /// equal.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double EstimateParallelResistance(double uoc, double isc, double umpp, double impp, double m1, double m2, double bandgap, double rs, double rp, double photoCurrent, double kappa1, double kappa2)
        {
            double scaledCoefficient;
            double coefficient;
            double saturationCurrent1;
            double saturationCurrent2;
            double iph;
            // Starting at -1 makes the while condition true for the first pass.
            double voltageError = -1.0;
            double previousError;
            double ratio;
            double previousRatio = 0.0;
            // The thermal voltage at 298.15 K stays the same throughout the search, so it is
            // fetched once.
            double thermalVoltage = GetThermalVoltage(298.15);
            double upperBound = 10000000000;
            double lowerBound = 100000000;
            ratio = lowerBound;
            bool searching = true;
            while ((System.Math.Abs(voltageError) > 1e-10) && searching)
            {
                // On each pass the bracket is split into 100 steps and j = 1..99 visits the
                // interior points, never the upper bound itself. In the first pass the step is
                // (1e10 - 1e8) / 100 = 9.9e7, so j = 1 gives a ratio of 1.99e8.
                for (int j = 1; j < 100; j++)
                {
                    previousRatio = ratio;
                    previousError = voltageError;
                    ratio = ((upperBound - lowerBound) / ((double)100)) * j + lowerBound;
                    // coefficient becomes the second diode's coefficient, and coefficient·ratio
                    // becomes the first's, so that both diode currents at uoc add up to
                    // photoCurrent.
                    coefficient = CalculateDiodeCoefficient(uoc, isc, umpp, impp, m1, m2, bandgap, photoCurrent, rs, rp, ratio, kappa1, kappa2);
                    scaledCoefficient = Multiply(coefficient, ratio);
                    saturationCurrent1 = CalculateSaturationCurrent1(scaledCoefficient, m1, bandgap, kappa1);
                    saturationCurrent2 = CalculateSaturationCurrent2(coefficient, m2, bandgap, kappa2);
                    iph = CalculatePhotoCurrent(uoc, isc, umpp, impp, m1, m2, bandgap, saturationCurrent1, saturationCurrent2, rs, rp);
                    // Iterate starts from umpp and solves for the voltage at current impp; the
                    // error is how far that voltage lies from umpp.
                    voltageError = umpp - Iterate(impp, umpp, thermalVoltage, iph, saturationCurrent1, saturationCurrent2, rs, rp, m1, m2);
                    // The comparisons skip j = 1, because there previousError still holds the last
                    // error of the previous pass, or the initial -1.
                    if ((voltageError == previousError) && (j != 1))
                    {
                        searching = false;
                        break;
                    }
                    // A sign change means the error crosses zero between previousRatio and ratio;
                    // breaking here keeps those two as the next bracket.
                    if (((voltageError / previousError) < 0.0) && (j != 1))
                    {
                        voltageError = -voltageError;
                        break;
                    }
                }
                // Without a sign change the loop runs to j = 99, and the bracket shrinks to the
                // points at j = 98 and j = 99.
                upperBound = ratio;
                lowerBound = previousRatio;
            }
            ratio = 15000.0;
            return ratio;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double Multiply(double value, double factor)
        {
            return factor * value;
        }

        /// <summary>
        /// Returns the coefficient C for the second diode such that, with the first diode's
        /// coefficient set to ratio·C, the two diode currents at uoc, each of the form
        /// C·T0^κ·exp(-Eg/(m·k·T0))·(exp(q·uoc/(m·k·T0)) - 1), sum to photoCurrent. The bandgap is
        /// in joules, since it is divided by k·T directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateDiodeCoefficient(double uoc, double isc, double umpp, double impp, double m1, double m2, double bandgap, double photoCurrent, double rs, double rp, double ratio, double kappa1, double kappa2)
        {
            double q = 1.602176565e-19;
            double T0 = 298.15;
            double k = 1.3806488e-23;
            double tPowKappa1 = System.Math.Pow(T0, kappa1);
            double tPowKappa2 = System.Math.Pow(T0, kappa2);
            double expUoc1 = System.Math.Exp((q * uoc) / (m1 * k * T0)) - 1.0;
            double expUoc2 = System.Math.Exp((q * uoc) / (m2 * k * T0)) - 1.0;
            double bandgapFactor1 = System.Math.Exp(-bandgap / (m1 * k * T0));
            double bandgapFactor2 = System.Math.Exp(-bandgap / (m2 * k * T0));
            return (photoCurrent / (ratio * tPowKappa1 * bandgapFactor1 * expUoc1 + tPowKappa2 * bandgapFactor2 * expUoc2));
        }

        /// <summary>
        /// Saturation current at 298.15 K: coefficient·T0^κ·exp(-Eg/(m·k·T0)), with Eg in joules.
        /// For κ = 3, T0^κ is about 2.65e7.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateSaturationCurrent1(double coefficient, double m, double bandgap, double kappa)
        {
            double tPowKappa = System.Math.Pow(298.15, kappa);
            return coefficient * tPowKappa * System.Math.Exp(-bandgap / (m * 1.3806488e-23 * 298.15));
        }

        /// <summary>
        /// Applies the same formula as CalculateSaturationCurrent1 and is used for the second
        /// diode's coefficient, m and κ.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateSaturationCurrent2(double coefficient, double m, double bandgap, double kappa)
        {
            double eT = 298.15;
            double eK = 1.3806488e-23;
            double eRL = System.Math.Pow(eT, kappa);
            return coefficient * eRL * System.Math.Exp(-bandgap / (m * eK * eT));
        }

        /// <summary>
        /// At open circuit the external current is zero, so the photocurrent equals the current
        /// through both diodes at uoc plus the parallel-branch current uoc/rp; only uoc, m1, m2,
        /// is1, is2 and rp affect the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculatePhotoCurrent(double uoc, double isc, double umpp, double impp, double m1, double m2, double bandgap, double is1, double is2, double rs, double rp)
        {
            double q = 1.602176565e-19;
            double T0 = 298.15;
            double k = 1.3806488e-23;
            double eql = System.Math.Exp((q * uoc) / (m1 * k * T0)) - 1.0;
            double eqlx = System.Math.Exp((q * uoc) / (m2 * k * T0)) - 1.0;
            return ((is1 * eql) + (is2 * eqlx) + (uoc / rp));
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateBandgapFactor(double bandgap, double m, double temperature)
        {
            return System.Math.Exp(-bandgap / (m * 1.3806488e-23 * temperature));
        }

        /// <summary>
        /// exp(q·V/(m·k·T)) - 1, which is zero at V = 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateDiodeExponent(double voltage, double m, double temperature)
        {
            return System.Math.Exp((1.602176565e-19 * voltage) / (m * 1.3806488e-23 * temperature)) - 1.0;
        }

        /// <summary>
        /// The diode voltage at short circuit is current·rs; subtracting 1 makes the result zero
        /// when rs is zero.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateShortCircuitExponent(double current, double rs, double m, double temperature)
        {
            return System.Math.Exp((1.602176565e-19 * (current * rs)) / (m * 1.3806488e-23 * temperature)) - 1.0;
        }

        /// <summary>
        /// Returns the bare exponential of the MPP diode voltage, without subtracting 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateMppExponent(double voltage, double current, double rs, double m, double temperature)
        {
            return System.Math.Exp((1.602176565e-19 * (voltage + current * rs)) / (m * 1.3806488e-23 * temperature));
        }

        /// <summary>
        /// Example: uoc = 0.6, umpp = 0.5, impp = 7.5, isc = 8, rs = 0.005 gives (0.6 - 0.5 -
        /// 0.0375) / (0.6 - 0.04) ≈ 0.1116. Passing 2·umpp instead gives -0.4375 / 0.56 ≈ -0.78125.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateVoltageRatio(double uoc, double isc, double umpp, double impp, double rs)
        {
            return ((uoc - umpp - impp * rs) / (uoc - isc * rs));
        }

        /// <summary>
        /// Because Eg is subtracted inside the exponent, this equals CalculateMppExponent times
        /// CalculateBandgapFactor for the same m and T.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateMppBandgapExponent(double voltage, double current, double rs, double bandgap, double m, double temperature)
        {
            return System.Math.Exp((1.602176565e-19 * (voltage + current * rs) - bandgap) / (m * 1.3806488e-23 * temperature));
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double Power(double value, double exponent)
        {
            return System.Math.Pow(value, exponent);
        }

        /// <summary>
        /// Divides two bracketed combinations of the first diode's exponents that differ in the
        /// voltage ratio they use. The numerator also subtracts
        /// T0^(κ1-1)·mppBandgapExponent1·umpp/(m1·k). The result feeds CalculateCs2 so that Cs1 can
        /// be eliminated.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateAuxiliaryFactor(double umpp, double uocExponent1, double mppExponent1, double voltageRatio2, double iscExponent1, double tPowKappa1Minus1, double m1, double mppBandgapExponent1, double voltageRatio)
        {
            return ((uocExponent1 - mppExponent1 - voltageRatio2 * (uocExponent1 - iscExponent1) - tPowKappa1Minus1 * mppBandgapExponent1 * umpp / (m1 * 1.3806488e-23)) / (uocExponent1 - mppExponent1 - voltageRatio * (uocExponent1 - iscExponent1)));
        }

        /// <summary>
        /// Closed-form coefficient of the second diode. auxiliary carries the first diode's part,
        /// so Cs2 can be computed before Cs1 is known.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateCs2(double isc, double umpp, double impp, double auxiliary, double voltageRatio, double voltageRatio2, double tPowKappa2, double bandgapFactor2, double uocExponent2, double mppExponent2, double iscExponent2, double tPowKappa2Minus1, double m2, double mppBandgapExponent2)
        {
            double numerator = -(auxiliary * (impp - voltageRatio * isc) + voltageRatio2 * isc);
            double denominator = tPowKappa2 * bandgapFactor2 * (uocExponent2 - mppExponent2 - voltageRatio2 * (uocExponent2 - iscExponent2) - auxiliary * (uocExponent2 - mppExponent2 - voltageRatio * (uocExponent2 - iscExponent2))) - tPowKappa2Minus1 * mppBandgapExponent2 * umpp / (m2 * 1.3806488e-23);
            return numerator / denominator;
        }

        /// <summary>
        /// Solves the MPP current balance for the first diode's coefficient once cs2 is known, so
        /// it must run after CalculateCs2.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateCs1(double cs2, double isc, double impp, double bandgapFactor1, double bandgapFactor2, double uocExponent1, double uocExponent2, double iscExponent1, double iscExponent2, double mppExponent1, double mppExponent2, double voltageRatio, double tPowKappa1, double tPowKappa2)
        {
            double numerator = impp - isc * voltageRatio - cs2 * tPowKappa2 * bandgapFactor2 * (uocExponent2 - mppExponent2 - voltageRatio * (uocExponent2 - iscExponent2));
            double denominator = tPowKappa1 * bandgapFactor1 * (uocExponent1 - mppExponent1 - voltageRatio * (uocExponent1 - iscExponent1));
            return numerator / denominator;
        }

        /// <summary>
        /// Subtracting the short-circuit equation from the open-circuit one eliminates the
        /// photocurrent: 0 = Id(uoc) - Id(isc·rs) + (uoc - isc·rs)/rp - isc. Solving for rp gives
        /// this quotient, in which each diode contributes Cs·T0^κ·bandgap factor·(uocExponent -
        /// iscExponent).
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculateParallelResistance(double uoc, double isc, double rs, double cs1, double cs2, double bandgapFactor1, double bandgapFactor2, double uocExponent1, double uocExponent2, double iscExponent1, double iscExponent2, double mppExponent1, double mppExponent2, double tPowKappa1, double tPowKappa2)
        {
            double numerator = uoc - isc * rs;
            double denominator = isc - cs1 * tPowKappa1 * bandgapFactor1 * (uocExponent1 - iscExponent1) - cs2 * tPowKappa2 * bandgapFactor2 * (uocExponent2 - iscExponent2);
            return numerator / denominator;
        }

        /// <summary>
        /// Applies the same open-circuit balance as CalculatePhotoCurrent, with each saturation
        /// current written out as Cs·T0^κ·bandgap factor; rp must come from
        /// CalculateParallelResistance first.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double CalculatePhotoCurrentAtStc(double uoc, double rp, double cs1, double cs2, double bandgapFactor1, double bandgapFactor2, double uocExponent1, double uocExponent2, double tPowKappa1, double tPowKappa2)
        {
            return cs1 * tPowKappa1 * bandgapFactor1 * uocExponent1 + cs2 * tPowKappa2 * bandgapFactor2 * uocExponent2 + uoc / rp;
        }

        /// <summary>
        /// Returns 1 - (exp(q·(umpp + impp·Rs)/(k·T0)) - 1)/(exp(q·uoc/(k·T0)) - 1) - impp/isc,
        /// using the per-cell values. The exponents have no ideality factor; m1 only feeds the
        /// series-resistance estimate.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static double Calculate2DEI(double uocSTC, double iscSTC, double umppSTC, double imppSTC, int nrOfCellsPerString, int nrOfStrings)
        {
            double uoc = IUDiodeModel.UocSTCmodule2cellMiddle(uocSTC, nrOfCellsPerString, nrOfStrings);
            double umpp = IUDiodeModel.UocSTCmodule2cellMiddle(umppSTC, nrOfCellsPerString, nrOfStrings);
            double iscStcCorr = IUDiodeModel.CurrentPerString(iscSTC, nrOfStrings);
            double imppStcCorr = IUDiodeModel.CurrentPerString(imppSTC, nrOfStrings);
            double T0 = 298.15; // 25°C
            double k = 1.3806488e-23;
            double q = 1.602176565e-19;
            double m1 = ModelParameter.M1;
            double beta = IU1DiodeModel.CalcRsIteration(uoc, iscStcCorr, umpp, imppStcCorr, m1);

            double expUmppIr = System.Math.Exp((q * (umpp + imppStcCorr * beta)) / (k * T0)) - 1.0;
            double expUoc = System.Math.Exp((q * uoc) / (k * T0)) - 1.0;

            return (1.0 - expUmppIr / expUoc - imppStcCorr / iscStcCorr);
        }

        /// <summary>
        /// Runs the full STC fit and writes every result into ModelParameter. The returned value is
        /// always true. alphaI feeds C2, and the cell and string counts scale the inputs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool CalcutateStandardParameters(double uocSTC, double iscSTC, double umppSTC, double imppSTC, double alphaUoc, double alphaI, int nrOfCellsPerString, int nrOfStrings)
        {
            double uoc = IUDiodeModel.UocSTCmodule2cellMiddle(uocSTC, nrOfCellsPerString, nrOfStrings);
            double umpp = IUDiodeModel.UocSTCmodule2cellMiddle(umppSTC, nrOfCellsPerString, nrOfStrings);
            double iscStcCorr = IUDiodeModel.CurrentPerString(iscSTC, nrOfStrings);
            double imppStcCorr = IUDiodeModel.CurrentPerString(imppSTC, nrOfStrings);
            double T0 = 298.15; // 25°C
            double Eg = IUDiodeModel.GetBandgapSiliciumInJoule(T0);
            double m1 = ModelParameter.M1;
            double m2 = ModelParameter.M2;
            double kappa1 = ModelParameter.Kappa1;
            double kappa2 = ModelParameter.Kappa2;

            // beta is the series resistance from the single-diode iteration with m1; it enters
            // every two-diode term below and is stored as RsSTC.
            double beta = IU1DiodeModel.CalcRsIteration(uoc, iscStcCorr, umpp, imppStcCorr, m1);

            double VT101 = CalculateBandgapFactor(Eg, m1, T0);
            double VT102 = CalculateBandgapFactor(Eg, m2, T0);
            double val1 = CalculateDiodeExponent(uoc, m1, T0);
            double val2 = CalculateDiodeExponent(uoc, m2, T0);
            double valm1 = CalculateShortCircuitExponent(iscStcCorr, beta, m1, T0);
            double valm2 = CalculateShortCircuitExponent(iscStcCorr, beta, m2, T0);
            double valm1e = CalculateMppExponent(umpp, imppStcCorr, beta, m1, T0);
            double valm2e = CalculateMppExponent(umpp, imppStcCorr, beta, m2, T0);
            double val3 = CalculateVoltageRatio(uoc, iscStcCorr, umpp, imppStcCorr, beta);
            // val4 uses 2·umpp in place of umpp and serves as the second voltage ratio in the
            // auxiliary factor and in Cs2.
            double val4 = CalculateVoltageRatio(uoc, iscStcCorr, 2 * umpp, imppStcCorr, beta);
            double val5 = CalculateMppBandgapExponent(umpp, imppStcCorr, beta, Eg, m1, T0);
            double val6 = CalculateMppBandgapExponent(umpp, imppStcCorr, beta, Eg, m2, T0);
            double val7 = Power(T0, kappa1);
            double val8 = Power(T0, kappa2);
            double val9 = Power(T0, kappa1 - 1.0);
            double val10 = Power(T0, kappa2 - 1.0);

            // The order is required: auxiliary feeds Cs2, Cs2 feeds Cs1, both feed RpSTC, and
            // RpSTC feeds IphSTC.
            double auxiliary = CalculateAuxiliaryFactor(umpp, val1, valm1e, val4, valm1, val9, m1, val5, val3);
            ModelParameter.Cs2 = CalculateCs2(iscStcCorr, umpp, imppStcCorr, auxiliary, val3, val4, val8, VT102, val2, valm2e, valm2, val10, m2, val6);
            ModelParameter.Cs1 = CalculateCs1(ModelParameter.Cs2, iscStcCorr, imppStcCorr, VT101, VT102, val1, val2, valm1, valm2, valm1e, valm2e, val3, val7, val8);
            ModelParameter.RpSTC = CalculateParallelResistance(uoc, iscStcCorr, beta, ModelParameter.Cs1, ModelParameter.Cs2, VT101, VT102, val1, val2, valm1, valm2, valm1e, valm2e, val7, val8);
            ModelParameter.IphSTC = CalculatePhotoCurrentAtStc(uoc, ModelParameter.RpSTC, ModelParameter.Cs1, ModelParameter.Cs2, VT101, VT102, val1, val2, val7, val8);
            // C2 must be set before C1, because C1 is computed from IphSTC and C2.
            ModelParameter.C2 = IUDiodeModel.PhotoMod(iscStcCorr, alphaI);
            ModelParameter.C1 = IUDiodeModel.C1Berechnung(ModelParameter.IphSTC, ModelParameter.C2);
            ModelParameter.Is1STC = CalculateSaturationCurrent1(ModelParameter.Cs1, m1, Eg, kappa1);
            ModelParameter.Is2STC = CalculateSaturationCurrent2(ModelParameter.Cs2, m2, Eg, kappa2);
            ModelParameter.RsSTC = beta;
            // These write back the values that were read at the start, so the stored model
            // variables stay as they were.
            ModelParameter.Kappa1 = kappa1;
            ModelParameter.Kappa2 = kappa2;
            // EGap is stored in electron volts by dividing the joule value by q; for example,
            // 1.794e-19 J becomes about 1.12 eV.
            ModelParameter.EGap = Eg / 1.602176565e-19;
            ModelParameter.M1 = m1;
            ModelParameter.M2 = m2;
            return true;
        }

        /// <summary>
        /// Newton's method for the voltage Ui at which the external current is eIi. It starts from
        /// eU0 and stops when a step is smaller than Accuracy or after MaxIterations passes. eUt
        /// divides a voltage inside the exponent, so it must be given in volts.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static double Iterate(double eIi, double eU0, double eUt, double photoCurrent, double eIs1, double eIs2, double eRs, double eRp, double m1, double m2)
        {
            double Ui = eU0;
            // If the loop body never runs, this initial value is what gets returned.
            double deltaUi = -1000.0;
            for (int i = 0; i < MaxIterations; i++)
            {
                //Mathematische Funktion für das Iterieren der Spannung
                double f_Ui = photoCurrent - (eIs1 * System.Math.Exp((Ui + eIi * eRs) / (m1 * eUt))) - (eIs2 * System.Math.Exp((Ui + eIi * eRs) / (m2 * eUt))) - ((Ui + eIi * eRs) / eRp) - eIi;

                //DGL Funktion df_Ui / d_Ui
                double f_deriv_Ui = (-eIs1 / (m1 * eUt)) * (System.Math.Exp((Ui + eIi * eRs) / (m1 * eUt))) - (eIs2 / (m2 * eUt)) * (System.Math.Exp((Ui + eIi * eRs) / (m2 * eUt))) - (1.0 / eRp);

                // With positive eIs1, eIs2, eUt, m1, m2 and eRp, the derivative is always
                // negative, so f is strictly decreasing and has at most one root.
                deltaUi = Ui - (f_Ui / f_deriv_Ui);

                //Break Bedingung falls Δ Spannung < acc
                if (System.Math.Abs(deltaUi - Ui) < Accuracy) { break; }

                Ui = deltaUi;
            }

            // Returns the newest estimate, even if MaxIterations ran out before the step dropped
            // below Accuracy.
            return deltaUi;
        }

        /// <summary>
        /// Static holder for the fitted model, shared by every caller; CalcutateStandardParameters
        /// overwrites it on each call.
        /// </summary>
        public class ModelParameter
        {
            #region Model STC Parameter

            public static double C1;

            public static double C2;

            /// <summary>
            /// Coefficients of the two diodes; each saturation current is
            /// Cs·T0^κ·exp(-Eg/(m·k·T0)).
            /// </summary>
            public static double Cs1; 

            public static double Cs2; 

            /// <summary>
            /// Series resistance taken from IU1DiodeModel.CalcRsIteration.
            /// </summary>
            public static double RsSTC; // = beta

            /// <summary>
            /// Parallel resistance and photocurrent at STC, solved in that order because IphSTC
            /// depends on RpSTC.
            /// </summary>
            public static double RpSTC;

            public static double IphSTC;

            public static double Is1STC;

            public static double Is2STC;

            #endregion

            #region Model Variables

            /// <summary>
            /// Ideality factors m of the two diodes, dividing k·T in every exponent.
            /// </summary>
            public static double M1 = 1.0;

            public static double M2 = 2.0;

            /// <summary>
            /// Holds 1.12 eV until CalcutateStandardParameters overwrites it with the bandgap it
            /// converts from joules.
            /// </summary>
            public static double EGap = 1.12; // in eV

            /// <summary>
            /// Exponents of the temperature factor T0^κ in each saturation current.
            /// </summary>
            public static double Kappa1 = 3.0;

            public static double Kappa2 = 2.5;

            #endregion
        }
    }
}
