namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Rest-Leistung und Phasenanzahl eines WR für die Verteilung auf die Phasen
    /// </summary>
    internal class WrPhasenZuordnung
    {
        public WrSchieflast Wr;

        /// <summary>
        /// Copies the power and phase count at construction; later changes to the inverter are not
        /// reflected.
        /// </summary>
        public WrPhasenZuordnung(WrSchieflast wr)
        {
            Wr = wr;
            RestACLeistung = wr.RestACLeistung;
            AnzahlPhasen = wr.AnzahlPhasenInv;
        }

        public double RestACLeistung { get; set; }

        public int AnzahlPhasen { get; set; }

        public int VerteiltePhasen { get; set; }
    }
}
