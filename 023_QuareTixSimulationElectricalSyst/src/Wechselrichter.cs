using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using System;
using System.Linq;

namespace QuareTix.SimulationElectricalSystems
{
    public class Wechselrichter
        : Component
    {
        #region Variable Declarations

        public Parameter<int>
            AnzahlWR;

        public Parameter<double>
            P_DC_Nenn,
            P_DC_Start,
            U_DC_Nenn,
            P_StandBy,
            P_Nacht,
            RkabelAC,
            Ver_KabelGesamt,
            AnzahlPhasen,
            S_AC_max,
            CosPhi,
            AbweichungNennwirkungsgrad,
            AbregelungsFaktor;

        public ParameterArray<double> WK_Kenn;

        private Spline Spline_WK_Kenn;

        private double PDCmaxACAbregelung;

        private double P_WR_DC_MPP;

        public Port<double>
            InIDC,
            InUDC,
            InUNetz,
            InPDCTest,
            hoehenWinkelSonneIn,
            kt,
            InSTCPower,
            OutUAC,
            OutIAC,
            OutPDCmaxACAbregelung;

        public SumPort
            Ea,
            Eb,
            EverlustACKabel,
            EverlustEtaAnpassung,
            EverlustZusatzAbregelung;

        public Port<int>
            OutAnzahlWR;

        public SumPort
            OutEMitAnzahlWR;

        public StateVariable<double>
            EtaUmwandlung0,
            EtaUmwandlung1; 

        #endregion Variable Declarations

        public Wechselrichter(string name, SimulationInfo info)
            : base(name, info)
        {
            #region Ports, States, and Parameters Creation and Initialisation

            // Input Ports
            InUDC = new Port<double>(this, "InUDC", info, VoltageContext.Instance, PortClassification.Input);
            InIDC = new Port<double>(this, "InIDC", info, CurrentContext.Instance, PortClassification.Input);

            // Input Ports für PDC
            InPDCTest = new Port<double>(this, "InPDCTest", info, PowerContext.Instance, PortClassification.Input);

            InUNetz = new Port<double>(this, "InUNetz", info, VoltageContext.Instance, PortClassification.Input);
            hoehenWinkelSonneIn = new Port<double>(this, "hoehenWinkelSonneIn", info, AngleContext.Instance, PortClassification.Input);
            kt = new Port<double>(this, "kt", info, Faktor0bis1.Instance, PortClassification.Input);
            InSTCPower = new Port<double>(this, "InSTCPower", info, PowerContext.Instance, PortClassification.Input);

            // Output Ports
            OutUAC = new Port<double>(this, "OutUAC", info, VoltageContext.Instance, PortClassification.Output);
            OutIAC = new Port<double>(this, "OutIAC", info, CurrentContext.Instance, PortClassification.Output);

            // Output Port PDC
            OutPDCmaxACAbregelung = new Port<double>(this, "OutPDCmaxACAbregelung", info, PowerContext.Instance, PortClassification.Output);

            Ea = new SumPort(this, "Ea", info, EnergyContext.Instance, PortClassification.Output);
            Eb = new SumPort(this, "Eb", info, EnergyContext.Instance, PortClassification.Output);
            EverlustACKabel = new SumPort(this, "EverlustACKabel", info, EnergyContext.Instance, PortClassification.Output);
            EverlustEtaAnpassung = new SumPort(this, "EverlustEtaAnpassung", info, EnergyContext.Instance, PortClassification.Output);
            EverlustZusatzAbregelung = new SumPort(this, "EverlustZusatzAbregelung", info, EnergyContext.Instance, PortClassification.Output);

            OutAnzahlWR = new Port<int>(this, "OutAnzahlWR", info, NumberOf.Instance, PortClassification.Output);
            OutEMitAnzahlWR = new SumPort(this, "OutEMitAnzahlWR", info, EnergyContext.Instance, PortClassification.Output);

            AnzahlWR = new Parameter<int>(this, "AnzahlWR", NumberOf.Instance);
            RkabelAC = new Parameter<double>(this, "RkabelAC", Resistance.Instance);
            Ver_KabelGesamt = new Parameter<double>(this, "Ver_KabelGesamt", Faktor0bis1.Instance);
            AnzahlPhasen = new Parameter<double>(this, "AnzahlPhasen", NumberOf.Instance);
            WK_Kenn = new ParameterArray<double>(this, "_WK_Kenn", Faktor0bis1.Instance);

            P_DC_Nenn = new Parameter<double>(this, "P_DC_Nenn", PowerContext.Instance);
            P_DC_Start = new Parameter<double>(this, "P_DC_Start", PowerContext.Instance);
            P_StandBy = new Parameter<double>(this, "P_StandBy", PowerContext.Instance);
            P_Nacht = new Parameter<double>(this, "P_Nacht", PowerContext.Instance);
            AbweichungNennwirkungsgrad = new Parameter<double>(this, "AbweichungNennwirkungsgrad", Faktor0bis1.Instance);
            U_DC_Nenn = new Parameter<double>(this, "U_DC_Nenn", VoltageContext.Instance);
            S_AC_max = new Parameter<double>(this, "S_AC_max", PowerContext.Instance);
            CosPhi = new Parameter<double>(this, "CosPhi", Faktor0bis1.Instance);
            AbregelungsFaktor = new Parameter<double>(this, "AbregelungsFaktor", Faktor0bis1.Instance);
            EtaUmwandlung0 = new StateVariable<double>(this, "EtaUmwandlung0", info, Faktor0bis1.Instance);
            EtaUmwandlung1 = new StateVariable<double>(this, "EtaUmwandlung1", info, Faktor0bis1.Instance);

            #endregion Ports, States, and Parameters Creation and Initialisation
        }

        #region Utility Method

        private double myRange(double a, double b, double f, double g, double i, double m, double o)
        {
            double r;
            // Zero DC current counts as standby or night. The result is negative, a consumption.
            // Below -0.174532925 rad (-10°) P_Nacht applies, otherwise P_StandBy.
            if (Math.Abs(b - 0) < 0.000001)
            {
                // Nacht (Sonne tiefer als -10°)
                if (o < -0.174532925)
                {
                    r = -i;
                }
                else
                {
                    r = -m;
                }
            }
            else
            {
                // Tag
                var p = a * b;
                // Day power is DC power times the efficiency times an extra factor g. Passing g =
                // 1 or KoError lets the caller separate out the voltage-deviation loss.
                r = p * f * g;
            }

            return r;
        }

        /// <summary>
        /// Berechnung der Leistung pro Wechselrichter bezogen auf die Nennleistung, erzeugt einen Quotienten.
        /// </summary>
        /// <param name="a">Gesamtleistung DC POI</param>
        /// <param name="b">Nenn-DC-Leistung des Wechselrichters</param>
        /// <returns>Leistung pro Wechselrichter bezogen auf die Nennleistung</returns>
        private double myC2(double a, double b)
        {
            return a / b;
        }

        /// <summary>
        /// Berechnung des Wechselrichterwirkungsgrades bezogen auf Nennleistung.
        /// </summary>
        /// <param name="a">Leistung (übergeben mit Faktor zwischen 0 und 1)</param>
        /// <param name="b">Wirkungsgradkennlinie</param>
        /// <returns>Wechselrichterwirkungsgrad</returns>
        private double myEtaWR(double a, Spline b)
        {
            // Loads below the start-power ratio return efficiency 0, so the inverter delivers
            // nothing.
            if (a < b.xWerte[0])                        // se la potenza è minore del primo valore dell'x dei WK Kenn valori, allora lo converto a 0
            {
                return 0;
            }

            if (a > 1)                                  // controllo se la potenza è maggiore di 1, x che non posso avere una potenza >1 potenza nominale
            {
                // Above nominal load the curve is not extrapolated. The efficiency at the last x value (1)
                // divided by the load is returned, so the value falls as 1/a from the nominal efficiency.
                return (b.GetY(b.xWerte[b.xWerte.GetUpperBound(0)]) * b.xWerte[b.xWerte.GetUpperBound(0)] / a);
            }

            return b.GetY(a);                           // in questo caso ritorno il valore della Y, (x,y) coppia di punti
        }

        /// <summary>
        /// Berechnung des Korrekturfaktors für die Abweichung von der Nennspannung
        /// </summary>
        /// <param name="a">DC-Spannung</param>
        /// <param name="b">Nenn-DC-Spannung</param>
        /// <param name="f">Abweichung Nennwirkungsgrad</param>
        /// <returns>Korrekturfaktor</returns>
        private double myKoError(double a, double b, double f)
        {
            // The loss grows linearly with the absolute voltage offset and is expressed in
            // percent. Example: 600 V against nominal 500 V with f = 0.01 gives 1 - 1/100 = 0.99.
            return 1 - (Math.Abs((a - b) * f) / 100);
        }

        /// <summary>
        /// Berechnung des maximal abregelbaren Stroms
        /// </summary>
        /// <param name="a">S_AC_max*cos Phi WR (Techn. Bemessungsleistung)</param>
        /// <param name="b">Spannung nach Wechselrichter</param>        
        /// <param name="f">RkabelAC</param>
        /// <param name="g">Ver_KabelGesamt</param>
        private double mySC(double a, double b, double f, double g)
        {
            // With only a quadratic cable resistance, the current solves I² + (U/R)·I - P/R = 0,
            // that is U·I + R·I² = P. The larger root is the positive one.
            if (f > 0 && g.Equals(0))
            {
                // In den Beispielen sind der Vollständigkeit halber noch die Widerstände für den Quadratanteil (RkabelAC) und für den 
                // linearen Anteil (Ver_KabelGesamt) genannt. Für die Wurzel wird der mathematische positive Wert genommen.

                // b = Spannung zw. Wechselrichter und POI
                // a = S * cosphi des Wechselrichters AKA Limit Aktive Leistung

                double x = b / (2 * f);
                double y = -a / f;
                double erg1 = -x + Math.Sqrt(Math.Pow(x, 2) - y);
                double erg2 = -x - Math.Sqrt(Math.Pow(x, 2) - y);

                return Math.Max(erg1, erg2);
            }
            {
                // Otherwise the current is P/U reduced by the linear loss share g. This branch is
                // also taken when both resistances are set.
                return ((a / b) * (1 - g)); // Berechung des maximal abregelbaren Stroms aus der AC Leistung und AC Spannung am Wechselrichter
            }
        }
        #endregion Utility Method

        #region Override methods

        #region SimulateTimeStep

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus simulationStatus = SimulationStatus.NotConverged;

            // Loop 0 runs first and sets P_WR_DC_MPP and the clipping limit. It returns Reset so
            // the step is simulated again with loop 1, which consumes those values. Reordering the
            // cases breaks P1/P2.
            switch (loop)
            {
                case 0:

                    // Returning NotConverged without advancing loop waits for both inputs in a
                    // later iteration.
                    if (!InPDCTest.NewValueAvailable || !InSTCPower.NewValueAvailable)
                    {
                        return simulationStatus;
                    }

                    // Abregelung PDC
                    PDCmaxACAbregelung = Math.Min(PDCmaxACAbregelung, InSTCPower.NewValue * AbregelungsFaktor.Value);
                    double myc21 = myC2(InPDCTest.NewValue, P_DC_Nenn.Value);
                    double EtaWR11 = myEtaWR(myc21, Spline_WK_Kenn);
                    EtaUmwandlung0.Value = EtaWR11;

                    P_WR_DC_MPP = InPDCTest.NewValue * EtaWR11;                   

                    // Dividing by EtaWR11 turns the AC-side limit back into a DC power. When the
                    // efficiency is 0, for example below the start power, the DC power is passed on.
                    OutPDCmaxACAbregelung.NewValue = EtaWR11 > 0 ? Math.Min(P_WR_DC_MPP, PDCmaxACAbregelung) / EtaWR11 : InPDCTest.NewValue; 

                    // nächster loop
                    this.loop++;

                    // simulationStatus
                    simulationStatus = SimulationStatus.Reset;
                    break;

                case 1:
                    simulationStatus = SimulationStatus.NotConverged;

                    if (!InUDC.NewValueAvailable || !InIDC.NewValueAvailable || !InUNetz.NewValueAvailable || !hoehenWinkelSonneIn.NewValueAvailable || !kt.NewValueAvailable)
                    {
                        return simulationStatus;
                    }

                    var UDC = InUDC.NewValue;
                    var IDC = InIDC.NewValue;
                    double myc2 = myC2(UDC * IDC, P_DC_Nenn.Value);

                    double EtaWR = myEtaWR(myc2, Spline_WK_Kenn);
                    EtaUmwandlung1.Value = EtaWR;

                    // myKoError
                    double KoError = myKoError(UDC, U_DC_Nenn.Value, AbweichungNennwirkungsgrad.Value);

                            
                    double myRange01 =      myRange(UDC, IDC, EtaWR, 1,           P_Nacht.Value, P_StandBy.Value, hoehenWinkelSonneIn.NewValue);
                    double myRange02 =      myRange(UDC, IDC, EtaWR, KoError,     P_Nacht.Value, P_StandBy.Value, hoehenWinkelSonneIn.NewValue);
                    double GetP1 = GetLeistungsaufteilung(this.kt.NewValue);
                    double P1 = GetP1FromLeistungsaufteilung(GetP1, P_WR_DC_MPP);     
                    double P2 = GetP2FromP1(P1, P_WR_DC_MPP);     

                    // Falls die AC Leistung größer als die maximal erlaubte ist wird sie abgeregelt.
                    
                    double PACAbgeregelt = (Math.Min(P1, PDCmaxACAbregelung) + Math.Min(P2, PDCmaxACAbregelung)) / 2;

                    PACAbgeregelt = Math.Min(PACAbgeregelt, myRange02);

                    double mSC = mySC(PACAbgeregelt, InUNetz.NewValue, this.RkabelAC.Value, this.Ver_KabelGesamt.Value);

                    // Falls der maximale Strom nach Wechselrichter Null ist, dann setze die Spannung gleich der Spannung am POI
                    double u_mpp = mSC.Equals(0) ? InUNetz.NewValue : PACAbgeregelt / mSC;

                    OutUAC.NewValue = u_mpp;

                    // The output current is the per-inverter current times the number of
                    // inverters. Energies Ea and Eb stay per single inverter.
                    OutIAC.NewValue = mSC * AnzahlWR.Value;

                    Ea.NewValue = UDC * IDC * this.info.StepSize;

                    // This is the energy lost to the voltage-correction factor only. At night both
                    // ranges are equal, so it is 0.
                    EverlustEtaAnpassung.NewValue = (myRange01 - myRange02) * info.StepSize; 
                    // The difference between the voltage-corrected power and the clipped AC power
                    // is booked as the additional clipping loss.
                    EverlustZusatzAbregelung.NewValue = (myRange02 - PACAbgeregelt) * info.StepSize; 
                    // entspricht der Abregelung durch cosphi.

                    double EverlustKabel = 0;

                    // Verluste Kabel: RkabelAC und Ver_KabelGesamt sind eine Art Ersatzwiderstand über eine lange Strecke
                    // RkabelAC ist 0 bis 0,341, durchaus möglich dass dann gar keine Verluste berechnet werden

                    if (RkabelAC.Value > 0)//Denn der vorher berechnete Strom entspricht ja nicht genau dem Strom berechnet aus Spannung und Leistung am POI.
                    {
                        EverlustKabel = mSC * mSC * RkabelAC.Value * this.info.StepSize;
                    }

                    // If both cable parameters are positive, this linear-loss formula overrides
                    // the quadratic one.
                    if (Ver_KabelGesamt.Value > 0)
                    {
                        EverlustKabel = mSC * (u_mpp - InUNetz.NewValue) * this.info.StepSize;
                    }

                    this.EverlustACKabel.NewValue = EverlustKabel;

                    double AusgabeLeistung = PACAbgeregelt * info.StepSize;

                    // Output - AC Energie
                    Eb.NewValue = AusgabeLeistung;

                    // Output - AnzahlWR
                    OutAnzahlWR.NewValue = AnzahlWR.Value;

                    // Output - Energie mit AnzahlWR - AnzahlWR * einzelner Wechselrichter Wert
                    OutEMitAnzahlWR.NewValue = AusgabeLeistung * AnzahlWR.Value;

                    // nächster loop
                    this.loop = 0;

                    // simulationStatus
                    simulationStatus = SimulationStatus.Converged;
                    break;
            }

            return simulationStatus;
        }

        #endregion SimulateTimeStep

        #region Initialise

        protected override void Initialise()
        {
            base.Initialise();
            #region Initialise PDC

            double[] xwerte = new double[7];
            // The first curve point is the start power relative to nominal. If the nominal power
            // is 0 it falls back to 0 to avoid a division by zero. WK_Kenn must supply seven y
            // values matching these x points.
            xwerte[0] = P_DC_Nenn.Value > 0 ? (P_DC_Start.Value / P_DC_Nenn.Value) : 0;

            xwerte[1] = 0.05d;
            xwerte[2] = 0.1d;
            xwerte[3] = 0.2d;
            xwerte[4] = 0.3d;
            xwerte[5] = 0.5d;
            xwerte[6] = 1d;
            this.Spline_WK_Kenn = new Spline(xwerte, WK_Kenn.Value);
            #endregion
            // This is the initial AC active-power limit per inverter. Loop 0 then tightens it
            // further.
            PDCmaxACAbregelung = S_AC_max.Value * CosPhi.Value;
            // Einmaliges Ausführen zur Vorbereitung der Berechnung.
        }
        #endregion Initialise

        /// <summary>
        /// The result is a split factor f in (0,1], derived from the clearness index kt.
        /// </summary>
        public double GetLeistungsaufteilung(double kt)
        {
            var f = 1d;

            // The factor changes only for 0.5 < kt < 0.9. Example: kt 0.7 gives 1 - (1 - 0.49)/2.4
            // = 0.7875. At either boundary it is about 0.896 or 0.992, so it jumps back to 1
            // outside the range.
            if (kt < 0.9d && kt > 0.5d)
                f = 1 - (1 - (kt * kt))/2.4;

            return f;
        }
        public double GetP1FromLeistungsaufteilung(double f, double p)
        {
            return p / f;
        }
        public double GetP2FromP1(double p1, double p)
        {
            return 2 * p - p1;
        }

        #endregion Override methods
    }
}
