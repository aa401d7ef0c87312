namespace QuareTix.Database.Model.Collector
{
    /// <summary>
    /// Kind of a solar collector.
    /// </summary>
    public enum KollektorTyp
    {
        NotDefinied,
        Flachkollektor,
        Roehrenkollektor,
        Absorbermatte,
        Parabolrinnenkollektor
    }
}
