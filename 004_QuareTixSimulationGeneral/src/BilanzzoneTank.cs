/*
 * Checks the power balance of one tank zone as a sub-component of a parent component. The
 * constructor builds six averaged power input ports and one balance state variable, all on the
 * parent's simulation info. Bilanzieren reads the NewValue of every input port, and
 * AllPortsAvailable reports whether all registered ports have a new value for the step.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class BilanzzoneTank : SubComponent
    {
        public Parameter<string> ID;

        #region oderer Energien -> Q-dot + ist Energie, am Ende
        public AveragePort Pcoll;
        public AveragePort PelectricHeater;
        public AveragePort PTotalCharge;
        public AveragePort PHeatLosses;
        public AveragePort PSink;
        public AveragePort PError;
        public StateVariable<double> PBalance;

        #endregion 

        public BilanzzoneTank(Component parent, string name)
            : base(parent, name)
        {
            TypesOfComponentThatUseThisClass.Add(typeof(EnergieBilanz));
            TypesOfComponentThatUseThisClass.Add(typeof(EnergyBalanceSolarThermal));

            ID = new Parameter<string>(this, Resource.GetString("BilanzzoneTank_ID"), IndikatorString.Instance);

            Pcoll = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_Pcoll"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PelectricHeater = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_PelectricHeater"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PTotalCharge = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_PTotalCharge"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PHeatLosses = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_PHeatLosses"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PSink = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_PSink"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PError = new AveragePort(this, name + Resource.GetString("BilanzzoneTank_PError"), parent.Info, PowerContext.Instance, PortClassification.Input);
            PBalance = new StateVariable<double>(this, Resource.GetString("BilanzzoneTank_PBalance"), parent.Info, PowerContext.Instance);

        }

        public void Bilanzieren(double stepSize)
        {
            
            // Gains (collector and electric heater) minus charge, heat losses, sink and error. For
            // example, 1000 + 200 - 800 - 150 - 250 - 0 gives 0, which passes the check.
            double value = Pcoll.NewValue+PelectricHeater.NewValue- PTotalCharge.NewValue - PHeatLosses.NewValue - PSink.NewValue - PError.NewValue;
            // Any residual larger than 1e-6 in magnitude throws, so PBalance only ever receives
            // values within ±1e-6 and an unbalanced step is aborted instead of stored.
            if (Math.Abs(value) > 1e-6)
                throw new Exception(Resource.GetString("BilanzzoneTank_exceptionBilanzieren"));
            

            PBalance.Value = value;
            
        }

        public bool AllPortsAvailable()
        {
            List<Port> list = Ports;
            // The non-short-circuit & folds over every port in Ports, starting from true. An empty
            // list therefore yields true, and a single missing value yields false.
            return list.Aggregate(true, (current, item) => current & item.NewValueAvailable);
        }
    }
}
