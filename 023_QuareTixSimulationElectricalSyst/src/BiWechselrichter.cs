namespace QuareTix.SimulationElectricalSystems
{
    using QuareTix.Simulation;


    /// <summary>
    /// A BiWechselrichter component
    /// </summary>
    public class BiWechselrichter : Component
    {
        private MathHelpers.Spline efficiencyCurve;

        #region Parameters
        public Parameter<double> P_Standby;
        public Parameter<double> Nennleistung;
        public Parameter<double> I_AC_max;
        public ParameterArray<double> WK_y;
        public ParameterArray<double> WK_x;
        #endregion 

        private double inputCurrent;
        private double limitedCurrent;
        private double inputVoltage;
        private double outputCurrent;
        private double outputVoltage;
        private double inputPower;
        private double outputPower;

        #region InPorts
        public Port<double> InIa;
        public Port<double> InUa;
        public Port<double> InUb;
        #endregion 

        #region OutPorts
        public Port<double> OutIb;
        #endregion

        /// <summary>
        /// Initializes a new instance of the BiWechselrichter class
        /// </summary>
        /// <param name="name">Circuit name</param>
        /// <param name="info">Simulation info</param>
        public BiWechselrichter(string name, SimulationInfo info) : base(name, info)
        {
            #region Parameter
            this.WK_y = new ParameterArray<double>(this, "WKLine_y");
            this.WK_x = new ParameterArray<double>(this, "WKLine_x");
            this.P_Standby = new Parameter<double>(this,"P_Standby [kW]");
            this.Nennleistung = new Parameter<double>(this, "Nennleistung_DC_max [kW]");
            this.I_AC_max = new Parameter<double>(this, "I_AC_max [A]");
            #endregion 

            #region InPorts
            this.InIa = new Port<double>(this, "InIa", info, CurrentContext.Instance, PortClassification.Conveyor);
            this.InUa = new Port<double>(this, "InUa", info, VoltageContext.Instance, PortClassification.Conveyor);
            this.InUb = new Port<double>(this, "InUb", info, VoltageContext.Instance, PortClassification.Conveyor);
            #endregion 

            #region OutPorts
            this.OutIb = new Port<double>(this, "OutIb", info, CurrentContext.Instance, PortClassification.Cell);
            #endregion
        }

        /// <summary>
        /// Only the upper limit is applied; negative currents in the reverse direction pass
        /// unchanged.
        /// </summary>
        private void LimitCurrent()
        {
            if (inputCurrent > I_AC_max.Value)
            {
                limitedCurrent = I_AC_max.Value;
            }
            else
            {
                limitedCurrent = inputCurrent;
            }
        }

        private void CalculateOutput()
        {
            // Exact zero current means idle: the inverter then draws standby power, given in kW
            // and converted to W, shown as negative output.
            if (limitedCurrent == 0)
            {
                outputPower = -P_Standby.Value * 1000;
            }
            else
            {
                inputPower = (inputVoltage * limitedCurrent) ;
                // The efficiency curve is looked up by load fraction. Example: 2000 W input on a
                // rated 4 gives x = 500, so the WK_x values must use the same units as input power
                // over Nennleistung.
                double pwerInverter = efficiencyCurve.GetY(inputPower / Nennleistung.Value);
                outputPower = (inputPower) * pwerInverter;
            }
            // Output current is output power over output voltage; a zero output voltage yields
            // infinity or NaN.
            outputCurrent = outputPower / outputVoltage;
        }

        /// <summary>
        /// Simulates a single time step of the component
        /// </summary>
        /// <param name="requestedStepSize">The requested step size for this simulation step.
        /// Enter null if the time step has no restrictions.
        /// If non-null the step return value is SimulationStatus.RepeatStepWithNewStepSize</param>
        /// <param name="requestedNextStepSize">The requested next step size for the next simulation step.
        /// Enter null if the time step is unknown of if it has no restrictions.</param>
        /// <returns>Simulation status</returns>
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.NotReady;

            // Nothing is computed until all three inputs have new values; otherwise NotReady is
            // returned and the state is left unchanged.
            if (InIa.NewValueAvailable && InUa.NewValueAvailable && InUb.NewValueAvailable)
            {
                inputCurrent = InIa.NewValue;
                inputVoltage = InUa.NewValue;
                outputVoltage = InUb.NewValue;

                // Limiting must come before the output calculation, which reads limitedCurrent.
                LimitCurrent();
                CalculateOutput();
                
                OutIb.NewValue = outputCurrent;

                status = SimulationStatus.Ready;
            }
            return status;
        }

        /// <summary>
        /// Initializes the component for simulation.
        /// </summary>
        protected override void Initialise()
        {
            base.Initialise();
            // The spline is built once from the curve parameters; WK_x and WK_y must pair up entry
            // by entry.
            this.efficiencyCurve = new MathHelpers.Spline(WK_x.Value, WK_y.Value);
        }
    }
}
