/*
 * Models an auxiliary generator. Each step it reads voltage and current, reports power, and turns
 * load relative to Pnenn into fuel use through a spline. Initialise builds the spline from the
 * Auslastung and Verbrauch tables and must run before SimulateTimeStep, which reads it.
 */
using System;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    public class Zusatzgenerator : Component
    {
        public ParameterArray<double> Verbrauch;
        public ParameterArray<double> Auslastung;
        public Parameter<double> Pnenn;
        Spline brennstoffverbrauch;

        double UDC, IDC, PDC;
        public Port<double> InU;
        public Port<double> InI;
        public SumPort Brennstoffverbrauch;
        public AveragePort P;

        public Zusatzgenerator(string name, SimulationInfo info)
            : base(name, info)
        {
            this.InU = new Port<double>(this, "InU", info, VoltageContext.Instance, PortClassification.Input);
            this.InI = new Port<double>(this, "InI", info, CurrentContext.Instance, PortClassification.Input);
            this.P = new AveragePort(this, "P", info, PowerContext.Instance, PortClassification.Output);
            this.Brennstoffverbrauch = new SumPort(this, "Brennstoffverbrauch", info, PortClassification.Output);
            this.Verbrauch = new ParameterArray<double>(this, "Verbrauch (kg/h)", VolumePerHour.Instance);
            this.Auslastung = new ParameterArray<double>(this, "Auslastung (-)", Faktor0bis1.Instance);
            this.Pnenn = new Parameter<double>(this, "Pnenn (W)", PowerContext.Instance);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.Ok;
            // If either input is missing, status stays Ok and no output is written.
            if (InU.NewValueAvailable && InI.NewValueAvailable)
            {
                UDC = InU.NewValue;
                // The input current is negated, so a negative InI at positive voltage gives
                // positive PDC.
                IDC = -InI.NewValue;
                PDC = UDC * IDC;

                P.NewValue = PDC;
                // Fuel is booked only while current flows. The load factor |PDC/Pnenn| looks up an
                // hourly rate, which is scaled by StepSize/3600: a rate of 2 with step size 1800
                // books 1.
                if (Math.Abs(IDC) > 0)
                    Brennstoffverbrauch.NewValue = brennstoffverbrauch.GetY(Math.Abs(PDC / Pnenn.Value)) * info.StepSize / 3600.0;
                else
                    Brennstoffverbrauch.NewValue = 0;

                status = SimulationStatus.Ready;
            }
            return status;
        }

        protected override void Initialise()
        {
            base.Initialise();
            // Auslastung gives the x values and Verbrauch the y values, so both arrays must be set
            // before Initialise.
            brennstoffverbrauch = new Spline(Auslastung.Value, Verbrauch.Value);
        }
    }
}
