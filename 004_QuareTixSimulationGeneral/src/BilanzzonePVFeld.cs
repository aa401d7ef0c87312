/*
 * Turns the energy results for one PV field into a chain of balance items, from irradiation on the
 * module area down to generated energy. The owner sets GesamtStrahlung, MeteoAnFeldCounter and
 * AnzahlWR, and the input ports receive the upstream energies. Bilanzieren then writes every state
 * variable in a fixed order, because later items read the Value of earlier ones. Most items are
 * port values negated and multiplied by AnzahlWR, so losses come out negative. The part-load and
 * connection-mismatch items are residuals that make the chain add up, and AllPortsAvailable tells
 * whether every port has a fresh value to read.
 */
using System.Collections.Generic;
using System.ComponentModel;
using QuareTix.Simulation;
using System.Linq;

namespace QuareTix.SimulationGeneral {
    public class BilanzzonePVFeld : SubComponent {

        public Parameter<string> ID;        
        public ParameterArray<string> MeteoID;
        
        /// <summary>
        /// Inputs read only through NewValue in Bilanzieren; apart from TotalArea, STCPower and
        /// EidealUnverschattet, each is multiplied there by AnzahlWR.
        /// </summary>
        public Port<double> Verschmutzung;        
        public Port<double> TotalArea;
        public Port<double> STCPower;
        public Port<double> Eideal;
        public Port<double> EidealUnverschattet;
        public Port<double> EtempVerlust;
        public Port<double> EdiodenVerlust;
        public Port<double> EmismatchUserVerlust;
        public Port<double> EmismatchVerlust;
        public Port<double> EohmischGewinn;
        public Port<double> EabregelungUVerlust;
        public Port<double> EabregelungIVerlust;
        public Port<double> EabregelungPVerlust;
        public Port<double> EabregelungPACVerlust;
        public Port<double> EstringVerkabelungVerlust;
        public Port<double> EkabelDCVerlust;        
        public Port<double> EtrackerInput;
        public Port<double> EtrackerOutput;
        
        /// <summary>
        /// Balance items written by Bilanzieren; losses are stored with a negative sign, so
        /// PVMoeglicheEnergie and PVErzeugteEnergie are plain sums of the items before them.
        /// </summary>
        public StateVariable<double> PVGlobalstrahlung;        
        public StateVariable<double> PVVerschmutzung;
        public StateVariable<double> PVSTCKonversion;
        public StateVariable<double> PVNennEnergie;
        public StateVariable<double> PVModulverschattungsVerlust;
        public StateVariable<double> PVTeillastVerlust;
        public StateVariable<double> PVTemperaturVerlust;
        public StateVariable<double> PVDiodenVerlust;
        public StateVariable<double> PVMismatchUserVerlust;
        public StateVariable<double> PVMismatchVerschaltungVerlust;
        public StateVariable<double> PVStringVerkabelungVerlust;
        public StateVariable<double> PVVerlustDCVerkabelung;
        public StateVariable<double> PVMoeglicheEnergie;
        public StateVariable<double> PVAbregelungTrackingbereichVerlust;
        public StateVariable<double> PVAbregelungDCStromVerlust;
        public StateVariable<double> PVAbregelungDCLeistungVerlust;
        public StateVariable<double> PVAbregelungACLeistungVerlust;
        public StateVariable<double> PVVerlustMPPAnpassung;        
        public StateVariable<double> PVErzeugteEnergie;
        
        /// <summary>
        /// Irradiation summed over MeteoAnFeldCounter sources; Bilanzieren divides by the counter
        /// to form the mean, so a counter of 0 yields infinity or NaN in double arithmetic rather
        /// than an exception.
        /// </summary>
        public double GesamtStrahlung;        
        public int MeteoAnFeldCounter;
        /// <summary>
        /// Multiplier applied to the port values in Bilanzieren; it starts at 1 so a single unit is
        /// assumed until the owner changes it.
        /// </summary>
        public int AnzahlWR;


        /// <summary>
        /// Names of ports and state variables are prefixed with this component's name so several
        /// fields under one parent get distinct names; every port is classed as Need and shares the
        /// parent's simulation info.
        /// </summary>
        public BilanzzonePVFeld(Component parent, string name)
            : base(parent, name) {
            GesamtStrahlung = 0;
            MeteoAnFeldCounter = 0;
            AnzahlWR = 1;
            // Registers EnergieBilanz as a component type that uses this class.
            TypesOfComponentThatUseThisClass.Add(typeof(EnergieBilanz));
            ID = new Parameter<string>(this, "ID (für Bilanz)", IndikatorString.Instance);
            MeteoID = new ParameterArray<string>(this, "RefPVModulID (für Bilanz)", IndikatorString.Instance);                        
            TotalArea = new Port<double>(this, name + "TotalArea", parent.Info, AreaContext.Instance, PortClassification.Need);
            Verschmutzung = new Port<double>(this, name + "Verschmutzung", parent.Info, EnergyContext.Instance, PortClassification.Need);
            STCPower = new Port<double>(this, name + "STCPower", parent.Info, PowerContext.Instance, PortClassification.Need);
            Eideal = new Port<double>(this, name + "Eideal", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EidealUnverschattet = new Port<double>(this, name + "EidealUnverschattet", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EtempVerlust = new Port<double>(this, name + "EtempVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EdiodenVerlust = new Port<double>(this, name + "EdiodenVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EmismatchUserVerlust = new Port<double>(this, name + "EmismatchUserVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EmismatchVerlust = new Port<double>(this, name + "EmismatchVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EohmischGewinn = new Port<double>(this, name + "EohmischGewinn", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EabregelungUVerlust = new Port<double>(this, name + "EabregelungUVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EabregelungIVerlust = new Port<double>(this, name + "EabregelungIVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EabregelungPVerlust = new Port<double>(this, name + "EabregelungPVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EabregelungPACVerlust = new Port<double>(this, name + "EabregelungPACVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EstringVerkabelungVerlust = new Port<double>(this, name + "EstringVerkabelungVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EkabelDCVerlust = new Port<double>(this, name + "EkabelDCVerlust", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EtrackerInput = new Port<double>(this, name + "EtrackerInput", parent.Info, EnergyContext.Instance, PortClassification.Need);
            EtrackerOutput = new Port<double>(this, name + "EtrackerOutput", parent.Info, EnergyContext.Instance, PortClassification.Need);
            PVGlobalstrahlung = new StateVariable<double>(this, name + "PVGlobalstrahlung", parent.Info, EnergyContext.Instance);            
            PVVerschmutzung = new StateVariable<double>(this, name + "PVVerschmutzung", parent.Info, EnergyContext.Instance);
            PVSTCKonversion = new StateVariable<double>(this, name + "PVSTCKonversion", parent.Info, EnergyContext.Instance);            
            PVNennEnergie = new StateVariable<double>(this, name + "PVNennEnergie", parent.Info, EnergyContext.Instance);
            PVModulverschattungsVerlust= new StateVariable<double>(this, name + "PVModulverschattungsVerlust", parent.Info, EnergyContext.Instance);            
            PVTeillastVerlust= new StateVariable<double>(this, name + "PVTeillastVerlust", parent.Info, EnergyContext.Instance);
            PVTemperaturVerlust = new StateVariable<double>(this, name + "PVTemperaturVerlust", parent.Info, EnergyContext.Instance);
            PVDiodenVerlust= new StateVariable<double>(this, name + "PVDiodenVerlust", parent.Info, EnergyContext.Instance);
            PVMismatchUserVerlust= new StateVariable<double>(this, name + "PVMismatchUserVerlust", parent.Info, EnergyContext.Instance);
            PVMismatchVerschaltungVerlust= new StateVariable<double>(this, name + "PVMismatchVerschaltungVerlust", parent.Info, EnergyContext.Instance);
            PVStringVerkabelungVerlust= new StateVariable<double>(this, name + "PVStringVerkabelungVerlust", parent.Info, EnergyContext.Instance);
            PVVerlustDCVerkabelung = new StateVariable<double>(this, name + "PVVerlustDCVerkabelung", parent.Info, EnergyContext.Instance);
            PVMoeglicheEnergie = new StateVariable<double>(this, name + "PVMoeglicheEnergie", parent.Info, EnergyContext.Instance);
            PVAbregelungTrackingbereichVerlust= new StateVariable<double>(this, name + "PVAbregelungTrackingbereichVerlust", parent.Info, EnergyContext.Instance);
            PVAbregelungDCStromVerlust= new StateVariable<double>(this, name + "PVAbregelungDCStromVerlust", parent.Info, EnergyContext.Instance);
            PVAbregelungDCLeistungVerlust= new StateVariable<double>(this, name + "PVAbregelungDCLeistungVerlust", parent.Info, EnergyContext.Instance);
            PVAbregelungACLeistungVerlust= new StateVariable<double>(this, name + "PVAbregelungACLeistungVerlust", parent.Info, EnergyContext.Instance);
            PVVerlustMPPAnpassung= new StateVariable<double>(this, name + "PVVerlustMPPAnpassung", parent.Info, EnergyContext.Instance);                        
            PVErzeugteEnergie = new StateVariable<double>(this, name + "PVErzeugteEnergie", parent.Info, EnergyContext.Instance);
        }

        /// <summary>
        /// Computes the balance in dependency order: reference energy first, then the losses that
        /// derive from it, then the residuals, and finally the two sums; reordering these lines
        /// would read stale Value fields from the previous call.
        /// </summary>
        public void Bilanzieren()
        {            
            // Mean irradiation times area times unit count, e.g. area 1000, GesamtStrahlung 3 from
            // 2 sources, AnzahlWR 1 gives 1000 * 3 / 2 = 1500.
            this.PVGlobalstrahlung.Value = this.TotalArea.NewValue * this.GesamtStrahlung / this.MeteoAnFeldCounter * this.AnzahlWR;
            this.PVVerschmutzung.Value = -this.Verschmutzung.NewValue * this.AnzahlWR;
            // Module efficiency at STC: STCPower 150000 on TotalArea 1000 gives 0.15; the
            // conversion item is then -0.85 times the irradiation after soiling, so PVNennEnergie
            // is 0.15 of it.
            double stcIrradiance = this.STCPower.NewValue / 1000 / this.TotalArea.NewValue;
            this.PVSTCKonversion.Value = (this.PVGlobalstrahlung.Value + this.PVVerschmutzung.Value) * (stcIrradiance - 1);
            this.PVNennEnergie.Value = this.PVGlobalstrahlung.Value + this.PVVerschmutzung.Value + this.PVSTCKonversion.Value;
            this.PVTemperaturVerlust.Value = -this.EtempVerlust.NewValue * this.AnzahlWR;
            // EidealUnverschattet is used as the unshaded fraction, so 0.9 turns a nominal energy
            // of 100 into a shading loss of -10; no AnzahlWR here because PVNennEnergie is already
            // scaled.
            this.PVModulverschattungsVerlust.Value = -this.PVNennEnergie.Value * (1 - this.EidealUnverschattet.NewValue);
            // Energy before temperature, diode and user-mismatch losses are taken off, i.e. Eideal
            // with those three losses added back.
            double helpVariable = (this.Eideal.NewValue + this.EmismatchUserVerlust.NewValue + this.EdiodenVerlust.NewValue + this.EtempVerlust.NewValue) * this.AnzahlWR;
            double helpVariable2 = helpVariable - this.PVNennEnergie.Value;
            // Part-load loss is the residual that makes nominal energy plus shading plus part-load
            // equal helpVariable; adding the temperature, diode and user-mismatch items afterwards
            // then lands exactly on Eideal times AnzahlWR.
            this.PVTeillastVerlust.Value = helpVariable2 - this.PVModulverschattungsVerlust.Value;
            this.PVDiodenVerlust.Value = -this.EdiodenVerlust.NewValue * this.AnzahlWR;
            this.PVMismatchUserVerlust.Value = -this.EmismatchUserVerlust.NewValue * this.AnzahlWR;
            this.PVStringVerkabelungVerlust.Value = -this.EstringVerkabelungVerlust.NewValue * this.AnzahlWR;
            this.PVVerlustDCVerkabelung.Value = -this.EkabelDCVerlust.NewValue * this.AnzahlWR;
            // Each curtailment item is non-zero only when its port is positive, and then also
            // absorbs the ohmic gain; if several curtailment ports are positive, each of those
            // items includes the gain.
            this.PVAbregelungTrackingbereichVerlust.Value = this.EabregelungUVerlust.NewValue > 0 ? (-this.EabregelungUVerlust.NewValue - this.EohmischGewinn.NewValue) * this.AnzahlWR : 0;
            this.PVAbregelungDCStromVerlust.Value = this.EabregelungIVerlust.NewValue > 0 ? (-this.EabregelungIVerlust.NewValue - this.EohmischGewinn.NewValue) * this.AnzahlWR : 0;
            this.PVAbregelungDCLeistungVerlust.Value = this.EabregelungPVerlust.NewValue > 0 ? (-this.EabregelungPVerlust.NewValue - this.EohmischGewinn.NewValue) * this.AnzahlWR : 0;
            this.PVAbregelungACLeistungVerlust.Value = this.EabregelungPACVerlust.NewValue > 0 ? (-this.EabregelungPACVerlust.NewValue - this.EohmischGewinn.NewValue) * this.AnzahlWR : 0;
            // The curtailment items are removed from the mismatch loss here and added back in
            // PVErzeugteEnergie, e.g. mismatch 8 with curtailment -5 gives -8 + 5 = -3, so the
            // possible energy is 5 higher and the produced energy ends up unchanged by the split.
            this.PVMismatchVerschaltungVerlust.Value = - this.EmismatchVerlust.NewValue * this.AnzahlWR - PVAbregelungTrackingbereichVerlust.Value - PVAbregelungDCStromVerlust.Value - PVAbregelungDCLeistungVerlust.Value - PVAbregelungACLeistungVerlust.Value;
            // Energy available before curtailment and MPP tracking; every term except
            // PVNennEnergie is a signed loss or residual.
            this.PVMoeglicheEnergie.Value = this.PVNennEnergie.Value + this.PVModulverschattungsVerlust.Value + this.PVTeillastVerlust.Value + this.PVTemperaturVerlust.Value + this.PVDiodenVerlust.Value + this.PVMismatchUserVerlust.Value + this.PVMismatchVerschaltungVerlust.Value + this.PVStringVerkabelungVerlust.Value + this.PVVerlustDCVerkabelung.Value;
            // Tracker output minus input, so a tracker that delivers less than it receives gives a
            // negative item.
            this.PVVerlustMPPAnpassung.Value = (this.EtrackerOutput.NewValue - this.EtrackerInput.NewValue) * this.AnzahlWR;
            this.PVErzeugteEnergie.Value = this.PVMoeglicheEnergie.Value + this.PVAbregelungTrackingbereichVerlust.Value + this.PVAbregelungDCStromVerlust.Value + this.PVAbregelungDCLeistungVerlust.Value + this.PVAbregelungACLeistungVerlust.Value + this.PVVerlustMPPAnpassung.Value;
        }

        /// <summary>
        /// Bilanzieren reads NewValue of its ports, so this lets the owner check beforehand that
        /// every one of them has been updated.
        /// </summary>
        public bool AllPortsAvailable()
        {
            List<Port> ports = this.Ports;
            bool allPortsAreAvailable = true;
            // ANDs NewValueAvailable over all ports, starting from true; an empty port list
            // therefore reports true.
            return ports.Aggregate(allPortsAreAvailable, (o, v) => o & v.NewValueAvailable);
        }

    }
}
