/*
 * Combines several connected tracker inputs into one DC output over three passes per time step,
 * chosen by this.loop. Pass 0 sums each connection's tracker power and reports it. Pass 1 waits
 * for a power limit and hands each connection a proportional share of it back. Pass 2 merges the
 * connections' voltages and currents into one output and books the step's energy. The connection
 * list is built in Initialise and must be filled before the first step, and every pass reads that
 * same list.
 */
using System;
using System.Collections.Generic;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class Hochsetzsteller : Component
    {
        #region public Members

        public Port<double> InPDCmaxACAbregelung;
        public Port<double> OutUDC;
        public Port<double> OutIDC;
        public Port<double> OutPDCTest;
        public Port<double> OutSTCPower;
        public SumPort E;
        #endregion

        #region private Members
        /// <summary>
        /// Connections found among the sub-components in Initialise, kept in their sub-component
        /// order; with an empty list every sum stays 0 and the outputs are 0.
        /// </summary>
        List<AnschlussHochsetzsteller> ListAH;
        double sumPDCmaxACAbregelung;
        double AbregelungFactor;
        /// <summary>
        /// Summed once from the connections' InSTCPower and then reused on later steps; while it is
        /// still 0 it is summed again on the next step.
        /// </summary>
        double sumSTCPower_yearly;
        #endregion

        #region Constructors

        public Hochsetzsteller(string name, SimulationInfo info)
            : base(name, info)
        {
            ListAH = new List<AnschlussHochsetzsteller>();

            this.sumSTCPower_yearly = 0;

            // Create & Connect to parent ( Component) ports here
            this.InPDCmaxACAbregelung = new Port<double>(this, "Abreglung des Hochsetzsteller", info, PowerContext.Instance, PortClassification.Input);
            this.OutUDC = new Port<double>(this, "Spannung UDC-Hochsetzsteller", info, VoltageContext.Instance, PortClassification.Output);
            this.OutIDC = new Port<double>(this, "Strom IDC-Hochsetzsteller", info, CurrentContext.Instance, PortClassification.Output);
            this.OutPDCTest = new Port<double>(this, "PDC Hochsetzsteller", info, PowerContext.Instance, PortClassification.Output);
            this.OutSTCPower = new Port<double>(this, "Hochsetzsteller Energie", info, PowerContext.Instance, PortClassification.Output);

            E = new SumPort(this, "Allgemeine Sammlung aller im Modul generierten Energie", info, EnergyContext.Instance, PortClassification.Output);

        }
        #endregion

        #region Simulate a Single Time Step

        protected override SimulationStatus SimulateTimeStep(
            ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.ComponentInProgress;
            // A pass that returns early leaves loop unchanged, so the same pass is retried on the
            // next call until all of its inputs have new values.
            switch (this.loop)
            {
                case 0:
                    {
                        if (this.sumSTCPower_yearly.Equals(0))
                        {
                            foreach (AnschlussHochsetzsteller port in ListAH)
                            {
                                // Every connection must have a value before any is added, so a
                                // partial sum is never stored.
                                if (!port.InSTCPower.NewValueAvailable) { return status; }
                            }
                            foreach (AnschlussHochsetzsteller port in ListAH)
                            {
                                this.sumSTCPower_yearly += port.InSTCPower.NewValue;
                            }
                        }

                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            if (!port.InTrackerPDCTest.NewValueAvailable) { return status; }
                        }

                        this.sumPDCmaxACAbregelung = 0;
                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            this.sumPDCmaxACAbregelung += port.InTrackerPDCTest.NewValue;
                        }
                        this.OutPDCTest.NewValue = this.sumPDCmaxACAbregelung;
                        OutSTCPower.NewValue = this.sumSTCPower_yearly;
                        this.loop += 1;
                        status = SimulationStatus.MoreIterationNeeded;
                    }
                    break;
                case 1:
                    {
                        status = SimulationStatus.ComponentInProgress;
                        if (!InPDCmaxACAbregelung.NewValueAvailable) { return status; }
                        // Share of the limit per unit of tracker power: trackers at 300 and 100
                        // with a limit of 200 give 200/400 = 0.5, so the outputs become 150 and
                        // 50. A total of 0 gives a factor of 0 instead of a division by zero.
                        this.AbregelungFactor = this.sumPDCmaxACAbregelung.Equals(0) ? 0 : this.InPDCmaxACAbregelung.NewValue / this.sumPDCmaxACAbregelung;
                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            port.OutPDCmaxACAbregelung.NewValue = port.InTrackerPDCTest.NewValue * AbregelungFactor;
                        }
                        this.loop += 1;
                        status = SimulationStatus.MoreIterationNeeded;
                    }
                    break;
                case 2:
                    {
                        status = SimulationStatus.ComponentInProgress;
                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            if (!port.InTrackerIDC.NewValueAvailable || !port.InTrackerUDC.NewValueAvailable)
                            { return status; }
                        }

                        // The output voltage is the highest tracker voltage, and it is never below
                        // 0.
                        double uout = 0;
                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            if (port.InTrackerUDC.NewValue > uout)
                            {
                                uout = port.InTrackerUDC.NewValue;
                            }
                        }
                        this.OutUDC.NewValue = uout;

                        double iout = 0;
                        foreach (AnschlussHochsetzsteller port in ListAH)
                        {
                            iout += port.InTrackerUDC.NewValue.Equals(0) ? 0 : port.InTrackerIDC.NewValue * port.InTrackerUDC.NewValue / uout;
                        }
                        this.OutIDC.NewValue = iout;

                        // The energy of this step is output power times step size, and loop
                        // returns to 0 for the next time step.
                        this.E.NewValue = uout * iout * info.StepSize;
                        this.loop = 0;
                        status = SimulationStatus.SumNeeded;
                    }
                    break;
            }
            return status;
        }
        #endregion




        #region Other public methods

        protected override void Initialise()
        {
            base.Initialise();

            foreach (SubComponent Sub in this.SubComponents)
            {
                // This is an exact type test, so classes derived from AnschlussHochsetzsteller are
                // not collected.
                if (Sub.GetType() == typeof(AnschlussHochsetzsteller))
                    ListAH.Add((AnschlussHochsetzsteller)Sub);
            }
        }
        #endregion

    }

}
