namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Class holding Message Content
    /// </summary>
    public class DomainMessage : IDomainEvent
    {
        /// <summary>
        /// Settable freely; there is no check against null or empty text.
        /// </summary>
        public string Content { get; set; }
    }
}
