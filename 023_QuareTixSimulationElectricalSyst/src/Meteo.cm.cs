/*
 * Supplies irradiation and ambient temperature as dynamic outputs, taken from tabulated weather
 * series. Initialise builds one Vektor per series from the shared time array, the time unit and
 * the simulation step size. Each SimulateTimeStep then interpolates both series at the current
 * simulation time and writes the results to OutG and OutT. Initialise must therefore run before
 * the first time step, because both Vektor fields stay null until then.
 */
using System;
using System.Linq;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
   public class Meteo : Component
   {
      #region Eigenschaften

      /// <summary>
      /// Both interpolators are built against this one time axis, so einstrahlung and temperatur
      /// are read as values at the same instants.
      /// </summary>
      public ParameterArray<double> time;
      public ParameterArray<double> einstrahlung;
      public ParameterArray<double> temperatur;
      public Parameter<double> ZeitEinheit;
      public Port<double> OutG;
      public Port<double> OutT;   

      #endregion


      #region Datenfields

      private Vektor VektorEinstrahlung;
      private Vektor VektorTemperatur;

      private double t1;
      private double t2;
      private double t;
      private double startT;
      private double endT;
      private double EFromInterpolatedData;
      private double TFromInterpolatedData;
      #endregion

      #region Konstruktoren

      public Meteo(string name, SimulationInfo info)
         : base(name, info)
      {
         OutG = new Port<double>(this, "OutG", info, RadiationContext.Instance, PortClassification.DynamicOutput);
         OutT = new Port<double>(this, "OutT", info, TemperatureContext.Instance, PortClassification.DynamicOutput);

         time = new ParameterArray<double>(this, "time");
         einstrahlung = new ParameterArray<double>(this, "einstrahlung");
         temperatur = new ParameterArray<double>(this, "temperatur");

         ZeitEinheit = new Parameter<double>(this, "ZeitEinheit");

         
      }

      #endregion

      #region Methoden

      private void EarthRadiationInterpolation()
      {
         // Reads info.SimulationTime directly, so the result follows the current step's time
         // rather than t1, t2 or t.
         EFromInterpolatedData = VektorEinstrahlung.CalculateY(info.SimulationTime);
      }

      private void EarthTemperatureInterpolation()
      {
         TFromInterpolatedData = VektorTemperatur.CalculateY(info.SimulationTime);
      }

      protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
      {
         SimulationStatus status = new SimulationStatus();

         t1 = VektorEinstrahlung.NextX(info.SimulationTime, 0.0);
         t2 = VektorTemperatur.NextX(info.SimulationTime, 0.0);

         startT = t1;
         endT = t2;

         // t is the earlier of the two next sample times, but never below 1.0; for example, 0.5
         // and 3.0 give 1.0.
         t = Math.Max(Math.Min(startT, endT), 1.0);

         // Radiation Interpolation
         EarthRadiationInterpolation();
         // ClimateTemperature Interpolation
         EarthTemperatureInterpolation();



         // Irradiation is scaled by 1000 and temperature is shifted by 273.15 to Kelvin, so table
         // values of 0.8 and 20 yield 800 and 293.15.
         OutG.NewValue = EFromInterpolatedData * 1000;
         OutT.NewValue = TFromInterpolatedData + 273.15; 

         status = SimulationStatus.Success;

         return status; ;

      }

      protected override void Initialise()
      {
         base.Initialise();

         // Both interpolators are rebuilt from the current parameter values every time Initialise
         // runs.
         VektorEinstrahlung = new Vektor(time.Value, einstrahlung.Value, ZeitEinheit.Value, info.StepSize);
         VektorTemperatur = new Vektor(time.Value, temperatur.Value, ZeitEinheit.Value, info.StepSize);

      }

      #endregion
   }
}
