/*
 * Holds the inputs for one MppGrenzen calculation: the tracker's MppWrapper, the PV module record,
 * the evaluated module area and the inverter. The properties simply get and set their fields
 * without any checks. AnzahlMPP is derived from Inverter, so Inverter must be set before AnzahlMPP
 * is read.
 */
using System.Runtime.CompilerServices;

using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class MppGrenzenDTO
    {
        /// <summary>
        /// MppGrenzen reads MaxPower, MaxCurrent, UmppMin and UmppMax from this wrapper to compute
        /// the per-tracker limits.
        /// </summary>
        private MppWrapper _mppWrapper;
        /// <summary>
        /// Der Kern für die Grenzwertberechnung.
        /// </summary>
        public MppWrapper MppWrapper
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _mppWrapper; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _mppWrapper = value; }
        }
        /// <summary>
        /// Anzahle der MPP-Tracker je WR.
        /// </summary>
        public int AnzahlMPP { [MethodImpl(MethodImplOptions.NoInlining)] get { return Inverter.NumberOfMpPs; } }
        /// <summary>
        /// Der Modul-Datensatz.
        /// </summary>
        private Products_PVModule _modul;
        /// <summary>
        /// The module's MPP current, MPP voltage and nominal power are the divisors in the
        /// MppGrenzen module-count limits.
        /// </summary>
        public Products_PVModule Modul
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modul; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modul = value; }
        }
        /// <summary>
        /// Im MPP ausgewertete Modulfläche.
        /// </summary>
        private ModuleArea _area;
        public ModuleArea Area
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _area; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _area = value; }
        }
        /// <summary>
        /// Wechselrichter-Datenbankeintrag.
        /// </summary>
        private InverterWrapper _inverter;
        /// <summary>
        /// When the inverter has more than one tracker, MppGrenzen takes the current limit from
        /// MppWrapper instead of from the inverter's DC maximum.
        /// </summary>
        public InverterWrapper Inverter
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _inverter; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _inverter = value; }
        }
    }
}
