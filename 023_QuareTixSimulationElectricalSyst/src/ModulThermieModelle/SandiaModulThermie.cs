/*
 * Computes photovoltaic module temperature from the Sandia coefficients in SandiaModel. Init must
 * run after Montageart is set and before ComputeTModul, because it caches A, B and DeltaT for the
 * fixed module type 1. ComputeTModul passes irradiance, wind speed and ambient temperature to the
 * back-surface formula. It adds the irradiance-scaled DeltaT and converts the Celsius result to
 * Kelvin.
 */
using System.Runtime.CompilerServices;

namespace ModulThermieModelle
{
    using QuareTix.Simulation;
    using QuareTix.SimulationElectricalSystems;

    class SandiaModulThermie : ModulThermie
    {
        #region ChangeableProperties
        internal int Modultyp;
        internal int Montageart;
        double A;
        double B;
        double DeltaT;
        double Rueckseitentemperatur;
        int Bauweise;
        #endregion

        #region Constructor
        [MethodImpl(MethodImplOptions.NoInlining)]
        public SandiaModulThermie(SimulationInfo myInfo)
        {
            Modultyp = 1;
            info = myInfo;
        }


        #endregion

        /// <summary>
        /// Mounting types below 3 map to construction 0; all others map to 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        int BauweiseErmitteln(int montageart)
        {
            if (montageart < 3) return 0;
            return 1;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal override void Init()
        {
            // Bauweise, derived from Montageart, is passed to the coefficient lookups, so only
            // constructions 0 and 1 reach them.
            Bauweise = BauweiseErmitteln(Montageart);
            A = SandiaModel.GetA(Modultyp, Bauweise);
            B = SandiaModel.GetB(Modultyp, Bauweise);
            DeltaT = SandiaModel.GetDeltaT(Modultyp, Bauweise);
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal override double ComputeTModul(double E_gz, double T_u, double T_z, double v_rel)
        {
            // For example, E 1000, A −3.56, B −0.075, v 1 and T_u 293.15 give 1000·e^−3.635 ≈ 26.4
            // plus 20 °C, so about 46.4 °C. DeltaT 0 leaves that unchanged, and the method returns
            // about 319.5 K.
            Rueckseitentemperatur = SandiaModel.GetBackTemperature(E_gz, A, B, v_rel, T_u);
            double T_mz = SandiaModel.GetModuleTemperature(Rueckseitentemperatur, E_gz, DeltaT);
            return T_mz + 273.15;
        }
    }
}
