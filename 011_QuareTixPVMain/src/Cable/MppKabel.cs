namespace QuareTix.PV.Main.Cable
{
    /// <summary>
    /// DC-side cable data of one MPP tracker. Members that read MppTracker need it set first, which
    /// AKabel.Init does.
    /// </summary>
    public class MppKabel
    {
        /// <summary>
        /// Die Länge des DC-Kabels vom MPP-Tracker zum GAK
        /// </summary>
        public ValueForGui<double> KabellaengeDc { get; set; }

        /// <summary>
        /// Die Länge des Strang-Kabels vom MPP-Tracker zum GAK
        /// </summary>
        public ValueForGui<double> KabellaengeString { get; set; }

        /// <summary>
        /// Der MPP-Tracker an dem das Kabel hängt
        /// </summary>
        public Inverter.MPPTracker MppTracker { get; set; }

        /// <summary>
        /// Die Anzahl der Module pro MPP
        /// </summary>
        public int ModuleAmMpp
        {
            get { return MppTracker.AnzahlModule; }
        }

        /// <summary>
        /// Der Querschnitt des DC-Kabels vom MPP-Tracker zum GAK
        /// </summary>
        public ValueForGui<double> QuerschnittDc { get; set; }

        /// <summary>
        /// Der Querschnitt des Strang-Kabels vom MPP-Tracker zum GAK
        /// </summary>
        public ValueForGui<double> QuerschnittString { get; set; }

        /// <summary>
        /// Das DC-Kabelmaterial
        /// </summary>
        public int DCKabelMaterial { get; set; }

        /// <summary>
        /// Das Strang-Kabelmaterial
        /// </summary>
        public int StringKabelMaterial { get; set; }

        /// <summary>
        /// 0 = Verknüpfung im GAK, -1 = keine Verknüpfung, sonst = Anzahl verknüpfter Paare
        /// </summary>
        public int DCVerknüpfung { get; set; }

        /// <summary>
        /// DCVerknüpfung splits into three cases: 0 means linking in the GAK, -1 means no linking,
        /// and any other value means T-connector linking.
        /// </summary>
        public bool VerknüpfungMitGAK
        {
            get
            {
                return DCVerknüpfung == 0;
            }
        }

        public bool VerknüpfungOhne
        {
            get
            {
                return DCVerknüpfung == -1;
            }
        }

        /// <summary>
        /// Covers every value other than 0 and -1, including negative values below -1.
        /// </summary>
        public bool VerknüpfungMitTStecker
        {
            get
            {
                return !VerknüpfungMitGAK && !VerknüpfungOhne;
            }
        }

        public int AnzahlUnverknuepfterStraenge
        {
            get
            {
                if (!VerknüpfungMitTStecker)
                {
                    return 0;
                }

                // Strings left over after pairing. For example, 5 strings with 2 pairs give 1. If
                // there are more pairs than half the strings, the result is negative.
                return MppTracker.Strings - 2 * DCVerknüpfung;
            }
        }

        public int AnzahlVerknuepfterStraenge
        {
            get
            {
                // With GAK linking, all strings count as a single joined group.
                if (VerknüpfungMitGAK)
                {
                    return 1;
                }

                return VerknüpfungMitTStecker ? DCVerknüpfung : 0;
            }
        }

        /// <summary>
        /// Scales the string cable resistance by how strings are joined. Without linking it is 0,
        /// with GAK linking 1.0, and with T-connectors it is derived from the share of paired
        /// strings.
        /// </summary>
        public double GetVerküpfungsfaktorFürRDC()
        {
            double faktor = 1.0;

            if (VerknüpfungOhne)
            {
               faktor = 0;
            }

            if (VerknüpfungMitTStecker)
            {
                double u = AnzahlUnverknuepfterStraenge;
                double n = MppTracker.Strings;
                double vr = n - u;
                // Paired strings count four times at half weight, single strings once, and the sum
                // is divided by n². For example, n = 4 with 1 pair: u = 2, vr = 2, (0.5·2·4 + 2) /
                // 16 = 0.375. If n is 0, this divides by zero.
                faktor = (0.5 * vr * 4.0 + u) / (n * n);
            }

            return faktor;
        }

        /// <summary>
        /// 0 = im WR, 1 = seperat, 2 = im GAK
        /// </summary>
        public int DCTrennschalter { get; set; }

        /// <summary>
        /// If DCTrennschalter is outside 0 to 2, all three isolator properties are false.
        /// </summary>
        public bool TrennschalterImGAK
        {
            get
            {
                return DCTrennschalter == 2;
            }
        }

        public bool TrennschalterImWR
        {
            get
            {
                return DCTrennschalter == 0;
            }
        }

        public bool TrennschalterSeparat
        {
            get
            {
                return DCTrennschalter == 1;
            }
        }

        public MppKabel()
        {
            QuerschnittString = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabelquerschnittString);
            QuerschnittDc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabelquerschnittDC);
            KabellaengeString = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabellaengeString);
            KabellaengeDc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabellaengeDC);
            // Defaults: no string linking and the isolator inside the inverter.
            DCVerknüpfung = -1;
            DCTrennschalter = 0;
        }

        /// <summary>
        /// Ermittelt den gesamten DC-Kabelwiderstand anhand der Länge und des aktuell ausgewählten Kabeltyps.
        /// Gibt den Wert in Ohm zurück 
        /// </summary>
        public double GetWiderstandDc()
        {
            return CableModel.GetResistance(KabellaengeDc.Value, QuerschnittDc.Value, DCKabelMaterial);
        }

        public double GetWiderstandStrang()
        {
            return CableModel.GetResistance(KabellaengeString.Value, QuerschnittString.Value, StringKabelMaterial);
        }

        /// <summary>
        /// Ermittelt die Fläche des DC-Kabelwiderstands anhand des angegebenen Stroms [A] und Spannung [V]. Gibt den Wert in mm² zurück
        /// </summary>
        public double GetQuerschnittDC(double strom, double spannung)
        {
            return CableModel.GetQuerschnitt(KabellaengeDc.Value, strom, spannung, DCKabelMaterial);
        }

        public double GetQuerschnittStrang(double strom, double spannung)
        {
            return CableModel.GetQuerschnitt(KabellaengeString.Value, strom, spannung, StringKabelMaterial);
        }

        /// <summary>
        /// Die Gesamtlänge aller Stringkabel
        /// </summary>
        public double GesamtlaengeUeberAlleStrings
        {
            // This is the length of one string cable times the number of strings. For example, 25
            // m × 3 strings gives 75 m.
            get { return KabellaengeString.Value * MppTracker.Strings; }
        }

        public string QuerschnittStringGUI
        {
            get
            {
                return new Units.CableUnitController().GetGuiCrossSection(QuerschnittString.Value);
            }
        }

        public string QuerschnittDcGUI
        {
            get
            {
                return new Units.CableUnitController().GetGuiCrossSection(QuerschnittDc.Value);
            }
        }
    }
}
