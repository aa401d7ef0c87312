namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Event carrying a Location; nothing here guarantees it is set.
    /// </summary>
    public class LocationIsSelected : IDomainEvent
    {
        public Location Location
        {
            get;
            set;
        }
    }
}
