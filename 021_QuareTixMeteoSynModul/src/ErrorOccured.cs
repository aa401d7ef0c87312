/*
 * Domain event whose only payload is a settable error message string.
 */
namespace QuareTix.MeteoSynModul
{
    public class ErrorOccured : IDomainEvent
    {
        public string Message
        {
            get;
            set;
        }
    }
}
