/*
 * Domain event that pairs a content text with an integer progress value, which is not
 * range-checked.
 */
namespace QuareTix.MeteoSynModul
{
    public class ProgressMessage : IDomainEvent
    {
        public string Content
        {
            get;
            set;
        }

        public int Progress
        {
            get;
            set;
        }
    }
}
