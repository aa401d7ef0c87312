/*
 * Defines a singleton context type for time measured in minutes, with unit "min", initial value
 * "0" and empty bounds; the private constructor keeps Instance the only object.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
   public class MinuteTime : ContextType
   {
      #region Eigenschaften

      public static MinuteTime Instance
      {
         get
         {
            return _Instance;
         }
      }

      private static readonly MinuteTime _Instance = new MinuteTime();

      #endregion

      #region Konstruktoren

      private MinuteTime()
      {
         name = "MinuteTime";
         unit = "min";
         minValue = "";
         maxValue = "";
         initialValue = "0";

      }

      #endregion
   }
}
