/*
 * Provides one shared temperature context, created once by the static constructor and reached
 * through Instance, with unit °C and initial value 25.0; the private constructor prevents other
 * instances.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems {
    public class C_Temperature : ContextType {
        private static readonly C_Temperature instance;
        public static C_Temperature Instance {
            get { return instance; }
        }
        static C_Temperature() {
            instance = new C_Temperature();
        }
        private C_Temperature() {
            name = "Temperature";
            unit = "[°C]";
            minValue = "";
            maxValue = "";
            initialValue = "25.0";
        }
    }
}
