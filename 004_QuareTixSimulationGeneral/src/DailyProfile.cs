/*
 * Uses the same scheme as the annual profile with a 24-hour period: a piecewise constant function
 * built from TimeSeries and Profile is integrated over each step and divided by its integral over
 * one day. That share drives three outputs: the share itself, the share per second of step length,
 * and the share scaled by the DailyDemand parameter. Initialise must run first, because it builds
 * the function and the daily divisor.
 */
using QuareTix.Simulation;
using QuareTix.SimulationGeneral.Methods;
using QuareTix.SimulationGeneral.Lang;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Creates a profile that is repeated every day
    /// </summary>
    public class DailyProfile : Component
    {
        #region Definitions
        private const int secondsOfADay = 24 * 60 * 60;
        #endregion

        #region Definition of Parameters

        /// <summary>
        /// The time stamps of the data of the day.
        /// </summary>
        public ParameterArray<int> TimeSeries;

        /// <summary>
        /// The profile corresponding to the time stamps.
        /// </summary>
        public ParameterArray<double> Profile;

        /// <summary>
        /// The daily demand.
        /// </summary>
        public Parameter<double> DailyDemand;
        #endregion

        #region Definition of in- and output ports
        public Port<double> Fraction;
        public Port<double> FractionPerSecond;
        public AveragePort Demand; 
        #endregion

        #region Implementation of interface

        public DailyProfile(string name, SimulationInfo info)
            : base(name, info)
        {
            TimeSeries = new ParameterArray<int>(this, "TimeSeries", TimeContext.Instance);
            Profile = new ParameterArray<double>(this, "Profile");
            DailyDemand = new Parameter<double>(this, "DailyDemand");

            Fraction = new Port<double>(this, "Fraction", info, Faktor0bis1.Instance, PortClassification.Output);
            FractionPerSecond = new Port<double>(this, "FractionPerSecond", info, Faktor0bis1.Instance, PortClassification.Output);
            Demand = new AveragePort(this, "Demand", info, CurrentContext.Instance, PortClassification.Output);
        }

        protected override void Initialise()
        {
            base.Initialise();

            this.piecewiseConstantFunction = new PiecewiseConstantFunction("PCFprofile", TimeSeries.Value.Length);
            this.piecewiseConstantFunction.SetAbscissa(TimeSeries.Value);
            this.piecewiseConstantFunction.SetOrdinate(Profile.Value);

            // Daily total used as the divisor; when steps tile one day, Fraction sums to 1 and
            // Demand sums to DailyDemand.
            this.integralOfDaily = this.piecewiseConstantFunction.GetIntegral(0, secondsOfADay);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.Successful;

            // Folds the truncated time into [0, 86400): 90000 becomes 3600 and -3600 becomes
            // 82800.
            int time1 = (int)info.SimulationTime;
            while (time1 < 0) time1 += DailyProfile.secondsOfADay;
            while (!(time1 < DailyProfile.secondsOfADay)) time1 -= DailyProfile.secondsOfADay;

            // The step end is formed from the folded start, and StepSize is added before the
            // truncating cast.
            int time2 = (int)(time1 + info.StepSize);

            double integral = this.piecewiseConstantFunction.GetIntegral(time1, time2);

            Fraction.NewValue = integral / this.integralOfDaily;
            // Example: a 900 s step holding 2% of the day's integral gives Fraction 0.02 and
            // FractionPerSecond 0.02 / 900, about 2.2e-5. With DailyDemand 50 it gives a Demand of
            // 1.0.
            FractionPerSecond.NewValue = integral / this.integralOfDaily / info.StepSize;
            Demand.NewValue = integral / this.integralOfDaily * DailyDemand.Value;

            return status;
        }

        private PiecewiseConstantFunction piecewiseConstantFunction;
        private double integralOfDaily;
        #endregion
    }
}
