/*
 * Domain event whose only payload is a settable Message string.
 */
namespace QuareTix.MeteoSynModul
{
    public class Notice : IDomainEvent
    {
        public string Message
        {
            get;
            set;
        }
    }

}
