/*
 * Models a cable with series resistance as an iterating component. Pass 0 seeds the iteration
 * outputs with zero current and the Ub_start voltage. Pass 1 then repeats, recomputing the node
 * voltage from the incoming voltage and current until it settles. When Trigger is connected, it
 * holds back the start until it has a new value.
 */
using System;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class Kabel : Component
    {

        #region Private Members
        public Parameter<double> Rs;
        public Parameter<double> Ub_start;

        double uaalt;
        double ubneu;
        double ubalt;
        double iastrom;
        double udiff;
        double diffneu;
        /// <summary>
        /// Relative tolerance for convergence of the node voltage between two runs of pass 1.
        /// </summary>
        double fehlerigrenz = 0.0001;

        double ipneu;

        #endregion

        #region public Members

        public Port<double> InUa;
        public Port<double> InIb;
        public IterationPort OutUb;
        public IterationPort OutIa;
        public Port<double> Trigger;

        #endregion


        #region Constructors

        public Kabel(string name, SimulationInfo info)
            : base(name, info)
        {

            this.Rs = new Parameter<double>(this, "Kabelwiderstand");
            this.Ub_start = new Parameter<double>(this, "Knotenspannung");

            // Create & Connect to parent ( Component) ports here
            this.InUa = new Port<double>(this, "Anschluss Spannung", info, VoltageContext.Instance, PortClassification.Input);
            this.InIb = new Port<double>(this, "Anschluss Strom", info, CurrentContext.Instance, PortClassification.Input);
            this.Trigger = new Port<double>(this, "Anschluss für Netz", info, PortClassification.Input);

            this.OutUb = new IterationPort(this, "Anschluss Knoten Netz", info, VoltageContext.Instance, PortClassification.Output);
            this.OutIa = new IterationPort(this, "Anschluss Kabel Strom", info, CurrentContext.Instance, PortClassification.Output);
        }
        #endregion

        #region Simulate a Single Time Step

        protected override SimulationStatus SimulateTimeStep(
            ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.ComponentInProgress;
            switch (this.loop)
            {
                case 0:
                    {
                        // An unconnected Trigger does not block, so the cable starts as soon as it
                        // is called.
                        if (Trigger.Connection == null || Trigger.NewValueAvailable)
                        {
                            this.iastrom = 0;
                            OutIa.SetIterationStartValue(this.iastrom);

                            this.ubneu = this.Ub_start.Value;
                            OutUb.SetIterationStartValue(this.ubneu);
                            loop += 1;
                            status = SimulationStatus.MoreIterationNeeded;
                        }
                    }
                    break;
                case 1:
                    {
                        // Pass 1 only acts when both inputs have new values; otherwise it returns
                        // ComponentInProgress and stays in pass 1.
                        if (InIb.NewValueAvailable && InUa.NewValueAvailable)
                        {
                            ipneu = InIb.NewValue;
                            uaalt = InUa.NewValue;

                            ubalt = ubneu;
                            // This is the voltage over the cable: Ua 230 V, Ib 10 A and Rs 0.5
                            // give Ub = 235 V.
                            ubneu = uaalt + ipneu * Rs.Value;
                            // This is the change relative to the new value: a previous Ub of
                            // 235.01 gives 0.01/235 ≈ 4.3e-5, below the 0.0001 limit. If ubneu is
                            // 0 the ratio is not a finite number below the limit, so the pass
                            // repeats.
                            diffneu = Math.Abs((ubneu - ubalt) / ubneu);

                            this.OutUb.NewValue = ubneu;
                            this.iastrom = ipneu;
                            this.OutIa.NewValue = iastrom;

                            bool Fehlererror = this.iastrom == 0.0 && ipneu != 0.0 ? true : false;

                            // On convergence loop returns to 0 so the next time step seeds again;
                            // otherwise pass 1 runs again with fresh inputs.
                            if (diffneu < fehlerigrenz && Fehlererror == false)
                            {
                                this.loop = 0;
                                status = SimulationStatus.Finished;
                            }
                            else
                            {
                                this.loop = 1;
                                status = SimulationStatus.MoreIterationNeeded;
                            }
                        }
                    }
                    break;
            }
            return status;
        }
        #endregion

    }
}
