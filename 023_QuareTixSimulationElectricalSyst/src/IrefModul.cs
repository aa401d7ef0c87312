using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using System.Collections.Concurrent;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Definiert die Schnittstelle, die ein Referenz-Solar-Strom-Spannungs-Kennlinien-Modul haben sollte.
    /// </summary>
    public interface IRefModul
    {
        /// <summary>
        /// Das PV-Modul, das als Referenz dient
        /// </summary>
        RefPVModul Modul { get; set; }

        /// <summary>
        /// Die U(I)-Kennlinie
        /// </summary>
        LinearInterpolation UvonIKennlinie { get; set; }

        /// <summary>
        /// Die Diffuse-U(I)-Kennlinie
        /// </summary>
        LinearInterpolation UvonIKennlinieDiffus { get; set; }

        /// <summary>
        /// Die bislang erzeugten Kennlinien
        /// </summary>
        ConcurrentDictionary<string, LinearInterpolation> SchonGerechneteUvonIKennlinie { get; set; }

        /// <summary>
        /// Der Modultyp
        /// </summary>
        string Type { get; }

        /// <summary>
        /// Initialisierung des PV-Moduls
        /// </summary>
        /// <param name="info">Die Simulationsinformationen</param>
        void Initialise(SimulationInfo info);

        /// <summary>
        /// Initialisierung der thermischen Eigenschaften
        /// </summary>
        /// <param name="info">Die Simulationsinformationen</param>
        void InitialiseThermics(SimulationInfo info);

        /// <summary>
        /// Initialisierung der elektrischen Verhältnisse
        /// </summary>
        void InitialiseElectric ();

        /// <summary>
        /// Simuliert das Referenzmodul.
        /// </summary>
        /// <param name="withDiffuse">Wahr, wenn Diffuse-Berechnung durchzuführen ist.</param>
        void Simulate (bool withDiffuse);

        /// <summary>
        /// Ermittelt zu der übergebenen Spannung das Stromäquivalent
        /// </summary>
        /// <param name="u">Die Spannung</param>
        /// <returns>Der Strom</returns>
        double GetI(double u);

        /// <summary>
        /// Ermittelt zu dem übergebenen Strom das Spannungsäquivalent
        /// </summary>
        /// <param name="i">Der Strom</param>
        /// <returns>Die Spannung</returns>
        double GetU(double i);
    }
}
