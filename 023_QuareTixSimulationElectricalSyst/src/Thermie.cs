using System;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Base for module temperature models; Init must run before ComputeTModul, and info must be set
    /// by the derived constructor.
    /// </summary>
    public abstract class ModulThermie
    {
        public SimulationInfo info;
        internal abstract void Init();
        internal abstract double ComputeTModul(double g, double tUmgebung, double tvorher, double vWind);

        public ModulThermie()
        {
        }
    }
    public class ModulThermieKlassisch : ModulThermie
    {
        /// <summary>
        /// Selects C_model in Init; only values 0 to 4 are accepted, anything else throws.
        /// </summary>
        internal int modultyp;
        double DeltaT_max = 0.1;//"Digitale Selbstregelung": Wenn Änderung kleiner >> konstant "flach"
        double G_min_DeltaT_max = 30; //"Digitale Selbstregelung": Nur wenn G über Grenzwert folgt Änderung
        double C_model;
        public ModulThermieKlassisch(SimulationInfo info)
        {
            this.info = info;
        }
        internal override void Init()
        {
            switch (modultyp)
            {
                case 0:
                    C_model = 29;
                    break;
                case 1:
                    C_model = 32;
                    break;
                case 2:
                    C_model = 43;
                    break;
                case 3:
                    C_model = 28;
                    break;
                case 4:
                    C_model = 22;
                    break;
                default:
                    throw new Exception(String.Format("unknow ModulTemperaturModeltype: {0}", this.modultyp));
            }
        }
        /// <summary>
        /// Blends the steady-state value with the previous step's temperature. Example with filter
        /// 0.11, g 800, tUmgebung 20, tvorher 30 and C_model 29: steady value 43.2, result
        /// 43.2*0.11 + 30*0.89 = 31.45.
        /// </summary>
        internal override double ComputeTModul(double g, double tUmgebung, double tvorher, double vWind)
        {
            double filter = 1; //Wert >> damit errechnete Temperatur schlagartig "einschwingt" (ohne >> träge)
            // Steps of 900 s or longer use filter 1, so the previous temperature is ignored
            // entirely.
            if (info.StepSize < 900)
            {
                filter = 0.11; // 0.11 = Zeitkonstante für 1/4 Stunde tau bei dt=5 min; dt=1H >> 100% frischen Wert
                // quasi-dynamisches Temperaturmodell, entnommen aus: [MSP2006] 28. Symposium MSP, Forschungsprojekt PVMaSSi 2006
            }
            double T_modul = (tUmgebung + C_model * (g / 1000)) * filter + tvorher * (1 - filter);
            //Digitale Selbstregelung: 
            if ((g <= G_min_DeltaT_max) && Math.Abs(tvorher - tUmgebung) < DeltaT_max)
                T_modul = tUmgebung;
            return T_modul;
        }
    }
}
