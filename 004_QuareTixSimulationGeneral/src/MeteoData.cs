/*
 * Outputs time-dependent weather data from a one-year table. ZeitReihe gives the abscissa times,
 * and temperatur and einstrahlung give the matching values. Initialise builds a piecewise constant
 * function from these arrays. Each step then folds simulation time into one year, integrates both
 * series over the step, and outputs step averages plus the raw radiation integral. Initialise must
 * run before SimulateTimeStep, because abscissa stays null until then.
 */
using System.Text;
using QuareTix.Simulation;
using QuareTix.SimulationGeneral.Methods;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Wertetabelle für verschiedene meteorologische Daten, die zeitabhängig ausgegeben werden
    /// </summary>
    public class MeteoData : Component
    {
        /// <summary>
        /// 365 · 86400 seconds: a year without a leap day.
        /// </summary>
        private const int SekundenProJahr = 31536000;
        public ParameterArray<int> ZeitReihe;				// Abszisse
        public ParameterArray<double> temperatur;				// Ordinate
        public ParameterArray<double> einstrahlung;

        public StateVariable<int> aktuellerIndex;
        
        public AveragePort temperaturOut;
        public AveragePort einstrahlungOut;
        public SumPort strahlungsEnergieBruttoOut;
        private PiecewiseConstantFunction abscissa;


        public MeteoData(string name, SimulationInfo info)
            : base(name, info)
        {
            // Parameters
            ZeitReihe = new ParameterArray<int>(this, Resource.GetString("MeteoData_ZeitReihe"), TimeContext.Instance);
            temperatur = new ParameterArray<double>(this, Resource.GetString("MeteoData_temperatur"), TemperatureContext.Instance);
            einstrahlung = new ParameterArray<double>(this, Resource.GetString("MeteoData_einstrahlung"), RadiationContext.Instance);

            aktuellerIndex = new StateVariable<int>(this, Resource.GetString("MeteoData_aktuellerIndex"), info);
            
            temperaturOut = new AveragePort(this, Resource.GetString("MeteoData_temperaturOut"), info, TemperatureContext.Instance, PortClassification.Output);
            einstrahlungOut = new AveragePort(this, Resource.GetString("MeteoData_einstrahlungOut"), info, RadiationContext.Instance, PortClassification.Output);
            strahlungsEnergieBruttoOut = new SumPort(this, Resource.GetString("MeteoData_strahlungsEnergieBruttoOut"), info, RadiationEnergyContext.Instance, PortClassification.Output);

        }

        
        protected override void Initialise()
        {
            base.Initialise();
            // Initialize parameterized function
            abscissa = new PiecewiseConstantFunction(Resource.GetString("MeteoData_AbscissaName"), ZeitReihe.Value.Length);
            abscissa.SetAbscissa(ZeitReihe.Value);

            // Prepare the Interpolation object
            abscissa.SetOrdinates(temperatur.Value, einstrahlung.Value);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize,ref double? requestedNextStepSize)
        {
            int idxLow, idxHigh;
            double temp = 0.0;//in Kelvin
            double strahlung = 0.0;

            
            // Above, input was based on an anual period. Since output might be evaluated over a different (longer) period, adjust indexes.
            idxLow = (int)info.SimulationTime;
            // The two loops wrap time into [0, SekundenProJahr). For example, 31536000 + 3600
            // becomes 3600 and -3600 becomes 31532400. The int cast drops fractional seconds
            // first.
            while(idxLow <0)
                idxLow += SekundenProJahr;

            while (idxLow >= SekundenProJahr)
                idxLow -=SekundenProJahr;

            // The upper bound is the start plus the step, so for a step starting near the year's
            // end it can lie beyond SekundenProJahr.
            idxHigh = (int)(idxLow + this.info.StepSize);

            // retrieve values
            abscissa.GetIntegrals(idxLow, idxHigh, ref temp, ref strahlung);
            // Integrals are turned into step averages by dividing by step size. For example, a
            // radiation integral of 1800000 over a step of 3600 gives 500.
            einstrahlungOut.NewValue = strahlung/info.StepSize;
            temperaturOut.NewValue = temp/info.StepSize;
            // The summing port receives the undivided radiation integral, which is the energy over
            // the step rather than its average.
            strahlungsEnergieBruttoOut.NewValue = strahlung;
            
            // Stores the lower table index that the preceding GetIntegrals call left in abscissa.
            aktuellerIndex.Value = abscissa.IdxLow;

            return SimulationStatus.OK;
        }
    }
}
