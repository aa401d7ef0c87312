/*
 * Three marker levels, ordered Low 0, Medium 1 and High 2.
 */
namespace QuareTix.MeteoSynModul
{
	public enum MarkerType
	{
		Low,
		Medium,
		High
	}
}
