/*
 * Splits the radiation that reaches a module into a chain of balance terms for one time step. Five
 * input ports carry successive irradiance stages. Bilanzieren multiplies the first stage, each
 * difference between neighbouring stages and the last stage by the step size, and stores each
 * result in its own state variable. The terms therefore add up from the incoming meteo value to
 * the value on the module. AllPortsAvailable reports whether every port held by the base has a new
 * value; Bilanzieren reads NewValue from all five ports.
 */
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Sub-component whose ports and state variables are named by prefixing the given name, so two
    /// instances under one parent keep distinct identifiers.
    /// </summary>
    public class BilanzzoneMeteo : SubComponent
    {
        public Parameter<string> ID;
        public Port<double> MeteoEinstrahlungIn;
        public Port<double> HorizontalEinstrahlungIn;

        public Port<double> ModulEinstrahlungIn;
        public Port<double> VerschattungEinstrahlungIn;
        public Port<double> ReflexionEinstrahlungIn;


        /// <summary>
        /// The four middle states are differences of neighbouring stages, so they can be negative
        /// where a stage lowers the irradiance.
        /// </summary>
        public StateVariable<double> MeteoStrahlungIn;
        public StateVariable<double> MeteoSpektrumsAbweichung;
        public StateVariable<double> MeteoAufstaenderung;
        public StateVariable<double> MeteoVerschattung;
        public StateVariable<double> MeteoReflexion;
        public StateVariable<double> MeteoStrahlungOut;

        public double Area;
        public double AreaRatio;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public BilanzzoneMeteo(Component parent, string name)
            : base(parent, name)
        {
            Area = 0;
            AreaRatio = 0;

            // Records the two component types that use this sub-component.
            base.TypesOfComponentThatUseThisClass.Add(typeof(EnergieBilanz));
            base.TypesOfComponentThatUseThisClass.Add(typeof(EnergyBalanceSolarThermal));

            // Parameter
            this.ID = new Parameter<string>(this, "ID (für Bilanz)", IndikatorString.Instance);

            // Ports
            this.MeteoEinstrahlungIn = new Port<double>(this, name + ".Strahlung_Meteo", parent.Info, RadiationContext.Instance, PortClassification.Input);
            this.HorizontalEinstrahlungIn = new Port<double>(this, name + ".Strahlung_Horizontal", parent.Info, RadiationContext.Instance, PortClassification.Input);
            this.ModulEinstrahlungIn = new Port<double>(this, name + ".Strahlung_Modulaufstaendert",parent.Info, RadiationContext.Instance, PortClassification.Input);
            this.VerschattungEinstrahlungIn = new Port<double>(this, name + ".Strahlung_Verschattung", parent.Info, RadiationContext.Instance, PortClassification.Input);
            this.ReflexionEinstrahlungIn = new Port<double>(this, name + ".Strahlung_Reflexion", parent.Info, RadiationContext.Instance, PortClassification.Input);

            // Statuse
            this.MeteoStrahlungIn = new StateVariable<double>(this, name + ".Meteostrahlung", parent.Info, RadiationContext.Instance);
            this.MeteoSpektrumsAbweichung = new StateVariable<double>(this, name + ".Meteo_durch_Spektrumsabweichung", parent.Info, RadiationContext.Instance);
            this.MeteoAufstaenderung = new StateVariable<double>(this, name + ".Meteo_durch_Ausrichtung", parent.Info, RadiationContext.Instance);
            this.MeteoVerschattung = new StateVariable<double>(this, name + ".Meteo_durch_Verschattung", parent.Info, RadiationContext.Instance);
            this.MeteoReflexion = new StateVariable<double>(this, name + ".Meteo_durch_Reflexion", parent.Info, RadiationContext.Instance);
            this.MeteoStrahlungOut = new StateVariable<double>(this, name + ".Einstrahlung_auf_Modul", parent.Info, RadiationContext.Instance);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Bilanzieren(double stepSize)
        {
            // Worked example with stepSize 60 and stage values 500, 480, 550, 520, 530: the states
            // become 30000, -1200, 4200, -1800, 600 and 31800, and 30000 - 1200 + 4200 - 1800 +
            // 600 = 31800.
            this.MeteoStrahlungIn.Value = this.MeteoEinstrahlungIn.NewValue * stepSize;

            this.MeteoSpektrumsAbweichung.Value = (this.HorizontalEinstrahlungIn.NewValue - this.MeteoEinstrahlungIn.NewValue) * stepSize;
            
            this.MeteoAufstaenderung.Value = (this.ModulEinstrahlungIn.NewValue - this.HorizontalEinstrahlungIn.NewValue) * stepSize;

            this.MeteoVerschattung.Value = (this.VerschattungEinstrahlungIn.NewValue - this.ModulEinstrahlungIn.NewValue) * stepSize;

            this.MeteoReflexion.Value = (this.ReflexionEinstrahlungIn.NewValue - this.VerschattungEinstrahlungIn.NewValue) * stepSize;

            // Because the differences telescope, MeteoStrahlungIn plus the four difference states
            // always equals this value.
            this.MeteoStrahlungOut.Value = this.ReflexionEinstrahlungIn.NewValue * stepSize;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool AllPortsAvailable()
        {
            var ports = base.Ports;

            bool portsOK = true;
            // Uses the non-short-circuit & over all ports. The seed is true, so a component with
            // no ports reports true.
            portsOK = ports.Aggregate(portsOK, (a, b) => a & b.NewValueAvailable);

            return portsOK;      
        }
    }
}
