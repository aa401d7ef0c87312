/*
 * Holds a backup generator's settings and derives its continuous current from the assigned
 * generator parameters. Assigning Parameter pushes the recomputed current into the GUI-bound
 * Generatorstrom value, so that value follows each parameter change.
 */
using QuareTix.Common;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.ViewModels;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.BackUpGenerator
{
    public class ZusatzgeneratorModel
    {
        public double Dauerleistung_GesamtPhasen
        {
            get
            {
                return Parameter.AC_RatedPower;
            }
        }

        /// <summary>
        /// Example: rated power 5 and rated voltage 230 give 5 * 1000 / 230 = 21.739..., which
        /// rounds to 21.7.
        /// </summary>
        public double Dauerstrom
        {
            get
            {
                // p[W] = v[V] * i[A]
                return (Parameter.AC_RatedPower * 1000.0 / Parameter.AC_RatedVoltage).Round(1);
            }
        }

        public ValueForGui<double> Generatorstrom { get; set; }
        
        public GeneratorDb2Calc Parameter
        {
            get
            {
                return m_generatorDB;
            }
            set
            {
                m_generatorDB = value;
                Generatorstrom.Value = Dauerstrom;
            }
        }
        
        public Prio SOCStart { get; set; }
        
        private GeneratorDb2Calc m_generatorDB;

        public ZusatzgeneratorModel()
        {
            SOCStart = new Prio();
            // This must run before Parameter is assigned, because the Parameter setter writes into
            // Generatorstrom.
            Generatorstrom = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Generatorstrom);
            Parameter = new GeneratorDb2Calc();
        }
    }
}
