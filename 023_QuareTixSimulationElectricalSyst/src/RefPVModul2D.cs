/*
 * Builds current–voltage characteristics of a PV module from a two-diode model and exposes them as
 * interpolation tables. Initialise first sets up the thermal model and then the electrical model.
 * The diode parameters are either derived from the datasheet STC values or copied from the 2D
 * parameters into IU2DiodesModel.ModelParameter, and a run at irradiance 1000 and 298.15 K fixes
 * the STC maximum power. On each step, the public Simulate reads irradiance and module temperature
 * from the wrapped RefPVModul and samples a string-level curve. It scales that curve to the whole
 * module and stores U(I) and I(U) tables, which GetU and GetI then read. Initialise must run
 * before Simulate, because the two current ratios it sets place every sample.
 */
using System;
using System.Collections.Concurrent;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    public class RefPVModul2D : SubComponent, IRefModul
    {
        public Parameter<int> NrOfStrings, Einbau;
        public Parameter<double> EGap, C1, C2, M1, M2, Cs1, Cs2, RsSTC, RpSTC, IphSTC;
        public Parameter<bool> Calculate2DStandardParameters;
        /// <summary>
        /// ImppSTC divided by I0STC, set in InitialiseElectric; it splits the sampled current range
        /// into the part below the MPP level and the part above it. It stays zero until then, which
        /// would make every sampled current zero.
        /// </summary>
        private double mppCurrentRatio;
        /// <summary>
        /// Per-string I0STC divided by the model's IphSTC, mapping the diode model's photocurrent
        /// to the datasheet short-circuit current; e.g. I0STC 9 with 2 strings and IphSTC 4.5 gives
        /// 1.0.
        /// </summary>
        private double photoCurrentScale;
        /// <summary>
        /// Overwritten by every curve computation from RpSTC and the irradiance, so it only holds
        /// the value of the most recent call.
        /// </summary>
        private double parallelResistance;
        private RefPVModul modul;
        private LinearInterpolation uvonIKennlinie;
        private LinearInterpolation uvonIKennlinieDiffus;
        private ConcurrentDictionary<string,LinearInterpolation> schonGerechneteUvonIKennlinie;
        private LinearInterpolation ivonUKennlinie;
        /// <summary>
        /// The sample layout assumes 20: the first sine ramp ends at index 9 and the second reaches
        /// sin(π/2) exactly at index 19, and the MPP refinement also divides by 20.
        /// </summary>
        private const int NumberOfPoints = 20;
        /// <summary>
        /// Kappa1Default is written only when the entered 2D parameters are used, while
        /// Kappa2Default is written in both branches of InitialiseElectric.
        /// </summary>
        private const double Kappa1Default = 3.0;
        private const double Kappa2Default = 2.5;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public RefPVModul2D(Component parent, string name)
            : base(parent, name)
        {
            base.TypesOfComponentThatUseThisClass.Add(typeof(PVGenerator));
            NrOfStrings = new Parameter<int>(this, "2D_NrOfStrings", NumberOf.Instance);
            EGap = new Parameter<double>(this, "2D_E_gap", EnergyContext.Instance);
            C1 = new Parameter<double>(this, "2D_C1", CurrentContext.Instance);
            C2 = new Parameter<double>(this, "2D_C2", CurrentContext.Instance);
            M1 = new Parameter<double>(this, "2D_M1", CurrentContext.Instance);
            M2 = new Parameter<double>(this, "2D_M2", CurrentContext.Instance);
            Cs1 = new Parameter<double>(this, "2D_CS1", CurrentContext.Instance);
            Cs2 = new Parameter<double>(this, "2D_CS2", CurrentContext.Instance);
            RsSTC = new Parameter<double>(this, "2D_Rs", Resistance.Instance);
            RpSTC = new Parameter<double>(this, "2D_Rp", Resistance.Instance);
            IphSTC = new Parameter<double>(this, "2D_Iph", CurrentContext.Instance);
            Calculate2DStandardParameters = new Parameter<bool>(this, "2D-Standardparameter berechnen", YesNo.Instance);
            Einbau = new Parameter<int>(this,"Montageart",IndikatorNumber.Instance);
            // The wrapped RefPVModul holds the datasheet STC values, the current irradiance and
            // temperature, and receives U0, I0, Umpp and Impp from every curve computation.
            Modul = new RefPVModul(parent, this, name);
        }
        public RefPVModul Modul
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return modul; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { modul = value; }
        }
        public LinearInterpolation UvonIKennlinie
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return uvonIKennlinie; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { uvonIKennlinie = value; }
        }
        public LinearInterpolation UvonIKennlinieDiffus
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return uvonIKennlinieDiffus; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { uvonIKennlinieDiffus = value; }
        }
        public ConcurrentDictionary<string,LinearInterpolation> SchonGerechneteUvonIKennlinie
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return schonGerechneteUvonIKennlinie; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { schonGerechneteUvonIKennlinie = value; }
        }
        public LinearInterpolation IvonUKennlinie
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return ivonUKennlinie; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { ivonUKennlinie = value; }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void CalculateParameters()
        {
            // Temperature coefficients are passed as fractions of the STC value per kelvin, e.g.
            // dU_dT -0.12 over U0STC 37.5 gives -0.0032.
            double relativeCurrentCoefficient = modul.dI_dT.Value / modul.I0STC.Value;
            double relativeVoltageCoefficient = modul.dU_dT.Value / modul.U0STC.Value;
            IU2DiodesModel.CalcutateStandardParameters(modul.U0STC.Value, modul.I0STC.Value, modul.UmppSTC.Value, modul.ImppSTC.Value, relativeVoltageCoefficient, relativeCurrentCoefficient, modul.NrOfCells.Value,NrOfStrings.Value);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Initialise(SimulationInfo info)
        {
            InitialiseThermics(info);
            InitialiseElectric();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void InitialiseElectric()
        {
            // I0STCKorrigiert must be set before any curve run, because the saturation current
            // calculation reads it on every run.
            modul.InitialiseParameterArrays();
            modul.I0STCKorrigiert = modul.KorrigiereUmHerstellerabweichung(modul.I0STC.Value, modul.Herstellerabweichung.Value);
            modul.ImppSTCKorrigiert = modul.KorrigiereUmHerstellerabweichung(modul.ImppSTC.Value, modul.Herstellerabweichung.Value);
            // Either derive the two-diode parameters from the datasheet values, or take the
            // entered 2D parameters as they are.
            if (Cs1.Equals(0) || Calculate2DStandardParameters.Value)
            {
                CalculateParameters();
            }
            else
            {
                IU2DiodesModel.ModelParameter.Kappa1 = Kappa1Default;
                IU2DiodesModel.ModelParameter.C1 = C1.Value;
                IU2DiodesModel.ModelParameter.C2 = C2.Value;
                IU2DiodesModel.ModelParameter.Cs1 = Cs1.Value;
                IU2DiodesModel.ModelParameter.Cs2 = Cs2.Value;
                IU2DiodesModel.ModelParameter.RsSTC = RsSTC.Value;
                IU2DiodesModel.ModelParameter.RpSTC = RpSTC.Value;
                IU2DiodesModel.ModelParameter.IphSTC = IphSTC.Value;
            }
            IU2DiodesModel.ModelParameter.Kappa2 = Kappa2Default;
            // Both ratios must be set before the STC run below, which uses them to place the
            // current samples.
            mppCurrentRatio = modul.ImppSTC.Value / modul.I0STC.Value;
            photoCurrentScale = modul.I0STC.Value / (double)NrOfStrings.Value / IU2DiodesModel.ModelParameter.IphSTC;
            // STC run whose MPP voltage and current give the reference maximum power; the returned
            // tables are discarded.
            Simulate(1000.0, 298.15);
            modul.PmppSTC = modul.Impp * modul.Umpp;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void InitialiseThermics(SimulationInfo info)
        {
            // Einbau selects the mounting type of the classic thermal model, which is initialised
            // right after construction.
            modul.modulThermie = new ModulThermieKlassisch(info)
            {
                modultyp = Einbau.Value
            };
            modul.modulThermie.Init();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Simulate(bool withDiffuse)
        {
            // Any curves cached during the previous call are discarded on every call.
            SchonGerechneteUvonIKennlinie = new ConcurrentDictionary<string, LinearInterpolation>();
            // Irradiance up to 1.0 is treated as darkness, so all outputs are zeroed instead of
            // solving the diode model.
            if (modul.Einstrahlung > 1.0)
            {
                LinearInterpolation[] characteristics = Simulate(modul.Einstrahlung, modul.mTmodul.Value);
                double mppPower = modul.Umpp * modul.Impp;
                if (mppPower > 0.0)
                {
                    // Efficiency change from temperature relative to 298.15 K; e.g. dEta_dT 0.004
                    // with the module at 318.15 K gives -0.08. It is only computed when the
                    // resulting MPP power is positive.
                    double efficiencyChange = (0.0 - modul.dEta_dT.Value) * (modul.mTmodul.Value - 298.15);
                    modul.EtaTemperaturverlust = efficiencyChange;
                }
                else
                {
                    modul.EtaTemperaturverlust = 0.0;
                }
                UvonIKennlinie = characteristics[0];
                IvonUKennlinie = characteristics[1];
                if (withDiffuse)
                {
                    // The diffuse curve reuses the module temperature, and only its U(I) table is
                    // kept.
                    LinearInterpolation[] diffuseCharacteristics = Simulate(modul.DiffusEinstrahlung, modul.mTmodul.Value);
                    UvonIKennlinieDiffus = diffuseCharacteristics[0];
                }
                return;
            }
            modul.U0 = 0.0;
            modul.I0 = 0.0;
            modul.Umpp = 0.0;
            modul.Impp = 0.0;
            modul.EtaTemperaturverlust = 0.0;
            // One-point table at zero current and voltage. IvonUKennlinie keeps its previous value
            // here, but GetI does not read it while irradiance is at or below 1.0.
            UvonIKennlinie = new LinearInterpolation(new double[1], new double[1]);
            if (withDiffuse)
            {
                // The same object as the direct table, so both references point to one instance.
                UvonIKennlinieDiffus = UvonIKennlinie;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private LinearInterpolation[] Simulate(double G, double Theta)
        {
            double mppVoltage = 0.0;
            double mppCurrent = 0.0;
            double maxPower = 0.0;
            double[] currents = new double[NumberOfPoints];
            double[] voltages = new double[NumberOfPoints];
            double[] powers = new double[NumberOfPoints];
            // The bandgap is always taken at 298.15 K, not at Theta, and is converted from joules
            // to electronvolts with the elementary charge.
            double bandgapSiliciumInJoule = IUDiodeModel.GetBandgapSiliciumInJoule(298.15);
            double bandgapSiliciumInEV = bandgapSiliciumInJoule / 1.602176565E-19;
            double thermalVoltage = IUDiodeModel.GetThermalVoltage(Theta);
            double photoCurrent = IUDiodeModel.GetPhotoCurrent(G, Theta, IU2DiodesModel.ModelParameter.C1, IU2DiodesModel.ModelParameter.C2);
            double theta = IUDiodeModel.GetTheta(Theta, IU2DiodesModel.ModelParameter.Kappa1);
            double theta2 = IUDiodeModel.GetTheta(Theta, IU2DiodesModel.ModelParameter.Kappa2);
            double gamma = IUDiodeModel.GetGamma(Theta, bandgapSiliciumInJoule, M1.Value);
            double gamma2 = IUDiodeModel.GetGamma(Theta, bandgapSiliciumInJoule, M2.Value);
            // Reference thermal voltage at 298.15 K. It is used with the STC open-circuit voltage
            // and the corrected short-circuit current to get the saturation current at STC, which
            // GetIs then moves to Theta.
            double thermalVoltage2 = IUDiodeModel.GetThermalVoltage(298.15);
            double is0 = IUDiodeModel.GetIs0(modul.U0STC.Value, modul.I0STCKorrigiert, modul.NrOfCells.Value,NrOfStrings.Value, thermalVoltage2);
            double iS = IUDiodeModel.GetIs(is0, Theta, bandgapSiliciumInEV, thermalVoltage);
            // Holds the result of GetUoc and seeds the solver for the zero-current sample.
            double uShort = IUDiodeModel.GetUoc(photoCurrent, iS, thermalVoltage);
            double saturationCurrent = IUDiodeModel.GetSaturationCurrent(IU2DiodesModel.ModelParameter.Cs1, theta, gamma);
            double saturationCurrent2 = IUDiodeModel.GetSaturationCurrent(IU2DiodesModel.ModelParameter.Cs2, theta2, gamma2);
            // The parallel resistance rises as irradiance falls: at G 500 it is twice RpSTC here,
            // or about 1.19 times RpSTC with the 0.25 exponent below.
            parallelResistance = IU2DiodesModel.ModelParameter.RpSTC * Math.Pow(1000.0 / G, 1.0);
            double irradianceFactor = 1.0;
            if (modul.KennlinieAusSTC)
            {
                // With KennlinieAusSTC, all currents are scaled by a factor rising linearly from
                // 0.98 toward 1.0 at G 1000, e.g. 0.99 at G 500.
                irradianceFactor = 0.98 + 0.020000000000000018 * G / 1000.0;
                parallelResistance = IU2DiodesModel.ModelParameter.RpSTC * Math.Pow(1000.0 / G, 0.25);
            }
            currents[0] = 0.0;
            voltages[0] = IU2DiodesModel.Iterate(currents[0], uShort, thermalVoltage, photoCurrent, saturationCurrent, saturationCurrent2, IU2DiodesModel.ModelParameter.RsSTC, parallelResistance, M1.Value, M2.Value);
            // First ramp: sin(i/20·π) reaches 1 at i 10, so samples 1 to 9 rise from about 31 % of
            // the MPP-level current (photocurrent × photoCurrentScale × mppCurrentRatio) up to
            // that level. Each voltage is solved from the previous sample's voltage as a start
            // value, so the samples must be computed in order.
            for (int i = 2; i <= 10; i++)
            {
                currents[i - 1] = Math.Round(Math.Sin((double)i / 20.0 * Math.PI) * photoCurrent * photoCurrentScale * mppCurrentRatio, 3);
                voltages[i - 1] = IU2DiodesModel.Iterate(currents[i - 1], voltages[i - 2], thermalVoltage, photoCurrent, saturationCurrent, saturationCurrent2, IU2DiodesModel.ModelParameter.RsSTC, parallelResistance, M1.Value, M2.Value);
            }
            // The second ramp adds the remaining share of the scaled photocurrent along a sine,
            // reaching the full scaled photocurrent at sample 19, near short circuit.
            for (int i = 11; i <= NumberOfPoints; i++)
            {
                currents[i - 1] = Math.Round(photoCurrent * photoCurrentScale * mppCurrentRatio + Math.Sin((double)(i - 10) / 20.0 * Math.PI) * photoCurrent * photoCurrentScale * (1.0 - mppCurrentRatio), 3);
                voltages[i - 1] = IU2DiodesModel.Iterate(currents[i - 1], voltages[i - 2], thermalVoltage, photoCurrent, saturationCurrent, saturationCurrent2, IU2DiodesModel.ModelParameter.RsSTC, parallelResistance, M1.Value, M2.Value);
            }
            // Only a strictly positive power can become the maximum. If none is, mppIndex stays 1,
            // so both neighbours exist.
            int mppIndex = 1;
            // Scans all samples for the largest power; a later sample only replaces the current
            // best if its power is strictly greater.
            for (int i = 1; i <= NumberOfPoints; i++)
            {
                powers[i - 1] = currents[i - 1] * voltages[i - 1];
                if (powers[i - 1] > maxPower)
                {
                    mppIndex = i - 1;
                    mppCurrent = currents[mppIndex];
                    mppVoltage = voltages[mppIndex];
                    maxPower = powers[mppIndex];
                }
            }
            double voltageBefore = voltages[mppIndex - 1];
            double voltageAtMpp = voltages[mppIndex];
            double voltageAfter = voltages[mppIndex + 1];
            double currentBefore = currents[mppIndex - 1];
            double currentAtMpp = currents[mppIndex];
            double currentAfter = currents[mppIndex + 1];
            // Refines the MPP by trying 19 evenly spaced points on the straight line from the
            // previous sample to the MPP sample, where i 10 is their midpoint. A better point
            // overwrites the MPP sample in the arrays.
            for (int i = 1; i < 20; i++)
            {
                double voltage = voltageBefore + (double)i / 20.0 * (voltageAtMpp - voltageBefore);
                double current = currentBefore + (double)i / 20.0 * (currentAtMpp - currentBefore);
                double power = voltage * current;
                if (power > maxPower)
                {
                    currents[mppIndex] = current;
                    voltages[mppIndex] = voltage;
                    powers[mppIndex] = power;
                    mppCurrent = currents[mppIndex];
                    mppVoltage = voltages[mppIndex];
                    maxPower = powers[mppIndex];
                }
            }
            // Same search on the segment from the following sample back toward the MPP sample. The
            // neighbour values were read before the first search, so an overwritten MPP sample
            // does not shift the segment ends.
            for (int i = 1; i < 20; i++)
            {
                double voltage = voltageAfter + (double)i / 20.0 * (voltageAtMpp - voltageAfter);
                double current = currentAfter + (double)i / 20.0 * (currentAtMpp - currentAfter);
                double power = voltage * current;
                if (power > maxPower)
                {
                    currents[mppIndex] = current;
                    voltages[mppIndex] = voltage;
                    powers[mppIndex] = power;
                    mppCurrent = currents[mppIndex];
                    mppVoltage = voltages[mppIndex];
                    maxPower = powers[mppIndex];
                }
            }
            // String-level values are scaled to the module: currents by the number of strings and
            // the irradiance factor, voltages by cells per string. The short-circuit current is
            // computed from the photocurrent rather than taken from the last rounded sample.
            double shortCircuitCurrent = photoCurrent * (double)NrOfStrings.Value * photoCurrentScale * irradianceFactor;
            // Sample 0 is the zero-current point, so its voltage is the open-circuit voltage.
            double openCircuitVoltage = voltages[0] * (double)modul.NrOfCells.Value / (double)NrOfStrings.Value;
            double moduleMppVoltage = mppVoltage * ((double)modul.NrOfCells.Value / (double)NrOfStrings.Value);
            double moduleMppCurrent = mppCurrent * ((double)NrOfStrings.Value * irradianceFactor);
            modul.U0 = openCircuitVoltage;
            modul.I0 = shortCircuitCurrent;
            modul.Umpp = moduleMppVoltage;
            modul.Impp = moduleMppCurrent;
            // The tables get the same scaling as the scalar results above; powers are recomputed
            // but not returned.
            for (int i = 0; i < NumberOfPoints; i++)
            {
                currents[i] *= (double)NrOfStrings.Value * irradianceFactor;
                voltages[i] *= (double)modul.NrOfCells.Value / (double)NrOfStrings.Value;
                powers[i] = currents[i] * voltages[i];
            }
            // Index 0 is the U(I) table and index 1 is the I(U) table, the order the public
            // Simulate relies on.
            LinearInterpolation voltageOfCurrent = new LinearInterpolation(currents, voltages);
            LinearInterpolation currentOfVoltage = new LinearInterpolation(voltages, currents);
            return new LinearInterpolation[2]
            {
                voltageOfCurrent,
                currentOfVoltage
            };
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public double GetI(double u)
        {
            // In darkness 0 is returned without reading the table, which may still hold an earlier
            // curve.
            if (modul.Einstrahlung > 1.0)
            {
                return IvonUKennlinie.GetLinearY(u);
            }
            return 0.0;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public double GetU(double i)
        {
            // Same darkness guard as GetI; in that case UvonIKennlinie is the one-point zero
            // table.
            if (modul.Einstrahlung > 1.0)
            {
                return UvonIKennlinie.GetLinearY(i);
            }
            return 0.0;
        }
    }
}
