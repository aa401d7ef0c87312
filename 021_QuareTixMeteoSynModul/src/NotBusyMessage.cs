/*
 * Empty message type with no data; only its type carries meaning.
 */
namespace QuareTix.MeteoSynModul
{
    public class NotBusyMessage
    {
        public NotBusyMessage()
        {
        }
    }
}
