/*
 * Enumerates the output modes of a presentation: report, designer or Word document.
 */
namespace QuareTix.PV.Main.Presentation
{
	public enum ReportMode
	{
		Report,
		Designer,
		Word
	}
}
