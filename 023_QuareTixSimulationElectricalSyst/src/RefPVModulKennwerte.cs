using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// The working values of a reference module for the current step, written by the module
    /// models (PVSol, Sandia, one and two diode) and by PVGenerator, read by PVFeld and PVModul.
    /// </summary>
    public partial class RefPVModul
    {
        /// <summary>Open-circuit voltage, short-circuit current and MPP of the current curve.</summary>
        internal double U0, I0, Umpp, Impp;

        /// <summary>Irradiance on the module [W/m²], total and diffuse part, after soiling.</summary>
        public double Einstrahlung;
        public double DiffusEinstrahlung;
        /// <summary>Direct (global in-plane) irradiance handed in by PVGenerator [W/m²].</summary>
        public double GlobalInPlaneIrradiation;
        /// <summary>Second diffuse share used by the Sandia model [W/m²]; 0 unless set.</summary>
        public double DifflowOnModul;

        /// <summary>Angles [rad]: sun elevation, module tilt, module and sun azimuth.</summary>
        public double ToModul, TiltAngle, ModuleAzimuth, SolarAzimuth;

        public double FuellFaktor;
        /// <summary>STC currents after the manufacturer's deviation.</summary>
        public double I0STCKorrigiert, ImppSTCKorrigiert;
        public double PmppSTC;
        /// <summary>Efficiency loss by module temperature (fraction).</summary>
        public double EtaTemperaturverlust;
        /// <summary>True when the curve is derived from the STC values alone.</summary>
        public bool KennlinieAusSTC;

        /// <summary>Sandia model: irradiance corrected currents and the resulting curve points.</summary>
        public double TKs, TKm, UocMit, UmppMit, IscMit, ImppMit;
        public PVGeneratorHelper PVGenHelper;

        /// <summary>Module temperature in °C (mTmodul holds Kelvin).</summary>
        public ModulTemperaturCelsius TModuleTemperatureC
        {
            get { return new ModulTemperaturCelsius(mTmodul); }
        }

        /// <summary>
        /// A datasheet value corrected by the manufacturer's deviation (a 0..1 factor), the same
        /// relative change as ApplyLoss.
        /// </summary>
        public double KorrigiereUmHerstellerabweichung(double wert, double abweichung)
        {
            return ApplyLoss(wert, abweichung);
        }
    }

    /// <summary>Reads a Kelvin state variable in °C.</summary>
    public class ModulTemperaturCelsius
    {
        private readonly StateVariable<double> kelvin;

        internal ModulTemperaturCelsius(StateVariable<double> kelvin)
        {
            this.kelvin = kelvin;
        }

        public double Value
        {
            get { return kelvin.Value - 273.15; }
        }
    }

    /// <summary>
    /// Module temperature model of the Sandia reference module: the mounting place and module type
    /// select the Sandia thermal coefficients.
    /// </summary>
    public class PVGeneratorHelper
    {
        private readonly SimulationInfo info;

        public PVGeneratorHelper(SimulationInfo info)
        {
            this.info = info;
        }

        public int MountingPlace { get; set; }
        public int ModuleType { get; set; }
        internal ModulThermie Thermie { get; private set; }

        public void InitialisePvgenHelper()
        {
            ModulThermieModelle.SandiaModulThermie thermie = new ModulThermieModelle.SandiaModulThermie(info) { Montageart = MountingPlace };
            thermie.Init();
            Thermie = thermie;
        }
    }
}
