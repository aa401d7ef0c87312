/*
 * Defines a singleton context type named VolumePerHour, setting its unit, empty bounds and initial
 * value as strings.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
  public class VolumePerHour : ContextType
  {
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    private VolumePerHour()
      : base()
    {
      name = "VolumePerHour";
      unit = "Hz";
      minValue = "";
      maxValue = "";
      initialValue = "1,72";
    }

    public static VolumePerHour Instance
    {
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
      get { return instance; }
    }
    /// <summary>
    /// The instance is created once at type initialisation, and the private constructor keeps it
    /// the only one.
    /// </summary>
    static readonly VolumePerHour instance = new VolumePerHour();
  }
}
