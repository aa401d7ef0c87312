using System;

namespace QuareTix.MeteoSyn {
  /// <summary>
  /// Holds a location ID together with its display name.
  /// </summary>
  public class LocationName {
    private Guid iD;
    private string name;

    public Guid ID {
      get {
        return iD;
      }
      set {
        iD = value;
      }
    }

    /// <summary>
    /// The name column of the location-name query, shown as Name.
    /// </summary>
    public string Original {
      get {
        return name;
      }
      set {
        name = value;
      }
    }

    public string Name {
      get {
        return name;
      }
      set {
        name = value;
      }
    }
  }
}
