/*
 * Wraps the content string passed to the constructor and exposes it read-only; unlike the event
 * classes, it does not implement IDomainEvent.
 */
namespace QuareTix.MeteoSynModul
{
    public class _NotifyMessage
    {
        private readonly string _content;

        public _NotifyMessage(string lastContent)
        {
            this._content = lastContent;
        }

        public string Content
        {
            get
            {
                return this._content;
            }
        }
    }
}
