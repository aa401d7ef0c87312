namespace QuareTix.Database.Model.Heatpump
{
    /// <summary>
    /// Kind of a heat pump.
    /// </summary>
    public enum WaermepumpenTyp
    {
        NotDefinied,
        LuftWasserWP,
        SoleWasserWP
    }
}
