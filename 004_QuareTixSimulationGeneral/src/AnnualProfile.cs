/*
 * Turns a yearly table of time stamps and values into the share of the year's total that falls
 * inside each simulation step. Initialise builds a piecewise constant function from the TimeSeries
 * and Profile parameters and stores its integral over one year. SimulateTimeStep folds the current
 * time into the year, integrates the function over the step and divides the result by that yearly
 * integral. Initialise must run before the first step, because both the function and the divisor
 * are set there.
 */
using QuareTix.Simulation;
using QuareTix.SimulationGeneral.Methods;
using QuareTix.SimulationGeneral.Lang;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Creates a profile that is repeated every year
    /// </summary>
    public class AnnualProfile : Component
    {
        #region Definitions
        /// <summary>
        /// 365 days of 86400 seconds, which is 31,536,000; the profile repeats with exactly this
        /// period, with no leap day.
        /// </summary>
        private const int secondsOfAYear = 365 * 24 * 60 * 60;
        #endregion

        #region Definition of Parameters

        /// <summary>
        /// The time stamps of the data of the year.
        /// </summary>
        public ParameterArray<int> TimeSeries;

        /// <summary>
        /// The profile corresponding to the time stamps.
        /// </summary>
        public ParameterArray<double> Profile;
        #endregion

        #region Definition of in- and output ports
        public Port<double> Fraction;
        #endregion

        #region Implementation of interface

        public AnnualProfile(string name, SimulationInfo info)
            : base(name, info)
        {
            TimeSeries = new ParameterArray<int>(this, "TimeSeries");
            Profile = new ParameterArray<double>(this, "Profile");
            Fraction = new Port<double>(this, "Fraction", info, CurrentContext.Instance, PortClassification.Output);
        }

        protected override void Initialise()
        {
            base.Initialise();

            this.piecewiseConstantFunction = new PiecewiseConstantFunction("PCFprofile", TimeSeries.Value.Length);
            this.piecewiseConstantFunction.SetAbscissa(TimeSeries.Value);
            this.piecewiseConstantFunction.SetOrdinate(Profile.Value);

            // Divisor for every step's Fraction, so steps that together cover one year add up to
            // 1.
            this.integralOfAnnual = this.piecewiseConstantFunction.GetIntegral(0, secondsOfAYear);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.Successful;

            // The cast truncates toward zero, and the two loops fold any time into [0,
            // 31,536,000). For example, -100 becomes 31,535,900.
            int time1 = (int)info.SimulationTime;
            while (time1 < 0) time1 += AnnualProfile.secondsOfAYear;
            while (!(time1 < AnnualProfile.secondsOfAYear)) time1 -= AnnualProfile.secondsOfAYear;

            // A step crossing the year end is split, and its remainder is integrated from the
            // year start.
            int time2 = (int)(time1 + info.StepSize);

            double integral;
            // Worked example: time1 = 31,535,000 with a 3600 s step gives time2 = 31,538,600, so
            // the integral is taken over [31,535,000, 31,536,000] plus [0, 2600]. A step that ends
            // exactly at the year end is not split.
            if (time2 > AnnualProfile.secondsOfAYear)
                integral = this.piecewiseConstantFunction.GetIntegral(time1, AnnualProfile.secondsOfAYear)
                    + this.piecewiseConstantFunction.GetIntegral(0, time2 - AnnualProfile.secondsOfAYear);
            else
                integral = this.piecewiseConstantFunction.GetIntegral(time1, time2);

            Fraction.NewValue = integral / this.integralOfAnnual;
            
            return status;
        }

        private PiecewiseConstantFunction piecewiseConstantFunction;
        private double integralOfAnnual;
        #endregion
    }
}
