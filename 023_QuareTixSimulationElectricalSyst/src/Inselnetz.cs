using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Gruppierung mehrerer Clusterregler gemeinsam an das DC-PMG zur Bildung eines Inselnetzes
    /// </summary>
    public class Inselnetz : Component
    {
        /// <summary>
        /// Netzspannung [V]
        /// </summary>
        public Parameter<double> Unetz;

        /// <summary>
        /// gibt an, ob ein konstant laufender Generator an das Inselnetz angeschlossen ist
        /// </summary>
        public Parameter<bool> GeneratorVorhanden;

        /// <summary>
        /// gibt an, ob der konstant laufende Generator Last speisen kann
        /// </summary>
        public Parameter<bool> Gen_Last;

        /// <summary>
        /// obere Schwelle der Leistung der an das Inselnetz angeschlossenen Lasten,
        /// bei der der Generator gestartet wird
        /// </summary>
        public Parameter<double> Gen_Last_obere;

        /// <summary>
        /// untere Schwelle der Leistung der an das Inselnetz angeschlossenen Lasten,
        /// bei der der Generator wieder gestoppt wird
        /// </summary>
        public Parameter<double> Gen_Last_untere;

        /// <summary>
        /// Stromstärke mit der der Zusatzgenerator laden kann, inklusive Verluste im DC-DC-Wandler [A]
        /// </summary>
        public Parameter<double> Igen;

        /// <summary>
        /// maximale AC-Stromstärke am Inselsystem [A]
        /// </summary>
        public Parameter<double> Imax_AC;

        /// <summary>
        /// Relativer Anteil der Leistung, der in den DC-PMG-Leitungen umgewandelt wird [0 .. 1]
        /// </summary>
        public Parameter<double> Kabelverluste;

        /// <summary>
        /// vom Inselnetz geregelter Strom der PV-Anlage [A]
        /// </summary>
        public StateVariable<double> I_PV_Geregelt;

        /// <summary>
        /// vom Inselnetz geregelte Stromstärke der Verbraucher (niemals negativ), ohne Berücksichtigung der Kabelverluste [A]
        /// </summary>
        public StateVariable<double> I_Verbrauch_ohneVerluste;

        /// <summary>
        /// Stromstärke die durch den Zusatzgenerator in das Inselnetz fließt [A]
        /// Wert ist nicht-negativ
        /// </summary>
        public StateVariable<double> I_Zusatzgenerator;

        /// <summary>
        /// Soll-Summenstromstärke der AnschlussCluster [A]
        /// </summary>
        public StateVariable<double> Iclusters_soll;

        /// <summary>
        /// StateVariable des AnschlussCluster Array der Anwendungsstruktur
        /// </summary>
        private List<AnschlussCluster> Cluster = new List<AnschlussCluster>();

        /// <summary>
        /// Betriebsart des Generators bzw. des Zusatzgenerators: AUTO, STARTMIT, STOP, BETRIEB
        /// </summary>
        public StateVariable<int> GenBetrieb;

        /// <summary>
        /// Meldungen (z.B. wenn der generierte Strom geringer ist als die Benutzerlast)
        /// </summary>
        public NoticeStateVariable Meldungen;

        /// <summary>
        /// Status, wenn Problem bei SimulateTimeStep auftritt
        /// </summary>
        private bool AnMussAusgestepptWerden = false;

        /// <summary>
        /// niedrigster SOC der Cluster zu Beginn des Zeitschritts
        /// </summary>
        public Port<double> OldSocOut;

        /// <summary>
        /// Lastabwurf des Verbrauchers 1
        /// </summary>
        public Port<bool> LastAbwurf1;

        /// <summary>
        /// Lastabwurf des Verbrauchers 2
        /// </summary>
        public Port<bool> LastAbwurf2;

        /// <summary>
        /// Generator wegen SOC anfordern
        /// </summary>
        public Port<bool> GeneratorAnWegenSoc;

        /// <summary>
        /// Spannung am PV-Anschluss [V]
        /// </summary>
        public Port<double> OutUpv;

        /// <summary>
        /// Soll-Strom der PV-Anlage [A]
        /// </summary>
        public Port<double> InIpv_soll;

        /// <summary>
        /// Spannung am Verbraucher 0 [V]
        /// </summary>
        public Port<double> OutUver0;

        /// <summary>
        /// Soll-Strom des Verbrauchers 0 [A]
        /// </summary>
        public Port<double> InIver0_soll;

        /// <summary>
        /// Spannung am Verbraucher 1 [V]
        /// </summary>
        public Port<double> OutUver1;

        /// <summary>
        /// Soll-Strom des Verbrauchers 1 [A]
        /// </summary>
        public Port<double> InIver1_soll;

        /// <summary>
        /// Spannung am Verbraucher 2 [V]
        /// </summary>
        public Port<double> OutUver2;

        /// <summary>
        /// Soll-Strom des Verbrauchers 2 [A]
        /// </summary>
        public Port<double> InIver2_soll;

        /// <summary>
        /// Spannung am Generator [V]
        /// </summary>
        public Port<double> OutUgen;

        /// <summary>
        /// Ist-Strom des Generators [A]
        /// </summary>
        public Port<double> OutIgen_ist;

        public AveragePort Ppv_geregelt;
        public AveragePort Ppv_ungeregelt;
        public AveragePort Pver_ungeregelt;
        public AveragePort Pver_geregelt;
        public AveragePort Pgen;
        public AveragePort Pclusters;
        public SumPort Epv_geregelt;
        public SumPort Epv_ungeregelt;
        public SumPort Ever_ungeregelt;
        public SumPort Ever_geregelt;
        public SumPort Egen;
        public SumPort Eclusters;
        public AveragePort Pverluste;
        public SumPort Everluste;


        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="name"></param>
        /// <param name="info"></param>
        public Inselnetz(string name, SimulationInfo info)
            : base(name, info)
        {
            //Befehlsschnittstellen
            InIpv_soll = new Port<double>(this, "InIpv_soll", info, CurrentContext.Instance, PortClassification.Input);
            InIver0_soll = new Port<double>(this, "InIver0_soll", info, CurrentContext.Instance, PortClassification.Input);
            InIver1_soll = new Port<double>(this, "InIver1_soll", info, CurrentContext.Instance, PortClassification.Input);
            InIver2_soll = new Port<double>(this, "InIver2_soll", info, CurrentContext.Instance, PortClassification.Input);
            LastAbwurf1 = new Port<bool>(this, "LastAbwurf1", info, YesNo.Instance, PortClassification.Input);
            LastAbwurf2 = new Port<bool>(this, "LastAbwurf2", info, YesNo.Instance, PortClassification.Input);
            GeneratorAnWegenSoc = new Port<bool>(this, "GeneratorAnWegenSoc", info, YesNo.Instance, PortClassification.Input);

            //Informationsschnittstellen
            OldSocOut = new Port<double>(this, "OldSocOut", info, SOCContext.Instance, PortClassification.Output);
            OutUpv = new Port<double>(this, "OutUpv", info, VoltageContext.Instance, PortClassification.Output);
            OutUver0 = new Port<double>(this, "OutUver0", info, VoltageContext.Instance, PortClassification.Output);
            OutUver1 = new Port<double>(this, "OutUver1", info, VoltageContext.Instance, PortClassification.Output);
            OutUver2 = new Port<double>(this, "OutUver2", info, VoltageContext.Instance, PortClassification.Output);
            OutUgen = new Port<double>(this, "OutUgen", info, VoltageContext.Instance, PortClassification.Output);
            OutIgen_ist = new Port<double>(this, "OutIgen_ist", info, CurrentContext.Instance, PortClassification.Output);

            Epv_geregelt = new SumPort(this, "PVspeistInselnetz", info, EnergyContext.Instance, PortClassification.Output);
            Epv_ungeregelt = new SumPort(this, "PVspeistNetz", info, EnergyContext.Instance, PortClassification.Output);
            Eclusters = new SumPort(this, "ClusterLaden", info, EnergyContext.Instance, PortClassification.Output);
            Ever_ungeregelt = new SumPort(this, "Netzbezug", info, EnergyContext.Instance, PortClassification.Output);
            Ever_geregelt = new SumPort(this, "InselnetzBezug", info, EnergyContext.Instance, PortClassification.Output);
            Egen = new SumPort(this, "Generatorabgabe", info, EnergyContext.Instance, PortClassification.Output);

            Ppv_geregelt = new AveragePort(this, "PVspeistInselnetz_P", info, PowerContext.Instance, PortClassification.Output);
            Ppv_ungeregelt = new AveragePort(this, "PVspeistNetz_P", info, PowerContext.Instance, PortClassification.Output);
            Pclusters = new AveragePort(this, "ClusterLaden_P", info, PowerContext.Instance, PortClassification.Output);
            Pver_ungeregelt = new AveragePort(this, "Netzbezug_P", info, PowerContext.Instance, PortClassification.Output);
            Pver_geregelt = new AveragePort(this, "InselnetzBezug_P", info, PowerContext.Instance, PortClassification.Output);
            Pgen = new AveragePort(this, "Generatorabgabe_P", info, PowerContext.Instance, PortClassification.Output);
            Pverluste = new AveragePort(this, "Leitungsverluste_P", info, PowerContext.Instance, PortClassification.Output);
            Everluste = new SumPort(this, "Leitungsverluste", info, EnergyContext.Instance, PortClassification.Output);

            //Meldungsausgabe
            Meldungen = new NoticeStateVariable(this, "Meldungen", info, NoticeContext.Instance);

            //StateVariablen
            I_PV_Geregelt = new StateVariable<double>(this, "PVgeregelt", info);
            I_Verbrauch_ohneVerluste = new StateVariable<double>(this, "Verbraucher", info);
            I_Zusatzgenerator = new StateVariable<double>(this, "Gen_I", info);
            Iclusters_soll = new StateVariable<double>(this, "Soll_I_Cluster", info);
            GenBetrieb = new StateVariable<int>(this, "BetriebsartGen", info);

            //Parameter
            Unetz = new Parameter<double>(this, "Unetz", VoltageContext.Instance);
            GeneratorVorhanden = new Parameter<bool>(this, "Gen_Vorhanden", YesNoDefaultYes.Instance);
            Gen_Last = new Parameter<bool>(this, "Gen_Last", YesNo.Instance);
            Gen_Last_obere = new Parameter<double>(this, "Gen_Last_obere", PowerContext.Instance);
            Gen_Last_untere = new Parameter<double>(this, "Gen_Last_untere", PowerContext.Instance);
            Igen = new Parameter<double>(this, "Igen", CurrentContext.Instance);
            Imax_AC = new Parameter<double>(this, "Imax_AC", CurrentContext.Instance);
            Kabelverluste = new Parameter<double>(this, "Kabelverluste", Faktor0bis1.Instance);
        }

        /// <summary>
        /// Berechnung Summe der Nennleistung [W]
        /// </summary>
        private double GetPnennSum()
        {
            double Sum = 0;

            foreach (AnschlussCluster cl in Cluster)
            {
                 Sum += cl.Pnenn.Value;
            }
            return Sum;
        }

        /// <summary>
        /// Berechnung des angeforderten Generatorstromes je nach Betriebsart
        /// </summary>
        /// <param name="Ipv"> PV-Überschussstrom am DC-PMG [A] </param>
        /// <param name="AnwegenSoc"> Entscheidung, ob der Generator angeschlossene Batterie-Cluster laden kann </param>
        /// <param name="Ibat"> von den Clustern zu deckender Strom [A] </param>
        /// <param name="Float"> gibt an, ob ein Cluster in Float-Ladung ist </param>
        private double Set_Generator_Ladestrom(double Ipv, bool AnwegenSoc, double Ibat, bool Float)
        {
            // The mode is rebuilt in a fixed order each call: STOP from the previous step falls
            // back to BETRIEB first, so it is always re-decided from the current SOC request
            // instead of persisting.
            if(GenBetrieb.Value == Betriebsart.STOP)
            {
                GenBetrieb.Value = Betriebsart.BETRIEB;
            }
            if (GenBetrieb.Value == Betriebsart.BETRIEB || GenBetrieb.Value == Betriebsart.AUTO)
            {
                // Only BETRIEB and AUTO are switched by the SOC request; STARTMIT is left
                // untouched here and is decided by the load hysteresis alone.
                GenBetrieb.Value = AnwegenSoc ? Betriebsart.AUTO : Betriebsart.BETRIEB;
            }
            // A cluster in float charge overrides the SOC request, so AUTO never survives this
            // check while any cluster is floating.
            if (GenBetrieb.Value == Betriebsart.AUTO && Float)
            {
                GenBetrieb.Value = Betriebsart.BETRIEB;
            }
            // The load hysteresis is only consulted when the generator may feed load (Gen_Last) or
            // is already forced on by load (STARTMIT).
            if ((GenBetrieb.Value == Betriebsart.BETRIEB && Gen_Last.Value) || GenBetrieb.Value == Betriebsart.STARTMIT)
            {
                GenWechselzwang(Ibat);
            }
            // Surplus PV current turns BETRIEB into STOP for this step; the next call turns STOP
            // back into BETRIEB before anything else.
            if(Ipv > 0 && GenBetrieb.Value == Betriebsart.BETRIEB)
            {
                GenBetrieb.Value = Betriebsart.STOP;
            }

            //Rückgabe
            if(GenBetrieb.Value == Betriebsart.BETRIEB || GenBetrieb.Value == Betriebsart.STOP)
            {
                return 0;  //Generator deckt die Last nicht mit ab bzw. ist gestoppt
            }
            else return Math.Min(Igen.Value, Imax_AC.Value);
        }
        /// <summary>
        /// niedrigster SOC der Cluster.
        /// </summary>
        /// <returns></returns>
        private double Get_Min_SOC()
        {
            double SocClusterMin = 100.0;
            foreach (AnschlussCluster cl in Cluster)
            {
                SocClusterMin = Math.Min(SocClusterMin, cl.SOC);
            }
            return SocClusterMin;
        }
        /// <summary>
        /// Erlaube oder verbiete Generator wegen Überschreitung der Hysterese von Verbrauchern von dem Betriebsmodus mit Zwang.
        /// </summary>
        /// <param name="Ipv">Strom im Inselnetz [A]</param>
        private void GenWechselzwang(double Ipv)
        {
             // The argument is the current still to be covered; times Unetz it is compared as
             // power with the thresholds. Starting uses the upper threshold and stopping the lower
             // one, so the mode stays put between them, e.g. with 48 V, 20 A gives 960 W, which
             // starts above 900 W and stops only below 500 W.
             if(GenBetrieb.Value == Betriebsart.BETRIEB && Ipv * Unetz.Value > Gen_Last_obere.Value)
            {
                GenBetrieb.Value = Betriebsart.STARTMIT;
            }
            else if(GenBetrieb.Value == Betriebsart.BETRIEB && Ipv * Unetz.Value < Gen_Last_obere.Value)
            {
                GenBetrieb.Value = Betriebsart.BETRIEB;
            }
            else if(GenBetrieb.Value == Betriebsart.STARTMIT && Ipv * Unetz.Value < Gen_Last_untere.Value)
            {
                GenBetrieb.Value = Betriebsart.BETRIEB;
            }
            else if(GenBetrieb.Value == Betriebsart.STARTMIT && Ipv * Unetz.Value > Gen_Last_untere.Value)
            {
                GenBetrieb.Value = Betriebsart.STARTMIT;
            }
        }
        /// <summary>
        /// Berechnung der Summe der fehlenden SOC-Anteile der Batteriecluster
        /// </summary>
        private double Get_Sum_SOC_soll()
        {
            double SumSocSoll = 0;
            for (int i = 0; i < Cluster.Count; i++)
            {
                SumSocSoll += 1 - Cluster[i].SOC;
            }
            // With every cluster full (or the list empty) the sum would be zero or negative;
            // returning 1 keeps the division in the discharge split finite.
            if (SumSocSoll <= 0) return 1;
            else return SumSocSoll;
        }


        /// <summary>
        /// Implementation of calculation algorithm
        /// </summary>
        /// <param name="requestedStepSize"></param>
        /// <param name="requestedNextStepSize"></param>
        /// <returns></returns>
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus statusBuilder = default(SimulationStatus);

            Meldungen.Value = "";

            // The step runs as three passes: publish voltages and the old minimum SOC, then
            // compute targets once inputs are ready, then balance against the cluster feedback.
            // Returning early with the default status repeats the current pass.
            switch (loop)
            {
                case 0:
                    //Unetzstartwert
                    OutUpv.NewValue = Unetz.Value;
                    OutUver0.NewValue = Unetz.Value;
                    OutUver1.NewValue = Unetz.Value;
                    OutUver2.NewValue = Unetz.Value;
                    for (int i = 0; i < Cluster.Count; i++)
                    {
                        Cluster[i].OutUcluster.NewValue = Unetz.Value;
                    }
                    // This minimum starts at 1.0, on the 0..1 SOC scale; Get_Min_SOC starts at
                    // 100.0 instead.
                    double SocClusterMin = 1.0;
                    
                    foreach (AnschlussCluster cl in Cluster)
                    {
                        SocClusterMin = Math.Min(SocClusterMin, cl.InSOC.OldValue);
                    }
                    OldSocOut.NewValue = SocClusterMin;
                    //weiter mit case 1
                    loop++;
                    statusBuilder = SimulationStatus.go;
                    break;
                case 1:
                        // Returning here leaves loop at 1, so the same pass is retried once all
                        // command inputs have arrived.
                        if (!InIpv_soll.NewValueAvailable || !InIver0_soll.NewValueAvailable ||
                            !InIver1_soll.NewValueAvailable || !InIver2_soll.NewValueAvailable ||
                            !LastAbwurf1.NewValueAvailable || !LastAbwurf2.NewValueAvailable)
                            return statusBuilder;

                        //die Befehlsgrößen bzw. der Generator-Anwegen-SOC
                        if(GeneratorVorhanden.Value && !GeneratorAnWegenSoc.NewValueAvailable)
                            return statusBuilder;

                        double Icharge_pos = 0;
                        bool Float = false;
                        foreach (AnschlussCluster cl in Cluster)
                        {
                            // The SOC is taken from the previous step's input and is used for the
                            // discharge split below.
                            cl.SOC = cl.InSOC.OldValue;
                            //Berechne gesamten Strom, der von allen Batteriespeichern aufgenommen wird
                            if (Ladestrategien.IsUoLadung((Ladestrategie)cl.InLoadStrategy.OldValue)) Icharge_pos -= cl.InIcluster_ist.OldValue;
                            if (Ladestrategien.IsFloatLadung((Ladestrategie)cl.InLoadStrategy.OldValue)) Float = true;
                        }
                        //PV aus Regelvorgabe und ungeregelter Bezug (nicht geregelte PV und Verbrauch, nur im Netz verbunden):
                        double Ipv_soll = InIpv_soll.NewValue;
                        double Ipv_ungeregelt;  //die im Netz ohne Kabelverluste umgesetzte PV-Strom
                        // Losses scale the PV current by direction: positive current loses the
                        // loss share, negative current is divided by it, e.g. with 5 % losses 10 A
                        // gives 9.5 A and -10 A gives about -10.53 A.
                        if (Ipv_soll > 0)
                            Ipv_ungeregelt = Ipv_soll * (1 - Kabelverluste.Value);
                        else Ipv_ungeregelt = Ipv_soll / (1 - Kabelverluste.Value);
                        //Leistungen:
                        Ppv_ungeregelt.NewValue = Ipv_soll * Unetz.Value;
                        Epv_ungeregelt.NewValue = Ipv_soll * Unetz.Value * info.StepSize;
                        I_PV_Geregelt.Value = Ipv_ungeregelt;
                        //Strombilanz mit drei möglichen Verbrauchern (0,1,2)
                        double Ilast = InIver0_soll.NewValue + InIver1_soll.NewValue + InIver2_soll.NewValue;
                        //ungeregelte Verbraucher:
                        Pver_ungeregelt.NewValue = Ilast * Unetz.Value;
                        Ever_ungeregelt.NewValue = Ilast * Unetz.Value * info.StepSize;
                        //geregelte Verbraucher (Brauchen im Abwurf keine Leistung mehr)
                        double ILast1 = LastAbwurf1.NewValue ? 0 : InIver1_soll.NewValue;
                        double ILast2 = LastAbwurf2.NewValue ? 0 : InIver2_soll.NewValue;
                        I_Verbrauch_ohneVerluste.Value = InIver0_soll.NewValue + ILast1 + ILast2;
                        // Load current is raised by the loss factor to the value the network must
                        // actually supply, e.g. 20 A with 5 % losses needs 21 A.
                        double Iges_netzseitig = I_Verbrauch_ohneVerluste.Value * (1 + Kabelverluste.Value);
                        //Überschussleistung von den PV-Anlagen für den Generator
                        double Ipv_ueber = 0;
                        // A PV surplus is only computed while Uo-charging clusters draw current;
                        // otherwise it stays zero and cannot move BETRIEB to STOP.
                        if (Icharge_pos > 0)
                            Ipv_ueber = Icharge_pos + Iges_netzseitig - Ipv_ungeregelt;

                        //Stromstärke des konstant laufenden Generators
                        if (GeneratorVorhanden.Value == true)
                        {
                            //Berechnung, wenn ein Zusatzgenerator vorhanden ist
                            I_Zusatzgenerator.Value = Set_Generator_Ladestrom(Ipv_ueber, GeneratorAnWegenSoc.NewValue, Iges_netzseitig - Ipv_ungeregelt, Float);
                        }
                        else I_Zusatzgenerator.Value = 0;
                        // Clusters supply whatever load remains after PV and generator; a negative
                        // value means the clusters are discharged by that amount.
                        Iclusters_soll.Value = Iges_netzseitig - Ipv_ungeregelt - I_Zusatzgenerator.Value;

                        //berechne Soll-Entladerate für alle Batteriecluster
                        for (int i = 0; i < Cluster.Count; i++)
                        {
                            if (Iclusters_soll.Value < 0) //Entladung
                            {
                                // A discharge target is shared by each cluster's missing SOC over
                                // the summed missing SOC, e.g. SOCs 0.2 and 0.6 give 0.8/1.2 and
                                // 0.4/1.2, so the emptier cluster receives the larger share of the
                                // negative target.
                                double SOC_soll = (1 - Cluster[i].SOC) / Get_Sum_SOC_soll();
                                Cluster[i].OutIcluster_soll.NewValue = Iclusters_soll.Value * SOC_soll;
                            }
                            else  //Ladung
                            {
                                // A charge target is shared by rated power, e.g. 2 kW and 6 kW
                                // clusters take 25 % and 75 %; a rated power sum of zero makes
                                // this division yield NaN or infinity.
                                Cluster[i].OutIcluster_soll.NewValue = Iclusters_soll.Value * Cluster[i].Pnenn.Value / GetPnennSum();
                            }
                        }
                        //weiter mit case 2
                        loop++;
                        statusBuilder = SimulationStatus.go;
                    break;
                case 2:
                        //prüfen ob alle Algorithmen im Cluster fertig sind
                        for (int i = 0; i < Cluster.Count; i++)
                        {
                            // Summing before every cluster has answered would give a wrong
                            // balance; waiting keeps loop at 2.
                            if (!Cluster[i].InIcluster_ist.NewValueAvailable)
                            {
                                return statusBuilder;
                            }
                        }
                        //Summenstromstärke der Cluster
                        double Iclusters_ist = 0;
                        for (int i = 0; i < Cluster.Count; i++)
                        {
                            Iclusters_ist += Cluster[i].InIcluster_ist.NewValue;
                        }
                        //Bilanzberechnung Cluster-Ladestrom - Soll-Strom [A] (läuft der Algorithmus im Inselnetz richtig?)
                        if (Math.Abs(Math.Round(Iclusters_ist, 5) - Math.Round(Iclusters_soll.Value, 5)) > 1e-6)
                        {  
                            //es existiert eine Bilanzverletzung
                            //der Vergleich erfolgt auf fünf Nachkommastellen gerundet
                            if (Iclusters_soll.Value >= 0) //der Soll-Strom der Cluster ist positiv
                            {
                                if (Iclusters_ist <= 0) //bzw. der IST-Strom der Cluster ist negativ
                                {
                                    if (GeneratorVorhanden.Value == true)
                                    {
                                        //Fehler wird durch Zusatzgenerator-Leistung ausgeglichen
                                        I_Zusatzgenerator.Value += (Iclusters_soll.Value - Iclusters_ist);
                                    }
                                    else
                                    {
                                        //gibt es Generator nicht im Inselnetz:
                                        I_Zusatzgenerator.Value = 0; 
                                        // Without a generator, regulated PV and load are zeroed so
                                        // that no power is reported for them in this step.
                                        I_PV_Geregelt.Value = 0;
                                        I_Verbrauch_ohneVerluste.Value = 0;
                                    }

                                }
                                // The lower bound keeps this branch to positive actual cluster
                                // current; the factor 0.99999999 lets an actual current that falls
                                // short of the target by only a relative 1e-8 pass without a
                                // correction.
                                if (Iclusters_ist > 0 && Iclusters_ist < (0.99999999 * Iclusters_soll.Value))
                                {
                                    if (GeneratorVorhanden.Value == true)
                                    {
                                        I_Zusatzgenerator.Value += (Iclusters_soll.Value - Iclusters_ist);
                                    }
                                    else
                                    {
                                        Meldungen.Value = "Zu wenig Leistung von Cluster für Benutzerlast.";
                                        // The flag is never reset within this class, so every
                                        // later step also ends with userBreak.
                                        AnMussAusgestepptWerden = true; //wird der Simulator ausgestoppt
                                    }
                                }
                            }
                            else // der Soll-Strom der Cluster ist negativ
                            {
                                //Fehler sollte durch eine Veränderung des PV-Stromes ausgeglichen werden
                                double IpvTemp = I_PV_Geregelt.Value;
                                if (GeneratorVorhanden.Value == true && I_Zusatzgenerator.Value > 0)
                                {//ist der Zusatzgenerator einige Fehler am Cluster auszugleichen?
                                    // Extra discharge beyond the target is first taken off the
                                    // generator; a negative remainder is passed on to the PV
                                    // current, and the generator is clamped at zero.
                                    I_Zusatzgenerator.Value = I_Zusatzgenerator.Value - (Iclusters_ist - Iclusters_soll.Value);

                                    if(I_Zusatzgenerator.Value < 0) //wurde der eigentliche Fehler dadurch ausgeglichen?
                                    {//soll PV-seitig weiter eingespeist werden, weil das Cluster bereits voll war?
                                        I_PV_Geregelt.Value = IpvTemp + I_Zusatzgenerator.Value;
                                        I_Zusatzgenerator.Value = 0; //Generator liefert nichts
                                    }
                                }
                                else //oder über die PV-Anlage
                                    I_PV_Geregelt.Value = IpvTemp - (Iclusters_ist - Iclusters_soll.Value);
                            }
                        }
                        // Load-side loss current, matching the factor applied to Iges_netzseitig.
                        double PV_geregelt_kabel = I_Verbrauch_ohneVerluste.Value * Kabelverluste.Value;

                        double I_PV_Geregelt_ueber_kabel, I_PV_Geregelt_unter_kabel;

                        if(I_PV_Geregelt.Value > 0)
                        {
                            // Positive PV current is converted back to generation before losses by
                            // dividing by (1 - losses), e.g. 9.5 A at 5 % gives 10 A and 0.5 A of
                            // loss; negative current uses the reverse factors.
                            I_PV_Geregelt_ueber_kabel = I_PV_Geregelt.Value * Kabelverluste.Value / (1 - Kabelverluste.Value);
                            I_PV_Geregelt_unter_kabel = I_PV_Geregelt.Value / (1 - Kabelverluste.Value);
                        }
                        else
                        {
                            I_PV_Geregelt_ueber_kabel = (-1) * Kabelverluste.Value * I_PV_Geregelt.Value;
                            I_PV_Geregelt_unter_kabel = I_PV_Geregelt.Value * (1 - Kabelverluste.Value);
                        }

                        double I_ClusterNochmal = Iclusters_ist;
                        double Pclusters_W = I_ClusterNochmal * Unetz.Value;
                        //Leistungen der Anschlüsse im Inselnetz
                        Pclusters.NewValue = Pclusters_W;
                        Eclusters.NewValue = I_ClusterNochmal * Unetz.Value * info.StepSize;

                        OutUgen.NewValue = Unetz.Value;
                        OutIgen_ist.NewValue = I_Zusatzgenerator.Value;
                        Pgen.NewValue = I_Zusatzgenerator.Value * Unetz.Value;
                        Egen.NewValue = I_Zusatzgenerator.Value * Unetz.Value * info.StepSize;
                        Pver_geregelt.NewValue = I_Verbrauch_ohneVerluste.Value * Unetz.Value;
                        Ever_geregelt.NewValue = I_Verbrauch_ohneVerluste.Value * Unetz.Value * info.StepSize;
                        Ppv_geregelt.NewValue = I_PV_Geregelt_unter_kabel * Unetz.Value;
                        Epv_geregelt.NewValue = I_PV_Geregelt_unter_kabel * Unetz.Value * info.StepSize;
                        Pverluste.NewValue = (PV_geregelt_kabel + I_PV_Geregelt_ueber_kabel) * Unetz.Value;
                        Everluste.NewValue = (PV_geregelt_kabel + I_PV_Geregelt_ueber_kabel) * Unetz.Value * info.StepSize;

                        //zu nächsten Schritt springen
                        loop = 0;
                        if (AnMussAusgestepptWerden)
                            statusBuilder = SimulationStatus.userBreak;
                        else
                            statusBuilder = SimulationStatus.ok;
                    break;
            }
            return statusBuilder;
        }
        /// <summary>
        /// Overriden from Component
        /// </summary>
        protected override void Initialise()
        {
            base.Initialise();
            // Each run starts in BETRIEB, so no generator current is requested until the first
            // mode evaluation.
            GenBetrieb.Value = Betriebsart.BETRIEB;

            foreach (SubComponent subComponent in SubComponents)
            {
                // An exact type match is used, so subclasses of AnschlussCluster are not added to
                // the cluster list.
                if (subComponent.GetType().Equals(typeof(AnschlussCluster))) //trenne die 'Subkomponenten' des Rootsystems in das Array Cluster
                {
                    Cluster.Add((AnschlussCluster)subComponent);
                }
            }
        }
    }
}
