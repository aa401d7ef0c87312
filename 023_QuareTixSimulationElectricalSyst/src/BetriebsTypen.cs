namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Operating modes of the (auxiliary) generator, kept as int in the state variables:
    /// AUTO, STARTMIT, STOP, BETRIEB.
    /// </summary>
    public static class Betriebsart
    {
        public const int AUTO = 0;
        public const int STARTMIT = 1;
        public const int STOP = 2;
        public const int BETRIEB = 3;
    }

    /// <summary>Operating states of the battery inverter in a cluster (stored as int).</summary>
    public enum BattWRBetrieb_Typ
    {
        Abschalten, Überlast, Max
    }

    /// <summary>Battery protection (stand-by) stages of a cluster (stored as int).</summary>
    public enum Battschonbetrieb_Typ
    {
        Aus, AusStandBy, StandByStufe1, StandByStufe2
    }

    /// <summary>Construction type ids of batteries, as in the product database.</summary>
    public static class BatterieBauarten
    {
        public const string Geschlossen = "{63473954-F956-4AE1-AF09-11E8F30DE9F1}";
        public const string VerschlossenGel = "{B8ED3A5C-5251-48BD-A5A4-061B50AB60F0}";
        public const string VerschlossenAGM = "{A0C4A5C2-E410-46e2-9AE3-4BC0E3183AA9}";
    }
}
