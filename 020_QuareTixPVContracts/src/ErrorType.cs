namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AA2 RID: 2722
    public enum ErrorType
    {
        // Token: 0x0400F8B1 RID: 63665
        Information = 5,
        // Token: 0x0400F8B2 RID: 63666
        Warnung = 4,
        // Token: 0x0400F8B3 RID: 63667
        Fehler = 0,
        // Token: 0x0400F8B4 RID: 63668
        KeineSimulation = 3,
        // Token: 0x0400F8B5 RID: 63669
        KeineErgebnisse = 2,
        // Token: 0x0400F8B6 RID: 63670
        Keine3DVisualisierung = 1
    }
}
