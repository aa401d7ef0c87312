/*
 * Models a photovoltaic module with a single-diode equation and builds a ten-point current/voltage
 * curve for the present module temperature and irradiance. Initialise must run first, thermics
 * before electrics. That step fills the shared IU1DiodeModel.ModelParameter set and the scaling
 * fields mppCurrentRatio and currentScale. Simulate then rebuilds curve and results and writes
 * open-circuit, short-circuit and maximum-power values back to the linked RefPVModul. GetI and
 * GetU interpolate linearly on the curve from the latest Simulate call, so they need at least one
 * Simulate call before use.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// RefPVModul 1-Diodenmodell
    /// </summary>
    public class RefPVModul1D :SubComponent,IRefModul 
    {
        
        #region Parameters for ordered structures

        //muss mit der Anzahl der Ausgangsgleichungen bzw. mit der Anzahl der Spalten des Konstantenarray übereinstimmen
        private const int CurvePoints = 10;

        /// <summary>
        /// Indices into the eight-element results array that Simulate fills; CurvePoints sets the
        /// column count of curve.
        /// </summary>
        private const int ResultUoc = 0;

        private const int ResultIsc = 1;

        private const int ResultUmpp = 2;

        private const int ResultImpp = 3;

        private const int ResultPmpp = 4;

        private const int ResultFillFactor = 5;

        private const int ResultEfficiency = 6;

        private const int ResultSpare = 7;


        #region rows of the IV-curve array

        /// <summary>
        /// Row indices of the 3 x CurvePoints curve array; column 0 is the open-circuit point with
        /// zero current.
        /// </summary>
        private const int RowCurrent = 0;

        private const int RowVoltage = 1;

        private const int RowPower = 2;

        /// <summary>
        /// Passed both to CalcutateStandardParameters and to GetTheta, so derived and simulated
        /// parameters use the same exponent.
        /// </summary>
        private const double TemperatureExponent = 3.0;

        #endregion

        #endregion

        #region Parameters
        /// <summary>
        /// Number of Cells
        /// </summary>
        public Parameter<double> NrOfCells;

        /// <summary>
        /// Number of Strings
        /// </summary>
        public Parameter<double> NrOfStrings;

        /// <summary>
        /// Band Gap of Solar Cell
        /// </summary>
        public Parameter<double> EGap;

        /// <summary>
        /// C1 Parameter for IV-Curve
        /// </summary>
        public Parameter<double> C1;

        /// <summary>
        /// C2 Parameter for IV-Curve
        /// </summary>
        public Parameter<double> C2;

        /// <summary>
        /// Slope Parameter for IV-Curve
        /// </summary>
        public Parameter<double> M;

        /// <summary>
        /// I/U-saturation Parameter
        /// </summary>
        public Parameter<double> Cs;

        /// <summary>
        /// Serial Resistance at standard conditions
        /// </summary>
        public Parameter<double> RsSTC;

        /// <summary>
        /// Shunt Resistance at standard conditions
        /// </summary>
        public Parameter<double> RpSTC;

        public Parameter<double> IphSTC;
        /// <summary>
        /// Installation parameter for thermics
        /// </summary>
        public Parameter<int> Einbau;
        #endregion

        #region State

        private RefPVModul referenceModul;

        /// <summary>
        /// ImppSTC / I0STC, for example 7.5 / 8 = 0.9375; it splits the curve currents into a
        /// below-MPP and an above-MPP part.
        /// </summary>
        private double mppCurrentRatio;

        /// <summary>
        /// I0STC / NrOfStrings / IphSTC, so at iph == IphSTC the scaled short-circuit current
        /// equals I0STC; e.g. 8 / 2 / 4 = 1, then Isc = 4 * 2 * 1 = 8.
        /// </summary>
        private double currentScale;

        /// <summary>
        /// Recomputed on every Simulate call from RpSTC and the irradiance.
        /// </summary>
        private double shuntResistance;

        /// <summary>
        /// Reallocated by each Simulate call; GetI and GetU read whatever the last call produced.
        /// </summary>
        private double[,] curve;
        private double[] results;

        #endregion

        private RefPVModul modul;

        private LinearInterpolation uVonIKennlinie;
        private LinearInterpolation uVonIKennlinieDiffus;

        private ConcurrentDictionary<string, LinearInterpolation> schonGerechneteUvonIKennlinie;

        /// <summary>
        /// Basic Constructor
        /// </summary>
        /// <param name="parent">Parent Component</param>
        /// <param name="name">Name</param>
        [MethodImpl( MethodImplOptions.NoInlining )]
        public RefPVModul1D( Component parent, string name ) :
            base( parent, name )
        {
            // Registers PVGenerator as a component type that uses this sub-component.
            TypesOfComponentThatUseThisClass.Add( typeof( PVGenerator ) );

            NrOfCells = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 13992 ), NumberOf.Instance );
            
            NrOfStrings = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14014 ), NumberOf.Instance );
           
            EGap = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14040 ), EnergyContext.Instance );
            
            C1 = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14052 ), CurrentContext.Instance );

            C2 = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14060 ), CurrentContext.Instance );

            M = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14068 ), CurrentContext.Instance );
            
            Cs = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14074 ), CurrentContext.Instance );

           
            RsSTC = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14082 ), Resistance.Instance );
            
            RpSTC = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14098 ), Resistance.Instance );

            IphSTC = new Parameter<double>( this, HiddenStrings.HiddenStringTable.Get( 14114 ), CurrentContext.Instance );

            Einbau = new Parameter<int>( this, HiddenStrings.HiddenStringTable.Get( 14132 ), IndikatorNumber.Instance );

            
            // The linked module receives this instance, and InitialiseElectric and Simulate read
            // and write its values.
            Modul = new RefPVModul( parent, this, name );
        }



        /// <summary>
        /// verweis auf das gleichnamige Modul
        /// </summary>
        public RefPVModul Modul
        {
            [MethodImpl( MethodImplOptions.NoInlining )]
            get
            {
                return modul;
            }
            [MethodImpl( MethodImplOptions.NoInlining )]
            set
            {
                modul = value;
            }
        }

        /// <summary>
        /// Interpolation of Y(I/U) Curve
        /// </summary>
        public LinearInterpolation UvonIKennlinie
        {
            [MethodImpl( MethodImplOptions.NoInlining )]
            get
            {
                return uVonIKennlinie;
            }
            [MethodImpl( MethodImplOptions.NoInlining )]
            set
            {
                uVonIKennlinie = value;
            }
        }

        /// <summary>
        /// diffusity-calculation
        /// </summary>
        public LinearInterpolation UvonIKennlinieDiffus
        {
            [MethodImpl( MethodImplOptions.NoInlining )]
            get
            {
                return uVonIKennlinieDiffus;
            }
            [MethodImpl( MethodImplOptions.NoInlining )]
            set
            {
                uVonIKennlinieDiffus = value;
            }
        }

        /// <summary>
        /// Dictionary that saves already calcualted IV-curves
        /// </summary>
        public ConcurrentDictionary<string, LinearInterpolation> SchonGerechneteUvonIKennlinie
        {
            [MethodImpl( MethodImplOptions.NoInlining )]
            get
            {
                return schonGerechneteUvonIKennlinie;
            }
            [MethodImpl( MethodImplOptions.NoInlining )]
            set
            {
                schonGerechneteUvonIKennlinie = value;
            }
        }





        #region IModul Member

        [MethodImpl( MethodImplOptions.NoInlining )]
        public void CalculateParameters()
        {
            // Temperature coefficient of the short-circuit current relative to I0STC, e.g. 0.004 /
            // 8 = 0.0005 per kelvin.
            double relativeCurrentCoefficient = Modul.dI_dT.Value / Modul.I0STC.Value;

            IU1DiodeModel.CalcutateStandardParameters( Modul.U0STC.Value, Modul.I0STC.Value, Modul.UmppSTC.Value, Modul.ImppSTC.Value, relativeCurrentCoefficient, NrOfCells.Value, NrOfStrings.Value, M.Value, EGap.Value, TemperatureExponent );

        }

        [MethodImpl( MethodImplOptions.NoInlining )]
        public void Initialise( SimulationInfo info )
        {
            // Thermics run first, so Modul.modulThermie exists before anything else needs the
            // module temperature.
            InitialiseThermics( info );
            InitialiseElectric();
        }

        [MethodImpl( MethodImplOptions.NoInlining )]
        public void InitialiseElectric()
        {
            // The correction steps on the next lines and the STC values they read depend on the
            // parameter arrays being set up here.
            Modul.InitialiseParameterArrays();

            Modul.I0STCKorrigiert = Modul.KorrigiereUmHerstellerabweichung( Modul.I0STC.Value, Modul.Herstellerabweichung.Value );
            Modul.ImppSTCKorrigiert = Modul.KorrigiereUmHerstellerabweichung( Modul.ImppSTC.Value, Modul.Herstellerabweichung.Value );



            // Either the diode parameters are derived from datasheet STC values and printed, or
            // the user-entered C1, C2, Cs, RsSTC, RpSTC and IphSTC are copied in. Only the else
            // branch assigns IphSTC here.
            if( Modul.KennlinieAusSTC == true )
            {
                CalculateParameters();
                Console.WriteLine( HiddenStrings.HiddenStringTable.Get( 14148 ) + IU1DiodeModel.ModelParameter.C1 );
                Console.WriteLine( HiddenStrings.HiddenStringTable.Get( 14160 ) + IU1DiodeModel.ModelParameter.C2 );
                Console.WriteLine( HiddenStrings.HiddenStringTable.Get( 14172 ) + IU1DiodeModel.ModelParameter.Cs );
                Console.WriteLine( HiddenStrings.HiddenStringTable.Get( 14184 ) + IU1DiodeModel.ModelParameter.RsSTC );
                Console.WriteLine( HiddenStrings.HiddenStringTable.Get( 14196 ) + IU1DiodeModel.ModelParameter.RpSTC );
            }
            else
            {
                IU1DiodeModel.ModelParameter.C1 = C1.Value;
                IU1DiodeModel.ModelParameter.C2 = C2.Value;
                IU1DiodeModel.ModelParameter.Cs = Cs.Value;
                IU1DiodeModel.ModelParameter.RsSTC = RsSTC.Value;
                IU1DiodeModel.ModelParameter.RpSTC = RpSTC.Value;
                IU1DiodeModel.ModelParameter.IphSTC = IphSTC.Value;
            }


            // These scaling fields must be set after ModelParameter.IphSTC is final, because
            // currentScale divides by it.
            mppCurrentRatio = Modul.ImppSTC.Value / Modul.I0STC.Value;
            currentScale = Modul.I0STC.Value / NrOfStrings.Value / IU1DiodeModel.ModelParameter.IphSTC;

        }

        [MethodImpl( MethodImplOptions.NoInlining )]
        public void InitialiseThermics( SimulationInfo info )
        {
            // Einbau selects the mounting type of the thermal model.
            Modul.modulThermie = new ModulThermieKlassisch( info ) { modultyp = Einbau.Value };
            Modul.modulThermie.Init();
        }



        [MethodImpl( MethodImplOptions.NoInlining )]
        public void Simulate( bool withDiffuse )
        {
            // Fresh arrays on every call, so no values carry over from the previous time step.
            curve = new double[3, CurvePoints];
            results = new double[8];
            // The maximum search below starts from zero, so only positive power can become the
            // MPP; if none is positive, Impp and Umpp stay 0.
            results[ResultPmpp] = 0.0;
            double tModul = Modul.mTmodul.Value;
            double g = Modul.Einstrahlung;
            // Converts the band gap from electron volts to joules with the elementary charge.
            double eGap = EGap.Value * 1.602176565E-19;
            double thermalVoltage = IUDiodeModel.GetThermalVoltage( tModul );
            double iph = IUDiodeModel.GetPhotoCurrent( g, tModul, IU1DiodeModel.ModelParameter.C1, IU1DiodeModel.ModelParameter.C2 ); // A
            double theta = IUDiodeModel.GetTheta( tModul, TemperatureExponent );
            double gamma = IUDiodeModel.GetGamma( tModul, eGap, M.Value );
            double saturationCurrent = IUDiodeModel.GetSaturationCurrent( IU1DiodeModel.ModelParameter.Cs, theta, gamma );
            double uoc = IUDiodeModel.GetUoc( iph, saturationCurrent, thermalVoltage );
            // Scales the shunt resistance inversely with irradiance: at g = 1000 it equals RpSTC,
            // at g = 500 it is twice RpSTC. With g = 0 the double division yields infinity.
            shuntResistance = IU1DiodeModel.ModelParameter.RpSTC * 1000.0 / g;

            curve[RowCurrent, 0] = 0.0;
            // Point 0 is solved at zero current with uoc passed in; each later point passes the
            // previous point's voltage in that same argument.
            curve[RowVoltage, 0] = IU1DiodeModel.Iterate( curve[RowCurrent, 0], uoc, thermalVoltage, iph, saturationCurrent, M.Value, IU1DiodeModel.ModelParameter.RsSTC, shuntResistance );

            for( int i = 2; i <= 5; ++i )
            {
                // Columns 1 to 4 rise along a sine from sin(0.2π) to sin(0.5π) = 1 of the scaled
                // MPP current; the points bunch up near column 4. With iph * currentScale = 8 and
                // ratio 0.9, column 1 is 0.588 * 7.2 ≈ 4.23 and column 4 is 7.2.
                curve[RowCurrent, i - 1] = Math.Sin( (double)i / 10.0 * Math.PI ) * iph * currentScale * mppCurrentRatio;
                curve[RowVoltage, i - 1] = IU1DiodeModel.Iterate( curve[RowCurrent, i - 1], curve[RowVoltage, i - 2], thermalVoltage, iph, saturationCurrent, M.Value, IU1DiodeModel.ModelParameter.RsSTC, shuntResistance );
            }
            for( int i = 6; i <= CurvePoints; ++i )
            {
                // Columns 5 to 9 add a second sine share of the remaining current on top of the
                // MPP current. Column 9 reaches the full iph * currentScale, 7.2 + 0.8 = 8.0 in
                // the example above.
                curve[RowCurrent, i - 1] = iph * currentScale * mppCurrentRatio + Math.Sin( ( (double)i - 5.0 ) / 10.0 * Math.PI ) * iph * currentScale * ( 1.0 - mppCurrentRatio );
                curve[RowVoltage, i - 1] = IU1DiodeModel.Iterate( curve[RowCurrent, i - 1], curve[RowVoltage, i - 2], thermalVoltage, iph, saturationCurrent, M.Value, IU1DiodeModel.ModelParameter.RsSTC, shuntResistance );
            }

            for( int i = 1; i <= CurvePoints; ++i )
            {
                // The maximum of these point products gives the MPP, so accuracy depends on the
                // ten sampled points; no search runs between them.
                curve[RowPower, i - 1] = curve[RowCurrent, i - 1] * curve[RowVoltage, i - 1];
                if( curve[RowPower, i - 1] > results[ResultPmpp] )
                {
                    results[ResultImpp] = curve[RowCurrent, i - 1];
                    results[ResultUmpp] = curve[RowVoltage, i - 1];
                    results[ResultPmpp] = curve[RowPower, i - 1];

                }
            }
            // Short-circuit current taken from the photocurrent, not from the curve; at STC it
            // reproduces I0STC via currentScale.
            results[ResultIsc] = iph * NrOfStrings.Value * currentScale; // Ic_stc
            results[ResultUoc] = curve[RowVoltage, 0];  // Uoc_stc

            // Scales the point values to module level: voltages by cells per string, currents by
            // strings, power by cells.
            results[ResultUoc] = results[ResultUoc] * NrOfCells.Value / NrOfStrings.Value;                     // Voc_stc Panelspannung im Leerlauf
            results[ResultUmpp] = results[ResultUmpp] * NrOfCells.Value / NrOfStrings.Value;                     // Vmp_stc
            results[ResultImpp] = results[ResultImpp] * NrOfStrings.Value;             // Imp_stc
            results[ResultPmpp] = results[ResultPmpp] * NrOfCells.Value;               // Pmp_stc
            // Efficiency divides by area times irradiance; with g = 0 the double division gives
            // infinity or NaN instead of throwing.
            results[ResultEfficiency] = results[ResultPmpp] / ( Modul.Area.Value * g );                       // Eff(STC)
            results[ResultFillFactor] = results[ResultPmpp] / ( results[ResultUoc] * results[ResultIsc] );  // FF(STC)

            //generator bekommt werte....
            Modul.U0 = results[ResultUoc];
            // These values are the module outputs that other components read after each Simulate
            // call.
            Modul.I0 = results[ResultIsc];
            Modul.Umpp = results[ResultUmpp];
            Modul.Impp = results[ResultImpp];
        }

        [MethodImpl( MethodImplOptions.NoInlining )]
        public double GetI( double u )
        {
            double result = 0.0;
            // Curve voltages fall as current rises, so the first point below u bounds the segment.
            // k = max(i, 1) uses segment 0-1 when u exceeds the open-circuit voltage, which
            // extrapolates to a negative current.
            for( int i = 0; i < CurvePoints; ++i )
            {
                if( u > curve[RowVoltage, i] )
                {
                    int k = Math.Max( i, 1 );
                    result = curve[RowCurrent, k] + ( curve[RowCurrent, k] - curve[RowCurrent, k - 1] ) / ( curve[RowVoltage, k] - curve[RowVoltage, k - 1] ) * ( u - curve[RowVoltage, k] );
                    break;
                }
            }
            // Stays 0.0 when u is not above any stored voltage.
            return result;
        }
        [MethodImpl( MethodImplOptions.NoInlining )]
        public double GetU( double i )
        {
            double result = 0.0;
            // Scans from the highest current down. k = min(j + 1, 9) uses the last segment when i
            // exceeds the column 9 current, which extrapolates past it.
            for( int j = 9; j >= 0; j-- )
            {
                if( i > curve[RowCurrent, j] )
                {
                    int k = Math.Min( j + 1, CurvePoints - 1 );
                    result = curve[RowVoltage, k] + ( curve[RowVoltage, k] - curve[RowVoltage, k - 1] ) / ( curve[RowCurrent, k] - curve[RowCurrent, k - 1] ) * ( i - curve[RowCurrent, k] );
                    break;
                }
            }
            // Stays 0.0 when i is not above the zero current of point 0.
            return result;
        }
        #endregion
    }
}
