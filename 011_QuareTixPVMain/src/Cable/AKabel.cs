using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Cable
{
    /// <summary>
    /// Holds the AC cable of one inverter together with one MppKabel entry per used MPP tracker of
    /// that inverter.
    /// </summary>
    public class AKabel
    {
        public AKabel()
        {
            QuerschnittAc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabelquerschnittAC);
            KabellaengeAc = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.KabellaengeAC);
            // The list must exist before ResetCableSizesToFitUnitSystem runs, because that method
            // walks it to round the DC and string cross-sections.
            MppKabelListe = new List<MppKabel> { new MppKabel() };
            // Rounds the default cross-sections to the current unit system, so a new cable starts
            // with a value that system can display.
            ResetCableSizesToFitUnitSystem();
        }

        /// <summary>
        /// Die Länge des AC-Kabels vom WR zum NVP
        /// </summary>
        public ValueForGui<double> KabellaengeAc { get; set; }

        /// <summary>
        /// Liste der MPP-spezifischen zusätzlichen DC-Parameter
        /// </summary>
        public List<MppKabel> MppKabelListe { get; set; }

        /// <summary>
        /// Der Querschnitt des AC-Kabels vom WR zum NVP
        /// </summary>
        public ValueForGui<double> QuerschnittAc { get; set; }

        /// <summary>
        /// Die Verschaltung der Anlage
        /// </summary>
        public Inverter.PvSystem Verschaltung { get; set; }

        /// <summary>
        /// Der Wechselrichter der zum Kabel zugeordnet ist
        /// </summary>
        public Inverter.WrObj Wechselrichter { get; set; }

        /// <summary>
        /// Das AC-Kabelmaterial
        /// </summary>
        public int KabelMaterialAC { get; set; }

        /// <summary>
        /// Die Wertebezeichnung für den im WR installierten Leitungsschutzschalter
        /// </summary>
        public string Leitungsschutzschalter { get; set; }

        /// <summary>
        /// Die temporär angenommene Stromstärke im AC-Kabel zur Herleitung des Leitungsschutzschalters
        /// </summary>
        public double tempCurrentAC { get; set; }

        /// <summary>
        /// Soll bei der nächsten Kabelberechnung der Leitungsschutzschalter neu ermittelt werden?
        /// </summary>
        public bool reloadLeitungsschutzschalter { get; set; }
        
        /// <summary>
        /// Soll bei der nächsten Kabelberechnung der FI-SCh neu ermittelt werden?
        /// </summary>
        public bool reloadFI { get; set; }

        /// <summary>
        /// True as soon as FI holds any non-empty text. What the text names is not checked here.
        /// </summary>
        public bool HasFI
        {
            get { return !string.IsNullOrEmpty(FI); }
        }

        public bool HasLeitungsschutzschalter
        {
            get { return !string.IsNullOrEmpty(Leitungsschutzschalter); }
        }

        /// <summary>
        /// Die Wertebezeichnung für den im Wr installierten Fehlerstromschutzschalter
        /// </summary>
        public string FI { get; set; }

        /// <summary>
        /// Initialisiert alle Werte
        /// </summary>
        public void Init()
        {
            // Requires Wechselrichter to be set. Free trackers get no cable entry.
            var mppTrackers = Wechselrichter.MppListe.Where(a => !a.IsFree).ToList( );

            // Surplus entries are removed from the end. The first entries keep their lengths,
            // cross-sections and settings and are matched to trackers by position.
            while (MppKabelListe.Count > mppTrackers.Count)
            {
                MppKabelListe.RemoveAt(MppKabelListe.Count - 1);
            }
            // New entries start with the MppKabel defaults: no linking and the isolator in the
            // inverter.
            while (MppKabelListe.Count < mppTrackers.Count)
            {
                MppKabelListe.Add( new MppKabel() );
            }

            // After this loop, every entry has a tracker, which ModuleAmMpp and the string-based
            // members rely on.
            for (int i = 0; i < MppKabelListe.Count; i++)
            {
                MppKabelListe[i].MppTracker = mppTrackers[i];
            }
        }

        /// <summary>
        /// Ermittelt den gesamten Wechselstromkabelwiderstand anhand der Länge und des aktuell ausgewählten Kabeltyps.
        /// Gibt den Wert in Ohm zurück
        /// </summary>
        public double GetWiderstandAc()
        {
            return CableModel.GetResistance(KabellaengeAc.Value, QuerschnittAc.Value, KabelMaterialAC);
        }

        /// <summary>
        /// Berechnet den minimalen Querschnitt
        /// </summary>
        public double GetQuerschnittAC(double strom, double spannung)
        {
            return CableModel.GetQuerschnitt(KabellaengeAc.Value, strom, spannung, KabelMaterialAC);
        }

        /// <summary>
        /// Call this again after the unit system changes. Each stored millimetre value is replaced
        /// by its nearest value in that system.
        /// </summary>
        public void ResetCableSizesToFitUnitSystem()
        {
            var cableUnitController = new Units.CableUnitController();

            //AC-Kabel
            QuerschnittAc.Value = cableUnitController.GetNearestMilimeterValueForCurrenUnitSystem(QuerschnittAc.Value);

            //DC-Kabel
            foreach (var mppKabel in MppKabelListe)
            {
                mppKabel.QuerschnittDc.Value = cableUnitController.GetNearestMilimeterValueForCurrenUnitSystem(mppKabel.QuerschnittDc.Value);
                mppKabel.QuerschnittString.Value = cableUnitController.GetNearestMilimeterValueForCurrenUnitSystem(mppKabel.QuerschnittString.Value);
            }
        }

        public string QuerschnittAcGUI
        {
            get
            {
                // A new controller is created on every read, so the text always follows the
                // current unit system.
                return new Units.CableUnitController().GetGuiCrossSection(QuerschnittAc.Value);
            }
        }
    }
}
