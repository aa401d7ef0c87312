namespace QuareTix.PV.Main.Project
{
  /// <summary>Fixed ids of the system types (Authorization/SystemAndEconomySelect).</summary>
  public static class Stuff
  {
    /// <summary>The plain grid-connected PV system, the type of a project before one is chosen.</summary>
    public const string PVSystemTypePV = "032";
  }
}
