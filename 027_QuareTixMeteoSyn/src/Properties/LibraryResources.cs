// The climate library's own unit texts (LibraryResources.resx); Resources.Designer.cs beside it belongs to the location-picker program.
using System.Globalization;
using System.Resources;

namespace QuareTix.MeteoSyn.Properties
{
    internal class Resources
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("QuareTix.MeteoSyn.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        internal static string IrradiationUnit_Wh_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_Wh_m2", Culture); }
        }

        internal static string IrradiationUnit_Whd_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_Whd_m2", Culture); }
        }

        internal static string IrradiationUnit_kWh_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_kWh_m2", Culture); }
        }

        internal static string IrradiationUnit_kJd_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_kJd_m2", Culture); }
        }

        internal static string IrradiationUnit_MJ_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_MJ_m2", Culture); }
        }

        internal static string IrradiationUnit_W_m2
        {
            get { return ResourceManager.GetString("IrradiationUnit_W_m2", Culture); }
        }

        internal static string TemperatureConverter_AvailableUnits_Keine_Eingabe
        {
            get { return ResourceManager.GetString("TemperatureConverter_AvailableUnits_Keine_Eingabe", Culture); }
        }

        internal static string TemperatureConverter_AvailableUnits_Grad_Celsius
        {
            get { return ResourceManager.GetString("TemperatureConverter_AvailableUnits_Grad_Celsius", Culture); }
        }

        internal static string TemperatureConverter_AvailableUnits_Grad_Fahrenheit
        {
            get { return ResourceManager.GetString("TemperatureConverter_AvailableUnits_Grad_Fahrenheit", Culture); }
        }
    }
}
