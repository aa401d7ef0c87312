using System;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Voltages of one PV module at the check points of the wiring limits: the MPP voltage at the
    /// lower point (TMinMp/GMinMp, the temperature of the lowest MPP voltage) and at the upper
    /// point (TMaxMp/GMaxMp), and the open-circuit voltage at the open-circuit point (Tleer/Gleer);
    /// temperatures in °C, irradiances in W/m². Temperature enters through the module's voltage
    /// coefficient (mV/K, taken at STC 25 °C), irradiance through the part-load MPP voltage
    /// (Umpp2 at G2) on a logarithmic scale; without part-load data the irradiance has no effect.
    /// </summary>
    public class ModulUndElementCalculator
    {
        private const double StcTemperature = 25.0;
        private const double StcIrradiance = 1000.0;

        private static ModulUndElementCalculator _instance;

        public static ModulUndElementCalculator Instance
        {
            get { return _instance ?? (_instance = new ModulUndElementCalculator()); }
        }

        /// <summary>Id of the chosen module; the module itself is the one of <see cref="Modulflaeche"/>.</summary>
        public Guid L_Daten_Modulwahl_alt { get; set; }

        public ModuleArea Modulflaeche { get; set; }

        public double Tleer { get; set; }
        public double Gleer { get; set; }
        public double TMinMp { get; set; }
        public double GMinMp { get; set; }
        public double TMaxMp { get; set; }
        public double GMaxMp { get; set; }

        public void SelectModuleById(Guid id)
        {
            L_Daten_Modulwahl_alt = id;
        }

        public void SetNotMppVoltageLowerTemperature(double t) { TMinMp = t; }
        public void SetNotMppVoltageLowerIrradiance(double g) { GMinMp = g; }
        public void SetNotMppVoltageUpperTemperature(double t) { TMaxMp = t; }
        public void SetNotMppVoltageUpperIrradiance(double g) { GMaxMp = g; }

        /// <summary>MPP voltage of one module at the lower check point.</summary>
        public double CalculateNotMppVoltageLower()
        {
            return MppVoltage(TMinMp, GMinMp);
        }

        /// <summary>MPP voltage of one module at the upper check point.</summary>
        public double CalculateNotMppVoltageUpper()
        {
            return MppVoltage(TMaxMp, GMaxMp);
        }

        /// <summary>Open-circuit voltage of one module at the open-circuit point.</summary>
        public double AlphaU
        {
            get
            {
                var modul = Modul;
                return Voltage(modul.OpenCircuitVoltage ?? 0, modul, Tleer, Gleer);
            }
        }

        /// <summary>Highest MPP voltage of one module: at the upper check point (the cooler one).</summary>
        public double KU
        {
            get { return CalculateNotMppVoltageUpper(); }
        }

        /// <summary>Lowest MPP voltage of one module: at the lower check point (the hotter one).</summary>
        public double BetaU
        {
            get { return CalculateNotMppVoltageLower(); }
        }

        private Products_PVModule Modul
        {
            get { return Modulflaeche.Modul; }
        }

        private double MppVoltage(double temperature, double irradiance)
        {
            var modul = Modul;
            return Voltage(modul.MPP_Voltage ?? 0, modul, temperature, irradiance);
        }

        private static double Voltage(double uStc, Products_PVModule modul, double temperature, double irradiance)
        {
            double u = uStc + (modul.VoltageCoefficient ?? 0) / 1000.0 * (temperature - StcTemperature);
            double umpp = modul.MPP_Voltage ?? 0;
            double umpp2 = modul.Umpp2 ?? 0;
            double g2 = modul.G2 ?? 0;
            if (irradiance > 0 && umpp > 0 && umpp2 > 0 && g2 > 0 && g2 != StcIrradiance)
            {
                double k = (umpp2 / umpp - 1.0) / Math.Log(g2 / StcIrradiance);
                u *= 1.0 + k * Math.Log(irradiance / StcIrradiance);
            }
            return u;
        }
    }
}
