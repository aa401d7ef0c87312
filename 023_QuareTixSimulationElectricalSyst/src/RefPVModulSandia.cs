/*
 * Models a PV module with an empirical Sandia-style approach and turns the result into a
 * current–voltage curve. Initialise prepares the shared RefPVModul held in _refModul. It sets up
 * the thermal helper, then derives the reference currents TKs and TKm. Simulate reads irradiance,
 * temperature and angles from that module and computes the operating points. It writes them back
 * to the module and fills five voltage/current support points. GetU and GetI interpolate those
 * points, so Simulate must run before them, and Initialise before Simulate.
 */
using System.Collections.Concurrent;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Supplies the curve for a PVGenerator. Every model coefficient is a named Parameter
    /// registered on this subcomponent.
    /// </summary>
    public class RefPVModulSandia : SubComponent, IRefModul
    {
        /// <summary>
        /// A0–A4 shape the air-mass factor F1 and B0–B5 the angle factor F2. C0/C1 feed Impp, C2/C3
        /// feed Umpp, C4/C5 feed Ix and C6/C7 feed Ixx.
        /// </summary>
        public Parameter<double> 
            NrOfCells,
            A0, A1, A2, A3, A4,
            B0, B1, B2, B3, B4, B5,
            C0, C1, C2, C3, C4, C5, C6, C7,
            IxSTC, IxxSTC,
            AlphaIsc, AlphaImpp,
            BetaUocSTC, MBetaUoc,
            BetaUmppSTC, MBetaUmpp,
            Fd, DiodeFactor;

        /// <summary>
        /// Copied onto the thermal helper as its mounting place and module type in
        /// InitialiseThermics.
        /// </summary>
        public Parameter<int>
            Einbau,
            ModulArt;

        /// <summary>
        /// The module that supplies every input to Simulate and receives its results; created last
        /// in the constructor.
        /// </summary>
        private RefPVModul _refModul;

        private double[,] _matrix;

        /// <summary>
        /// Operating-point results indexed by the _ix_ constants below; reallocated on every
        /// Simulate call.
        /// </summary>
        private double[] _k;

        /// <summary>
        /// Currents at the two extra support points, midway on the voltage axis between 0 and Umpp
        /// and between Umpp and Uoc.
        /// </summary>
        private double _Ix, _Ixx;

        private const int _ix_UOC = 0, _ix_ISC = 1,
                          _ix_UMPP = 2, _ix_IMPP = 3, _ix_PMPP = 4, _ix_FF = 5;

        /// <summary>
        /// Five support voltages, paired index by index with _strom; they stay zero until Simulate
        /// runs.
        /// </summary>
        private double[] _spannung;

        private double[] _strom;

        //
        // DeviceLocation
        //
        private const int _ix_inside = 0, _ix_outside = 1, _count = 2;


        /// <summary>
        /// Registers each coefficient under its own name and records PVGenerator as a using
        /// component type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public RefPVModulSandia(Component parent, string name)
            : base(parent, name)
        {
            _spannung = new double[5];
            _strom = new double[5];
            TypesOfComponentThatUseThisClass.Add(typeof(PVGenerator));
            NrOfCells = new Parameter<double>(this, "NrOfCells", NumberOf.Instance);
            A0 = new Parameter<double>(this, "A0");
            A1 = new Parameter<double>(this, "A1");
            A2 = new Parameter<double>(this, "A2");
            A3 = new Parameter<double>(this, "A3");
            A4 = new Parameter<double>(this, "A4");
            B0 = new Parameter<double>(this, "B0");
            B1 = new Parameter<double>(this, "B1");
            B2 = new Parameter<double>(this, "B2");
            B3 = new Parameter<double>(this, "B3");
            B4 = new Parameter<double>(this, "B4");
            B5 = new Parameter<double>(this, "B5");
            C0 = new Parameter<double>(this, "C0");
            C1 = new Parameter<double>(this, "C1");
            C2 = new Parameter<double>(this, "C2");
            C3 = new Parameter<double>(this, "C3");
            C4 = new Parameter<double>(this, "C4");
            C5 = new Parameter<double>(this, "C5");
            C6 = new Parameter<double>(this, "C6");
            C7 = new Parameter<double>(this, "C7");
            IxSTC = new Parameter<double>(this, "IxSTC");
            IxxSTC = new Parameter<double>(this, "IxxSTC");
            AlphaIsc = new Parameter<double>(this, "AlphaIsc");
            AlphaImpp = new Parameter<double>(this, "AlphaImpp");
            BetaUocSTC = new Parameter<double>(this, "BetaUocSTC");
            MBetaUoc = new Parameter<double>(this, "MBetaUoc");
            BetaUmppSTC = new Parameter<double>(this, "BetaUmppSTC");
            MBetaUmpp = new Parameter<double>(this, "MBetaUmpp");
            Fd = new Parameter<double>(this, "Fd");
            DiodeFactor = new Parameter<double>(this, "DiodeFactor");
            ModulArt = new Parameter<int>(this, "ModulArt", IndikatorNumber.Instance);
            Einbau = new Parameter<int>(this, "Einbau", IndikatorNumber.Instance);
            // Created after the parameters, with both the parent component and this subcomponent.
            _refModul = new RefPVModul(parent, this, name);
        }

        /// <summary>
        /// Runs the thermal setup before the electric one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public void Initialise(SimulationInfo info)
        {
            InitialiseThermics(info);
            InitialiseElectric();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public void InitialiseElectric()
        {
            Modul.InitialiseParameterArrays();
            // TKs comes from I0STC corrected by the manufacturer deviation. Simulate uses it as
            // the reference current for Isc and Ee, and TKm, from ImppSTC, as the reference for
            // Impp.
            Modul.TKs = Modul.KorrigiereUmHerstellerabweichung(Modul.I0STC.Value, Modul.Herstellerabweichung.Value);
            Modul.TKm = Modul.KorrigiereUmHerstellerabweichung(Modul.ImppSTC.Value, Modul.Herstellerabweichung.Value);
        }

        //
        // Init PVGenerator
        //

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public void InitialiseThermics(SimulationInfo info)
        {
            // Each call replaces the helper. Mounting place and type are set before
            // InitialisePvgenHelper so that it sees them.
            Modul.PVGenHelper = new PVGeneratorHelper(info);
            Modul.PVGenHelper.MountingPlace = Einbau.Value;
            Modul.PVGenHelper.ModuleType = ModulArt.Value;
            Modul.PVGenHelper.InitialisePvgenHelper();
        }

        /// <summary>
        /// Die Simulate - Methode benutzt nicht die Spannung...
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public void Simulate(bool withDiffuse)
        {
            // Fresh array per call, so no value from an earlier step survives in _k.
            _k = new double[8];
            _k[_ix_PMPP] = 0.0;
            double directIrra = Modul.GlobalInPlaneIrradiation;
            double diffusIrra = Modul.DiffusEinstrahlung;
            double diffusIrra2 = Modul.DifflowOnModul;
            double temp = Modul.TModuleTemperatureC.Value;
            double zenitwinkelDEG = SandiaModel.GetAngleDEG(Modul.ToModul);
            double aWinkDEG = SandiaModel.GetAngleDEG(Modul.TiltAngle);
            double azimutWinklDEG = SandiaModel.GetAngleDEG(Modul.ModuleAzimuth);
            double solarAzimuthanlgDEG = SandiaModel.GetAngleDEG(Modul.SolarAzimuth);
            double AMerdausBerech = 0;
            // Air-mass chain: relative air mass from the zenith angle, scaled by the pressure
            // ratio into absolute air mass AMa, which the A-polynomial turns into F1.
            double AM_ = SandiaModel.GetAM(zenitwinkelDEG);
            double P2P0 = SandiaModel.GetP2P0(AMerdausBerech);
            double AMa = SandiaModel.GetAMa(P2P0, AM_);
            double F1 = SandiaModel.GetF1(AMa, A0.Value, A1.Value, A2.Value, A3.Value, A4.Value);
            // Incidence angle between sun and module plane, built from both azimuths, the tilt and
            // the zenith angle, for the B-polynomial F2.
            double Theta = SandiaModel.GetTheta(solarAzimuthanlgDEG, azimutWinklDEG, aWinkDEG, zenitwinkelDEG);
            double F2 = SandiaModel.GetF2(Theta, B0.Value, B1.Value, B2.Value, B3.Value, B4.Value, B5.Value);
            // Isc combines the direct in-plane irradiation weighted by F1 and F2 with the low
            // diffuse part weighted by Fd. It is then temperature-corrected with AlphaIsc.
            _k[_ix_ISC] = SandiaModel.GetIsc(Modul.TKs, F1, directIrra, F2, Fd.Value, diffusIrra2, AlphaIsc.Value, temp);
            // Effective irradiance is recovered from Isc, so it must follow that line. Every later
            // value (Impp, both voltages, both Beta terms, Ix, Ixx) depends on it.
            double Ee = SandiaModel.GetEe(_k[_ix_ISC], Modul.TKs, AlphaIsc.Value, temp);
            _k[_ix_IMPP] = SandiaModel.GetImpp(Modul.TKm, C0.Value, Ee, C1.Value, AlphaImpp.Value, temp);
            // Thermal voltage scaled by the diode factor, shared by the Umpp and Uoc formulas.
            double Delta = SandiaModel.GetThermalVoltage(temp, DiodeFactor.Value);
            double BetaUmpp = SandiaModel.GetBetaUmpp(BetaUmppSTC.Value, MBetaUmpp.Value, Ee);
            _k[_ix_UMPP] = SandiaModel.GetUmpp(Modul.UmppSTC.Value, C2.Value, C3.Value, NrOfCells.Value, Delta, temp, Ee, BetaUmpp);
            double BetaUoc = SandiaModel.GetBetaUoc(BetaUocSTC.Value, MBetaUoc.Value, Ee);
            _k[_ix_UOC] = SandiaModel.GetUoc(Modul.U0STC.Value, NrOfCells.Value, Delta, temp, Ee, BetaUoc);
            _Ix = SandiaModel.GetIx(IxSTC.Value, Ee, C4.Value, C5.Value, AlphaIsc.Value, temp);
            _Ixx = SandiaModel.GetIxx(IxxSTC.Value, Ee, C6.Value, C7.Value, AlphaImpp.Value, temp);
            // Example: Umpp 30 V and Impp 8 A give Pmpp 240 W. With Uoc 37 V and Isc 8.5 A, FF =
            // 240/37/8.5 ≈ 0.763. A zero Uoc or Isc makes FF NaN or infinity rather than throwing.
            _k[_ix_PMPP] = _k[_ix_UMPP] * _k[_ix_IMPP];
            _k[_ix_FF] = _k[_ix_PMPP] / _k[_ix_UOC] / _k[_ix_ISC];
            //UOC an Modul mitgeben
            Modul.UocMit = _k[_ix_UOC];
            // Published on the module so the support points below and other readers use the same
            // values.
            Modul.IscMit = _k[_ix_ISC];
            Modul.UmppMit = _k[_ix_UMPP];
            Modul.ImppMit = _k[_ix_IMPP];
            // Stuetzstellen 
            _spannung[0] = 0.0;
            // Example: Uoc 37, Umpp 30 gives voltages 0, 18.5, 30, 33.5, 37. These are ascending
            // only while Umpp is at least Uoc/2.
            _spannung[1] = Modul.UocMit / 2;
            _spannung[2] = Modul.UmppMit;
            _spannung[3] = (Modul.UocMit + Modul.UmppMit) / 2;
            _spannung[4] = Modul.UocMit;
            // Currents fall from Isc at 0 V to zero at Uoc, mirroring the voltage order.
            _strom[0] = Modul.IscMit;
            _strom[1] = _Ix;
            _strom[2] = Modul.ImppMit;
            _strom[3] = _Ixx;
            _strom[4] = 0.0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public double GetU(double i)
        {
            // A new spline is built on every call, with current as x and voltage as y. The
            // currents are in descending order.
            var calc = new Spline(_strom, _spannung);
            return calc.GetY(i);

        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] public double GetI(double u)
        {
            // The inverse lookup: voltage as x, current as y, built from the same five points as
            // GetU.
            var calc = new Spline(_spannung, _strom);
            return calc.GetY(u);
        }

        // ------------------------- Properties --------------------------

        public RefPVModul Modul
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get
            {
                return _refModul;
            }
            // Replacing the module redirects every later Initialise and Simulate read and write to
            // the new instance.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set
            {
                _refModul = value;
            }
        }

        /// <summary>
        /// Kennlinie
        /// </summary>
        public LinearInterpolation UvonIKennlinie { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Kennlinie diffus
        /// </summary>
        public LinearInterpolation UvonIKennlinieDiffus { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Dictionary, in das die schon einmal berechneten Kennlinien werden reingespeichert
        /// IRefModul.UvonIKennlinie
        /// </summary>
        public ConcurrentDictionary<string, LinearInterpolation> SchonGerechneteUvonIKennlinie { [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] get; [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)] set; }
    }
}
