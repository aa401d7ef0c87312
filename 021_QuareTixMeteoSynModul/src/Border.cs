namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// The visible box of the map page, as its JSON names it: {"ne":{"lat":..,"lon":..},"sw":{..}}.
    /// </summary>
    public class Border
    {
        public BorderPoint ne { get; set; }

        public BorderPoint sw { get; set; }
    }

    public class BorderPoint
    {
        public double lat { get; set; }

        public double lon { get; set; }
    }
}
