using System;
using QuareTix.Simulation;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationElectricalSystems {
    /// <summary>
    /// Mathematical model of the characteristic of a PVModule.
    /// </summary>
    public partial class RefPVModul {
        #region variables

        /// <summary>
        /// Held alongside the module state and not used by the members in this file.
        /// </summary>
        internal ModulThermie modulThermie;

        /// <summary>
        /// modulTemperature
        /// </summary>
        public StateVariable<double> mTmodul;

        internal double I01;

        internal double newtonErrorAbsU;

        internal double U01;

        internal double U0p;

        internal double GakTemp;

        internal double U0ak;

        internal double Iak;

        internal double eakCurve;

        internal double iCurve;

        internal double uCurve;
        internal double eakU;
        internal double eakI;

        internal double EmaxModule;
        internal double xtol;
        internal double uPower;
        internal double ePower;
        internal double workValue1;
        internal double workValue2;
        internal double workValue3;
        internal double workValue4;

        /// <summary>
        /// Starts true for every new instance.
        /// </summary>
        internal bool firstCall = true;

        internal double eakCurMinus1;
        #endregion variables

        #region ports and parameters

        /// <summary>
        /// Input port for the total radiation on the PVModule
        /// </summary>
        public Port<double> G;
        /// <summary>
        /// Output port for the module temperature.
        /// </summary>
        public Port<double> Tmod;
        /// <summary>
        /// Output port for the voltage at the module terminals.
        /// </summary>
        public Port<double> OutU0;
        /// <summary>
        /// Output port for the module efficiency.
        /// </summary>
        public Port<double> OutEtaTL;
        /// <summary>
        /// Optional input port to provide the inclination of the module.
        /// </summary>        
        public Port<double> aufstellWinkelModulIn; 
        /// <summary>
        /// Optional input port to provide the azimut of the module.
        /// </summary>        
        public Port<double> azimutModulIn; 
        /// <summary>
        /// Optional input port to provide the direct radiation.
        /// </summary>
        public Port<double> einstrahlungDirektIn;
        /// <summary>
        /// Optional input port to provide the diffuse radiation.
        /// </summary>                
        public Port<double> einstrahlungDiffusIn; 

        
        /// <summary>
        /// Identifier of the PVModule
        /// </summary>
        public Parameter<string> Id;
        /// <summary>
        /// the area of the module [m²]
        /// </summary>
        public Parameter<double> Area;
        /// <summary>
        /// define if the module-temperature is given by external parameter or dynamically calculated
        /// </summary>
        public Parameter<bool> CalculateTemperature;
        /// <summary>
        /// calculator value in [%]
        /// </summary>
        public Parameter<double> Ver_Herstellerangaben;
        /// <summary>
        /// calculator value in [%]
        /// </summary>
        public Parameter<double> Ver_Dioden;
        /// <summary>
        /// calculator values for losses due to dirt in [%]
        /// </summary>
        public ParameterArray<double> Ver_Verschmutzung;

        /// <summary>
        /// number of (bypassing) diodes for each module (ie in each string)
        /// </summary>
        public Parameter<double> NoOfDiodes;
        /// <summary>
        /// number of cells in the pv module
        /// </summary>
        public Parameter<int> NrOfCells;
        /// <summary>
        /// number of the type of calculation - in principle the number of cells per line in the PV module
        /// </summary>
        public Parameter<int> CellTypeID;

        /// <summary>
        /// Indicator of orientation of the strings relative to the roof ridge
        /// </summary>
        public Parameter<String> StringOrientation;

        /// <summary>
        /// current at STC
        /// </summary>
        public Parameter<double> I0STC;
        /// <summary>
        /// voltage at STC
        /// </summary>
        public Parameter<double> U0STC;
        /// <summary>
        /// current at working point
        /// </summary>
        public Parameter<double> ImppSTC;
        /// <summary>
        /// voltage at working point
        /// </summary>
        public Parameter<double> UmppSTC;
        /// <summary>
        /// derivation of U0 with temperature
        /// </summary>
        public Parameter<double> dU_dT;
        /// <summary>
        /// derivation of I0 with temperature
        /// </summary>
        public Parameter<double> dI_dT;
        /// <summary>
        /// derivation of efficience with temperature
        /// </summary>
        public Parameter<double> dEta_dT;
        /// <summary>
        /// maximal deviation from Pmpp in % of STC-power according to PVGIS
        /// </summary>
        public Parameter<double> Herstellerabweichung;

        #endregion ports and parameters
        #region constructors

        /// <summary>
        /// Constructor, which defines all Ports and Parameters.
        /// </summary>
        /// <param name="parent">Component</param>
        /// <param name="subParent">SubComponent</param>
        /// <param name="name">Modulname</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal RefPVModul(Component parent, SubComponent subParent, String name) {
            this.mTmodul = new StateVariable<double>(subParent, name + " mTmodul", parent.Info, TemperatureContext.Instance);

            this.G = new Port<double>(subParent, name + "part_G", parent.Info, RadiationContext.Instance, PortClassification.Input);

            this.aufstellWinkelModulIn = new Port<double>(subParent, name + " aufstellWinkelModulIn", parent.Info, AngleContext.Instance, PortClassification.Input); 
            this.azimutModulIn = new Port<double>(subParent, name + " azimutModulIn", parent.Info, AngleContext.Instance, PortClassification.Input); 
            this.einstrahlungDirektIn = new Port<double>(subParent, name + " direkteEinstrahlungIn", parent.Info, RadiationContext.Instance, PortClassification.Input);
            this.einstrahlungDiffusIn = new Port<double>(subParent, name + "part_einstrahlungDiffusIn", parent.Info, RadiationContext.Instance, PortClassification.Input);

            this.Tmod = new Port<double>(subParent, name + " Tmod", parent.Info, TemperatureContext.Instance, PortClassification.Output);

            this.OutU0 = new Port<double>(subParent, name + " U Modulanschlüsse", parent.Info, VoltageContext.Instance, PortClassification.Output);
            this.OutEtaTL = new Port<double>(subParent, name + " Modulwirkungsgrad", parent.Info, Faktor0bis1.Instance, PortClassification.Output);

            this.Id = new Parameter<String>(subParent, "ID", GuidContext.Instance);
            this.Area = new Parameter<double>(subParent, "Area", UnspecificContext.Instance);
            this.CalculateTemperature = new Parameter<bool>(subParent, "Temperatur-Berechnungsmodell", YesNoDefaultYes.Instance);

            this.Ver_Herstellerangaben = new Parameter<double>(subParent, "Ver_Herstellerangaben (%)", Faktor0bis1.Instance);
            this.Ver_Dioden = new Parameter<double>(subParent, "Ver_Dioden (%)", Faktor0bis1.Instance);
            this.Ver_Verschmutzung = new ParameterArray<double>(subParent, "Ver_Verschmutzung (%)", Faktor0bis1.Instance);
            // Defaults are parsed with the invariant culture, so they use a decimal point.
            // Ver_Dioden is positive, so ApplyLoss raises a value with it, while the negative
            // factors lower it.
            this.Ver_Dioden.SetValueFromString("0.03");
            this.Ver_Herstellerangaben.SetValueFromString("-0.03");
            // The twelve monthly default factors are separated by ';', and the spaces around them
            // vary. The month passed to Verschmutzung indexes this array directly.
            this.Ver_Verschmutzung.SetValueFromString("-0.01;  -0.02 ; -0.02; -0.02; -0.03; -0.02; -0.02; -0.02; -0.02; -0.02; -0.02; -0.01");

            this.NoOfDiodes = new Parameter<double>(subParent, "NoOfDiodes", NumberOf.Instance);
            this.NrOfCells = new Parameter<int>(subParent, "NrOfCells", NumberOf.Instance);
            // The value is a number that selects the calculation type, in principle the cells per
            // line of the module.
            this.CellTypeID = new Parameter<int>(subParent, "CellTypeID", NumberOf.Instance);
            // Expected values are 'LÄNGS' or 'QUER'.
            this.StringOrientation = new Parameter<string>(subParent, "StringOrientation", IndikatorString.Instance);

            this.I0STC = new Parameter<double>(subParent, "I0-STC", CurrentContext.Instance);
            this.U0STC = new Parameter<double>(subParent, "U0-STC", VoltageContext.Instance);
            this.ImppSTC = new Parameter<double>(subParent, "Impp-STC", CurrentContext.Instance);
            this.UmppSTC = new Parameter<double>(subParent, "Umpp-STC", VoltageContext.Instance);
            this.dU_dT = new Parameter<double>(subParent, "dU_dT", VoltageByTemperature.Instance);
            this.dI_dT = new Parameter<double>(subParent, "dI_dT", CurrentByTemperature.Instance);
            this.dEta_dT = new Parameter<double>(subParent, "dEta_dT", FaktorByTemperature.Instance);

            // Stored as a 0..1 factor, like the loss parameters above.
            this.Herstellerabweichung = new Parameter<double>(subParent, "Spezifikationsabweichung", Faktor0bis1.Instance);
        }

        #endregion constructors

        /// <summary>
        /// Applies a relative change as value * (1 + loss). A negative loss reduces the value: 100
        /// with -0.03 gives 97. A loss of 0 returns the value unchanged, and -1 gives 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double ApplyLoss(double value, double loss) {
            return value + value * loss;
        }
        #region public methods

        /// <summary>
        /// This method returns the losses due to dirt for the given month
        /// </summary>
        /// <returns>Verluste aufgrund von Verschmutzung in [%]</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double Verschmutzung(Int32 month) {
            // month is used directly as the array index, so with twelve values only 0 to 11 are
            // valid. Any other index makes the array access throw. The result is the signed factor
            // as stored, for example -0.02, and not a positive percentage.
            return Ver_Verschmutzung.Value[month];
        }

        /// <summary>
        /// the module efficency, i.e. PmppArray/(EingestrahlteLeistung = Einstrahlung*Area)
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double BerechneEta() {
            // A curve value of zero or below returns 0 instead of dividing by it. This covers
            // darkness and values that are not yet set.
            if (eakCurve <= 0) return 0;
            // Output is divided by irradiation and area. For example, EmaxModule 300, xtol 1,
            // eakCurve 1000 and Area 1.6 give 300 / 1000 / 1.6 = 0.1875. Area must be nonzero,
            // because it has no guard like eakCurve.
            return EmaxModule * xtol / eakCurve / Area.Value;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public double BerechneRelativeEta() {
            // The same guard as in BerechneEta applies, so zero or negative curve values return 0.
            if (eakCurve <= 0) return 0;
            // The reference is the STC power at the working point divided by 1000. For example,
            // UmppSTC 30 and ImppSTC 8 give 0.24. Then EmaxModule 300, xtol 1 and eakCurve 1000
            // give 0.3 / 0.24 = 1.25. If UmppSTC or ImppSTC is 0, the divisor is 0.
            return EmaxModule * xtol / eakCurve / (UmppSTC.Value * ImppSTC.Value / 1000);
        }

        /// <summary>
        /// Initialisiert die Arrays mit 12 Monatswerten.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void InitialiseParameterArrays() {
            // This sizes the dirt factors to twelve monthly values, matching the twelve defaults
            // set in the constructor and the month index used by Verschmutzung.
            this.Ver_Verschmutzung.Initialise12MonthArray();
        }
        #endregion public methods
    }

}
