namespace QuareTix.PV.Main.Presentation
{
    /// <summary>
    /// Font families of the report's graphics (the report text uses "Arial" as well, ReportWriter).
    /// </summary>
    public static class Fonts
    {
        public const string DetailGraphicDiagramm = "Arial";
    }
}
