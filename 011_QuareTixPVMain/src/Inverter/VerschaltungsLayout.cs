namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Horizontal layout of the wiring table on the inverter page: the rows are TableWidth wide
    /// (status column, header row width and end column of <see cref="VerschaltungsGridBase"/>).
    /// </summary>
    static class VerschaltungsLayout
    {
        public const int TableMinMargin = 5;
        public const int TableWidth = VerschaltungsGridBase.StatusColumnWidth + VerschaltungsGridBase.TotalWidth + VerschaltungsGridBase.EndColumnWidth;
        public const int TableRightMargin = 14;
    }
}
