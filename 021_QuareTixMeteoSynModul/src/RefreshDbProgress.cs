/*
 * Holds one progress report: a count and a text.
 */
namespace QuareTix.MeteoSynModul
{
    public class RefreshDbProgress
    {
        public int Count { get; set; }
        public string Text { get; set; }
    }
}
