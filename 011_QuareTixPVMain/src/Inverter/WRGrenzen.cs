namespace QuareTix.PV.Main.Inverter
{
	using QuareTix.Common.Forms;
	using QuareTix.PV.IoC;
	using QuareTix.PV.Main.ErrorHandling;
	using QuareTix.PV.Main.Properties;

  /// <summary>
  /// Class containg information about the limits when adding new modules to a <see cref="PvSystem"/>.
  /// </summary>
	public class WRGrenzen
	{
		private readonly InverterWrapper wr;
		private readonly VerschaltungsGrenzen grenzen;

    /// <summary>
    /// Initializes a new instance of the <see cref="WRGrenzen"/> class.
    /// </summary>
    /// <param name="Inverter">The inverter.</param>
    public WRGrenzen(InverterWrapper Inverter)
    {
      wr = Inverter;
      grenzen = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
    }

    /// <summary>
    /// Absolute max power of the inverter.
    /// </summary>
    public double AbsMaxLeistung
    {
      get
      {
        // Power limits are the inverter's active power times a configured factor. Example: 10 kW
        // with a factor of 1.2 gives 12 kW.
        return MaxLeistung(grenzen.AbsMaxDimFaktor.Value);
      }
    }

    /// <summary>
    /// Absolute min pwer of the inverter.
    /// </summary>
    public double AbsMinLeistung
    {
      get
      {
        return MinLeistung(grenzen.AbsMinDimFaktor.Value);
      }
    }

    /// <summary>
    /// Relative max power of the inverter.
    /// </summary>
    public double RelMaxLeistung
    {
      get
      {
        return MaxLeistung(grenzen.RelMaxDimFaktor.Value);
      }
    }

    /// <summary>
    /// Relative min power of the inverter.
    /// </summary>
    public double RelMinLeistung
    {
      get
      {
        return MinLeistung(grenzen.RelMinDimFaktor.Value);
      }
    }

    /// <summary>
    /// Absolute max current of the inverter.
    /// </summary>
    public double AbsMaxStromWR
    {
      get
      {
        // The configured current value is an allowed excess, so 1 is added. Example: 0.1 with 20 A
        // gives 22 A.
        return MaxStrom(1 + grenzen.AbsMaxIwr.Value);
      }
    }

    /// <summary>
    /// Relative max current of the inverter.
    /// </summary>
    public double RelMaxStromWR
    {
      get
      {
        return MaxStrom(1 + grenzen.RelMaxIwr.Value);
      }
    }
    private double MaxStrom(double faktor)
    {
      return wr.MaxCurrentDc * faktor;
    }

    private double MaxLeistung(double faktor)
    {
      return wr.Wirkleistung * faktor;
    }

    private double MinLeistung(double faktor)
    {
      // Same formula as MaxLeistung; only the factor passed in decides whether the result is a
      // lower or an upper limit.
      return wr.Wirkleistung * faktor;
    }
	}
}
