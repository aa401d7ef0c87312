using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Energiebilanz der Wechselrichterzone 
    /// </summary>
    public class BilanzzoneWR : SubComponent
    {
        /// <summary>
        /// ID
        /// </summary>
        public Parameter<String> ID;
        /// <summary>
        /// Eingangsenergie des Wechselrichters
        /// </summary>
        public SumPort EWRInput;
        /// <summary>
        /// Ausgangsenergie des Wechselrichters
        /// </summary>
        public SumPort EWROutput;
        /// <summary>
        /// Eingangsenergie des Wechselrichter innerhalb des Anpassungsintervalls 
        /// in den Verlustzustand überführen, weil die Uist außerhalb von Unenn-5% und Unenn + 10% liegt.
        /// </summary>
        public Port<double> EetaAnpassungVerlust;
        /// <summary>
        /// Wechselrichtereingangsenergie in den Verlustzustand überführen, weil externe zusätzliche Abregelung aktiviert ist
        /// </summary>
        public Port<double> EzusätzlicheAbregelungVerlust;
        /// <summary>
        /// AC-Kabelverlust in Wh
        /// </summary>
        public Port<double> EkabelACVerlust;
        /// <summary>
        /// Anzahl an Wechselrichter
        /// </summary>
        public Port<int> AnzahlWR;
        /// <summary>
        /// Durch den WR gelaufende Energie. Dieser Wert ist Eingangswert für die Berechnung von WRVerlustDCACWandlung 
        /// und kann deshalb auch als "Eingang zur DCAC Wandlung" bezeichnet werden.
        /// </summary>
        public StateVariable<double> WREingangsEnergie;
        /// <summary>
        /// Energieverlust durch die Abweichung von der Spannung U zur Nennspannung Unenn.
        /// </summary>
        public StateVariable<double> WRVerlustAbweichungUVonUnenn;
        /// <summary>
        /// Wandlungsenergieverlust. Wird durch den Wechselrichtertype-spezifischen Wirkungsgradfaktor  
        /// von der Energiemenge, die den Wechselrichter durchläuft, ermittelt.
        /// </summary>
        public StateVariable<double> WRVerlustDCACWandlung;
        /// <summary>
        /// Die innerhalb eines Zeitschritts im WR durch den Eigenverbrauch verlorene Energiemenge.
        /// Eigenverbrauch ist negativ.
        /// </summary>
        public StateVariable<double> WRVerlustEigenverbrauch;
        /// <summary>
        /// Wechselrichterstandort bedingte zusätzliche Abregelung.
        /// </summary>
        public StateVariable<double> WRVerlustZusätzlicheAbregelung;
        /// <summary>
        /// AC Kabelverlust. Ist negativ.
        /// </summary>
        public StateVariable<double> WRVerlustACVerkabelung;
        /// <summary>
        /// Energiemenge, die vom Wechselrichter erzeugt wird und an das Netz abgegeben wird.
        /// </summary>
        public StateVariable<double> WREingespeisteEnergie;
        /// <summary>
        /// Aufsummierte Energiemenge die von den PV Anlagen dieser Zone erzeugt wurden.
        /// </summary>
        public double GesamtPVEnergie;
        /// <summary>
        /// Indices der BilanzzonePV Komponenten, die mit der aktuellen BilanzzoneWR-Komponente verbunden sind.
        /// </summary>
        public List<int> IndicesOfBilanzZonePV;
        public BilanzzoneWR(Component parent, string name)
            : base(parent, name)
        {
            // The PV sum starts at zero and is filled from the BilanzzonePV components listed in
            // IndicesOfBilanzZonePV.
            GesamtPVEnergie = 0;
            IndicesOfBilanzZonePV = new List<int>();
            TypesOfComponentThatUseThisClass.Add(typeof(EnergieBilanz));

            ID = new Parameter<String>(this, "ID (für Bilanz)", IndikatorString.Instance);
            EWRInput = new SumPort(this, name + ".EWR.Input", parent.Info, EnergyContext.Instance, PortClassification.OUTPUT);
            EWROutput = new SumPort(this, name + ".EWR.Output", parent.Info, EnergyContext.Instance, PortClassification.OUTPUT);
            EetaAnpassungVerlust = new Port<double>(this, name + ".EetaAnpassungVerlust", parent.Info, EnergyContext.Instance, PortClassification.OUTPUT);
            EzusätzlicheAbregelungVerlust = new Port<double>(this, name + ".EzusätzlicheAbregelungVerlust", parent.Info, EnergyContext.Instance, PortClassification.OUTPUT);
            EkabelACVerlust = new Port<double>(this, name + ".EkabelACVerlust", parent.Info, EnergyContext.Instance, PortClassification.OUTPUT);
            // The inverter count scales every per-inverter loss in Bilanzieren. A count of zero
            // makes all losses zero.
            AnzahlWR = new Port<int>(this, name + ".AnzahlWR", parent.Info, NumberOf.Instance, PortClassification.OUTPUT);
            WREingangsEnergie = new StateVariable<double>(this, name + ".WR.EingangsEnergie", parent.Info, EnergyContext.Instance);
            WRVerlustAbweichungUVonUnenn = new StateVariable<double>(this, name + ".WR.VerlustAbweichungUVonUnenn", parent.Info, EnergyContext.Instance);
            WRVerlustDCACWandlung = new StateVariable<double>(this, name + ".WR.VerlustDCACWandlung", parent.Info, EnergyContext.Instance);
            WRVerlustEigenverbrauch = new StateVariable<double>(this, name + ".WR.VerlustEigenverbrauch", parent.Info, EnergyContext.Instance);
            WRVerlustZusätzlicheAbregelung = new StateVariable<double>(this, name + ".WR.VerlustZusätzlicheAbregelung", parent.Info, EnergyContext.Instance);
            WRVerlustACVerkabelung = new StateVariable<double>(this, name + ".WR.VerlustACVerkabelung", parent.Info, EnergyContext.Instance);
            WREingespeisteEnergie = new StateVariable<double>(this, name + ".WR.EingespeisteEnergie", parent.Info, EnergyContext.Instance);
        }

        public void Bilanzieren()
        {
            // GesamtPVEnergie must already hold this step's PV sum when this runs. It is not reset
            // here.
            WREingangsEnergie.Value = GesamtPVEnergie;
            // The ports carry one inverter's loss as a positive number. Negating it and
            // multiplying by AnzahlWR gives the zone's loss as a negative term for the balance.
            WRVerlustAbweichungUVonUnenn.Value = -EetaAnpassungVerlust.NewValue * AnzahlWR.NewValue;
            WRVerlustZusätzlicheAbregelung.Value = -EzusätzlicheAbregelungVerlust.NewValue * AnzahlWR.NewValue;
            // Conversion loss for one inverter is its input minus its output minus the
            // voltage-deviation and curtailment losses, so those two are not counted twice. It is
            // then negated and scaled by AnzahlWR. Example: input 1000, output 940, deviation 20,
            // curtailment 10 gives 30 per inverter, or -60 for two inverters. With no input the
            // loss is 0, so a negative output is not booked here.
            WRVerlustDCACWandlung.Value = EWRInput.NewValue > 0 ? -(EWRInput.NewValue - EWROutput.NewValue - EetaAnpassungVerlust.NewValue - EzusätzlicheAbregelungVerlust.NewValue) * AnzahlWR.NewValue : 0;
            // A negative output means the inverter drew energy for itself. The value stays
            // negative and is scaled by AnzahlWR. A positive output gives no self-consumption
            // loss.
            WRVerlustEigenverbrauch.Value = EWROutput.NewValue < 0 ? EWROutput.NewValue * AnzahlWR.NewValue : 0;
            WRVerlustACVerkabelung.Value = -EkabelACVerlust.NewValue * AnzahlWR.NewValue;
            // Every loss term is negative or zero, so this sum is the zone's PV energy minus all
            // inverter losses. GesamtPVEnergie is used unscaled because it already covers the
            // whole zone. Example: 2000 PV plus losses of -40, -60, 0, -20 and -10 gives 1870 fed
            // in.
            WREingespeisteEnergie.Value = WREingangsEnergie.Value + WRVerlustAbweichungUVonUnenn.Value + WRVerlustDCACWandlung.Value + WRVerlustEigenverbrauch.Value + WRVerlustZusätzlicheAbregelung.Value + WRVerlustACVerkabelung.Value;
        }

        public bool AllPortsAvailable()
        {
            // The seed is true, so a component with no ports counts as ready. Non-short-circuit &
            // still reads NewValueAvailable on every port.
            return (Ports.Aggregate(true, (o, v) => o & v.NewValueAvailable));
        }
    }
}
