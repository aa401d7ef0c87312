/*
 * Message object carrying a numeric Count and a Text.
 */
namespace QuareTix.MeteoSynModul
{
    public class ProgressBarMessage
    {
        public int Count { get; set; }
        public string Text { get; set; }
    }
}
