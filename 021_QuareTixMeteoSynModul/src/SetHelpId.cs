/*
 * Domain event that carries a single settable help identifier string.
 */
namespace QuareTix.MeteoSynModul
{
    public class SetHelpId : IDomainEvent
    {
        public string Id { get; set; }
    }
}
