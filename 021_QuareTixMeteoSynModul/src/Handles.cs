/*
 * Contract for a handler that reacts to one domain event type.
 */
namespace QuareTix.MeteoSynModul
{
	public interface Handles<T> where T : IDomainEvent
	{
		void Handle( T args );
	}
}
