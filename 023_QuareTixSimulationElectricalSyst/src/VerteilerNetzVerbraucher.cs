/*
 * Models a distribution node in front of a consumer, in two passes per time step. In pass 0 it
 * waits for voltage U0 and copies it to both voltage outputs. In pass 1 it waits for the incoming
 * current and the consumer's setpoint, passes the remainder on, and books directly used and
 * self-consumed energy. The loop field carries the pass between calls, and NotFinished marks pass
 * 0 as an incomplete step.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class VerteilerNetzVerbraucher : Component
    {
        public Port<double> InI, InIVer_soll, InU0;
        public Port<double> OutI0, OutU, OutUVer;
        public SumPort VerDirektgenutzt;
        public SumPort OutEEigenverbrauch;

        /// <summary>
        /// Keep the last incoming current and the last voltage.
        /// </summary>
        double I_HL, U0;

        public VerteilerNetzVerbraucher(string name, SimulationInfo info) : base(name, info)
        {
            this.InI = new Port<double>(this, "InI", info, CurrentContext.Instance, PortClassification.Input);
            this.InIVer_soll = new Port<double>(this, "InIVer_soll", info, CurrentContext.Instance, PortClassification.Input);
            this.InU0 = new Port<double>(this, "InU0", info, VoltageContext.Instance, PortClassification.Input);
            this.OutU = new Port<double>(this, "OutU", info, VoltageContext.Instance, PortClassification.Output);
            this.OutUVer = new Port<double>(this, "OutUVer", info, VoltageContext.Instance, PortClassification.Output);
            this.OutI0 = new Port<double>(this, "OutI0", info, CurrentContext.Instance, PortClassification.Output);
            this.VerDirektgenutzt = new SumPort(this, "VerDirektgenutzt", info, EnergyContext.Instance, PortClassification.Output);
            this.OutEEigenverbrauch = new SumPort(this, "Out.EEigenverbrauch", info, EnergyContext.Instance, PortClassification.Output);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.Ok;
            // After pass 1, loop is set back to 0 so that the next step starts again with the
            // voltage.
            switch (this.loop)
            {
                case 0:
                    if (InU0.NewValueAvailable)
                    {
                        U0 = InU0.NewValue;
                        OutUVer.NewValue = U0;
                        OutU.NewValue = U0;


                        ++loop;
                        status = SimulationStatus.NotFinished;
                    }
                    break;
                case 1:
                    if (InI.NewValueAvailable && InIVer_soll.NewValueAvailable)
                    {
                        I_HL = InI.NewValue;
                        // The current passed on is what is left after the consumer takes its
                        // setpoint: InI 10 and setpoint 4 give 6. A setpoint above InI makes it
                        // negative.
                        OutI0.NewValue = I_HL - InIVer_soll.NewValue;

                        // (InI − OutI0)·U·dt reduces to setpoint·U·dt: setpoint 4, U 230 and step
                        // size 900 give 828000.
                        VerDirektgenutzt.NewValue = (InI.NewValue * OutU.NewValue - OutI0.NewValue * OutU.NewValue) * info.StepSize;

                        // Both helper values are currents; multiplying by OutU and step size below
                        // turns their difference into energy.
                        double PDCMitAnteilEnergiespeicherdach = (InI.NewValue > 0) ? InI.NewValue : 0;
                        double PVerbrauchVonEnergiespeicherdach = (InI.NewValue >  InIVer_soll.NewValue) ? InI.NewValue - InIVer_soll.NewValue : 0;
                        // InI 10 with setpoint 4 gives 10 − 6 = 4; InI 3 with setpoint 4 gives 3 −
                        // 0 = 3.
                        OutEEigenverbrauch.NewValue = (PDCMitAnteilEnergiespeicherdach - PVerbrauchVonEnergiespeicherdach) * OutU.NewValue * info.StepSize;

                        this.loop = 0;
                        status = SimulationStatus.Ready;
                    }
                    break;
            }
            return status;
        }
    }
}
