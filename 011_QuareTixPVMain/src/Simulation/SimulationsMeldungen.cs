/*
 * Builds a fixed list of seven predefined simulation messages, each pairing a key from "Meldung1"
 * to "Meldung7" with a localized resource text and a severity: the first six are warnings, the
 * last is info. _meldung only holds each message while it is created and added, and after the
 * constructor it still points at the sixth entry.
 */
using System.Collections.Generic;
using QuareTix.PV.Contracts;
using Resources = QuareTix.PV.Main.Properties.Resources;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Liste der vordefinierten Simulationsmeldungen
    /// </summary>
    class SimulationsMeldungen
    {
        /// <summary>
        /// Entries are added in key order, so index i holds "Meldung" followed by i+1 unless the
        /// public list is reordered.
        /// </summary>
        public List<SimulationsMeldung> Meldungen;
        private SimulationsMeldung _meldung;

        public SimulationsMeldungen()
        {
            Meldungen = new List<SimulationsMeldung>();
            _meldung = new SimulationsMeldung("Meldung1", Resources.RS_MeldungMaxACStrom, ErrorType.Warning);
            Meldungen.Add(_meldung);
            _meldung = new SimulationsMeldung("Meldung2", Resources.RS_MeldungBatterieLeer, ErrorType.Warning);
            Meldungen.Add(_meldung);
            _meldung = new SimulationsMeldung("Meldung3", Resources.RS_Meldung_ClustersDeckenVerbrauchNicht, ErrorType.Warning);
            Meldungen.Add(_meldung);
            _meldung = new SimulationsMeldung("Meldung4", Resources.RS_MeldungBatterieUeberlastet, ErrorType.Warning);
            Meldungen.Add(_meldung);
            _meldung = new SimulationsMeldung("Meldung5", Resources.RS_MeldungSimulationabgebrochen, ErrorType.Warning);
            Meldungen.Add(_meldung);
            _meldung = new SimulationsMeldung("Meldung6", Resources.RS_Meldung_BatterieschonbetriebStufe3, ErrorType.Warning);
            Meldungen.Add(_meldung);
            Meldungen.Add(new SimulationsMeldung("Meldung7", Resources.RS_Batterietausch, ErrorType.Info));
        }
    }
}
