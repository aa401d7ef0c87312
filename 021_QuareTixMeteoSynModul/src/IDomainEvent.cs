namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Marker of the messages that DomainEvents raises and Handles&lt;T&gt; receives.
    /// </summary>
    public interface IDomainEvent
    {
    }
}
