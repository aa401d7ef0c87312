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
        Keine3DVisualisierung = 1,
        // The main program's names for the same six kinds (its message bar shows one image per
        // value, 0..5, and sorts by them): errors, missing plant/changed objects, results to
        // renew, simulation blocked, warnings, hints.
        Error = Fehler,
        fehler = Fehler,
        DateiFehler = Fehler,
        DatenbankFehler = Fehler,
        FormularFehler = Fehler,
        SimulationsFehler = Fehler,
        PRINZIPVoraussetzungFehlt = Fehler,
        Requirements = Fehler,
        KeineAnlage = Keine3DVisualisierung,
        ObjectChanged = Keine3DVisualisierung,
        Ergebnisse = KeineErgebnisse,
        NewSimulationNeeded = KeineErgebnisse,
        SimulationForbidden = KeineSimulation,
        Warning = Warnung,
        NichtEmpfohlen = Warnung,
        Info = Information,
        Hint = Information,
        UserHint = Information,
        ReplacementOfInformation = Information
    }
}
