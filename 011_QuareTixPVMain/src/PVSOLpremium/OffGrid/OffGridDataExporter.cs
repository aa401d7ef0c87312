/*
 * Converts an off-grid design model into a QuareTix.PV.Serialization.OffGridData object, which can
 * also be written to a file as XML with XmlSerializer. CreateOffGridData builds one empty
 * OffGridData and passes it to four section fillers. Each filler replaces one or two properties of
 * it with a freshly built object: consumption plus PV generator, backup generator, clusters and
 * economy. The battery, battery inverter and Prio fillers write into objects that their caller has
 * already created. Most numbers become strings through ToInvString and some through plain
 * ToString, while the time and LastStart fields are copied unchanged.
 */
using System.Runtime.CompilerServices;

namespace PVSOLpremium.OffGrid {
    
    
    /// <summary />
    internal class OffGridDataExporter {
        /// <summary>
        /// Rebuilds data.ClustersData from scratch, so any earlier cluster section on the same data
        /// object is dropped. The MC box fields come from clusterModel.SelectedMcBox, and then one
        /// ClusterType is produced for each entry of clusterModel.Clusters.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void FillClusterData(
                    QuareTix.PV.Main.Cluster.ClusterkonfigurationModel clusterModel, 
                    QuareTix.PV.Serialization.OffGridData data) {
            data.ClustersData = new QuareTix.PV.Serialization.OffGridDataClustersData();
            data.ClustersData.MCBox = new QuareTix.PV.Serialization.OffGridDataClustersDataMCBox();
            data.ClustersData.MCBox.ID = clusterModel.SelectedMcBox.Id.ToString();
            data.ClustersData.MCBox.Name = clusterModel.SelectedMcBox.Name;
            data.ClustersData.MCBox.MaxCurrent = QuareTix.Common.AlsavexExtensionMethods.ToInvString(clusterModel.SelectedMcBox.MaxCurrent);
            data.ClustersData.Autonomiezeit = QuareTix.Common.AlsavexExtensionMethods.ToInvString(clusterModel.SollAutonomieZeit.Value);
            data.ClustersData.Auslegungsfenster = clusterModel.Auslegungsfenster.Value.ToString();
            // The array length equals Clusters.Count and slot i holds the export of Clusters[i],
            // so the model's order is kept. With 3 clusters the loop fills indices 0, 1 and 2;
            // with none it leaves an empty array.
            data.ClustersData.Cluster = new QuareTix.PV.Serialization.ClusterType[clusterModel.Clusters.Count];
            int i = 0;
            for (; (i < clusterModel.Clusters.Count); i = (i + 1)) {
                QuareTix.PV.Serialization.ClusterType cluster = new QuareTix.PV.Serialization.ClusterType();
                cluster.ClusterName = clusterModel.Clusters[i].ClusterName;
                cluster.AnzahlWR = clusterModel.Clusters[i].AnzahlWR.Value.ToString();
                cluster.AnzahlBatt = clusterModel.Clusters[i].AnzahlBatt.Value.ToString();
                // AnzahlBattReihe is converted directly with ToString, while AnzahlWR and
                // AnzahlBatt above read .Value first.
                cluster.AnzahlBattReihe = clusterModel.Clusters[i].AnzahlBattReihe.ToString();
                // The Batterie object must exist before FillBatteryData runs, because that method
                // only assigns into the object it receives.
                cluster.Batterie = new QuareTix.PV.Serialization.ClusterTypeBatterie();
                this.FillBatteryData(clusterModel.Clusters[i].Batterie, cluster.Batterie);
                // BatterieId is set after the fill. FillBatteryData does not touch it, so the
                // shown code does not depend on this order.
                cluster.Batterie.BatterieId = clusterModel.Clusters[i].Batterie.BatterieDBParameter.ID.ToString();
                // Must come before FillBatteryInverterData, which writes through
                // cluster.Batteriewechselrichter instead of creating it. Without this line that
                // call would hit a null member.
                cluster.Batteriewechselrichter = new QuareTix.PV.Serialization.ClusterTypeBatteriewechselrichter();
                this.FillBatteryInverterData(clusterModel.Clusters[i].BattWechselrichter, cluster);
                cluster.Batteriewechselrichter.BatterieInvId = clusterModel.Clusters[i].BattWechselrichter.Parameter.ID.ToString();
                data.ClustersData.Cluster[i] = cluster;
            }
        }
        
        /// <summary>
        /// Rebuilds data.WirtschaftlichkeitOffGrid. The scalar interest and cost settings are
        /// stored as strings, then one KomponenteType is written for each entry of
        /// ProdukteMitPreis.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void FillEconomyData(
                    QuareTix.PV.Main.EconomyOffGrid.EconomyOffGridModel economyModel, 
                    QuareTix.PV.Serialization.OffGridData data) {
            data.WirtschaftlichkeitOffGrid = new QuareTix.PV.Serialization.OffGridDataWirtschaftlichkeitOffGrid();
            data.WirtschaftlichkeitOffGrid.Kapitalzins = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.Kapitalzins.Value);
            data.WirtschaftlichkeitOffGrid.Preissteigerung = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.Preissteigerung.Value);
            data.WirtschaftlichkeitOffGrid.Arbeitskosten = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.Arbeitskosten.Value);
            data.WirtschaftlichkeitOffGrid.Brennstoffkosten = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.Brennstoffkosten.Value);
            data.WirtschaftlichkeitOffGrid.Betrachtungszeitraum = economyModel.Betrachtungszeitraum.Value.ToString();
            data.WirtschaftlichkeitOffGrid.Kabelkosten = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.Kabelkosten.Value);
            data.WirtschaftlichkeitOffGrid.SonstigeKosten = QuareTix.Common.AlsavexExtensionMethods.ToInvString(economyModel.SonstigeKosten.Value);
            int index = 0;
            // The array is sized from Count and filled by a foreach with a manual index, so
            // entries appear in enumeration order. Two priced products give Komponente[0] and
            // Komponente[1]; an empty collection gives an empty array.
            data.WirtschaftlichkeitOffGrid.Komponente = new QuareTix.PV.Serialization.KomponenteType[economyModel.ProdukteMitPreis.Count];
            foreach (QuareTix.PV.Main.EconomyOffGrid.ProduktMitPreis product in economyModel.ProdukteMitPreis) {
                data.WirtschaftlichkeitOffGrid.Komponente[index] = new QuareTix.PV.Serialization.KomponenteType();
                data.WirtschaftlichkeitOffGrid.Komponente[index].Komponente = product.TypeOfProduct.ToString();
                // Id is filled from the product's name, not from an ID property as in the cluster
                // and generator sections.
                data.WirtschaftlichkeitOffGrid.Komponente[index].Id = product.ProductName;
                data.WirtschaftlichkeitOffGrid.Komponente[index].Kosten = QuareTix.Common.AlsavexExtensionMethods.ToInvString(product.Kosten);
                data.WirtschaftlichkeitOffGrid.Komponente[index].Lebensdauer = QuareTix.Common.AlsavexExtensionMethods.ToInvString(product.Lebensdauer);
                index = (index + 1);
            }
        }
        
        /// <summary>
        /// Fills two sections at once: data.Verbrauch with the load settings and both priority
        /// blocks, and data.PVGenerator. The only field set on data.PVGenerator here is
        /// Auslegungszeitraum, taken from the consumption model.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void FillConsumptionData(QuareTix.PV.Main.Consumption.VerbrauchModel consumptionModel, QuareTix.PV.Serialization.OffGridData data) {
            data.Verbrauch = new QuareTix.PV.Serialization.OffGridDataVerbrauch();
            data.Verbrauch.Lastabwurf = consumptionModel.Lastabwurf.Value.ToString();
            data.Verbrauch.LeistungEingebenStattBerechnen = consumptionModel.LeistungEingebenStattBerechnen.Value.ToString();
            data.Verbrauch.LeistungEingabe = QuareTix.Common.AlsavexExtensionMethods.ToInvString(consumptionModel.LeistungEingabe.Value);
            // Each PrioData is created here before FillPrioData is called, since that helper only
            // writes into the instance it is given.
            data.Verbrauch.Prio1 = new QuareTix.PV.Serialization.PrioData();
            this.FillPrioData(consumptionModel.Prio1.Prio, data.Verbrauch.Prio1);
            data.Verbrauch.Prio2 = new QuareTix.PV.Serialization.PrioData();
            this.FillPrioData(consumptionModel.Prio2.Prio, data.Verbrauch.Prio2);
            data.PVGenerator = new QuareTix.PV.Serialization.OffGridDataPVGenerator();
            data.PVGenerator.Auslegungszeitraum = consumptionModel.SolarAuslegungszeitraum.ToString();
        }
        
        /// <summary>
        /// Rebuilds data.ZusatzgeneratorData. The SOCStart block reuses the PrioData type and sets
        /// the same fields as FillPrioData, but reads them inline from generatorModel.SOCStart
        /// instead of calling that helper.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void FillBackupGeneratorData(
                    QuareTix.PV.Main.BackUpGenerator.ZusatzgeneratorModel generatorModel, 
                    QuareTix.PV.Serialization.OffGridData data) {
            data.ZusatzgeneratorData = new QuareTix.PV.Serialization.OffGridDataZusatzgeneratorData();
            data.ZusatzgeneratorData.GeneratorId = generatorModel.Parameter.ID.ToString();
            data.ZusatzgeneratorData.Generatorstrom = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.Generatorstrom.Value);
            data.ZusatzgeneratorData.SOCStart = new QuareTix.PV.Serialization.PrioData();
            data.ZusatzgeneratorData.SOCStart.Time1 = generatorModel.SOCStart.Time1.Value;
            data.ZusatzgeneratorData.SOCStart.Time2 = generatorModel.SOCStart.Time2.Value;
            data.ZusatzgeneratorData.SOCStart.SOC1 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.SOC1.Value);
            data.ZusatzgeneratorData.SOCStart.SOC2 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.SOC2.Value);
            data.ZusatzgeneratorData.SOCStart.SOC3 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.SOC3.Value);
            data.ZusatzgeneratorData.SOCStart.SOC4 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.SOC4.Value);
            data.ZusatzgeneratorData.SOCStart.LastStart = generatorModel.SOCStart.LastStart.Value;
            data.ZusatzgeneratorData.SOCStart.StartLastSchwelle = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.StartLastschwelle.Value);
            data.ZusatzgeneratorData.SOCStart.StoppLastSchwelle = QuareTix.Common.AlsavexExtensionMethods.ToInvString(generatorModel.SOCStart.StoppLastschwelle.Value);
        }
        
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void WriteToFile(string fileName, QuareTix.PV.Main.ModelClass model) {
            // The whole export is built before the file is opened. An exception from any filler
            // therefore leaves the target file as it was.
            QuareTix.PV.Serialization.OffGridData data = this.CreateOffGridData(model);
            // StreamWriter creates fileName or overwrites an existing file. The using block
            // disposes the writer even if Serialize throws, in which case the file may hold
            // partial XML.
            using (System.IO.TextWriter writer = new System.IO.StreamWriter(fileName)) {
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(QuareTix.PV.Serialization.OffGridData));
                serializer.Serialize(writer, data);
            }
        }
        
        /// <summary>
        /// Returns a new OffGridData and only reads the model. The four fillers write separate
        /// properties of data, so their order does not change the result. Each filler dereferences
        /// its model section, so a null VerbrauchData, ZusatzgeneratorData, Clusterkonfiguration or
        /// EconomyOffGridModel raises an exception before anything is returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal QuareTix.PV.Serialization.OffGridData CreateOffGridData(QuareTix.PV.Main.ModelClass model) {
            QuareTix.PV.Serialization.OffGridData data = new QuareTix.PV.Serialization.OffGridData();
            this.FillConsumptionData(model.VerbrauchData, data);
            this.FillBackupGeneratorData(model.ZusatzgeneratorData, data);
            this.FillClusterData(model.Clusterkonfiguration, data);
            this.FillEconomyData(model.EconomyOffGridModel, data);
            return data;
        }
        
        /// <summary>
        /// Expects cluster.Batteriewechselrichter to exist already and copies only the SOC levels
        /// and times of the inverter model into it. It receives the whole ClusterType but writes
        /// only that member.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void FillBatteryInverterData(
                    QuareTix.PV.Main.Cluster.BatteriewechselrichterModel inverterModel, 
                    QuareTix.PV.Serialization.ClusterType cluster) {
            // The SOC levels use plain ToString on .Value rather than ToInvString, unlike most
            // other numbers in this exporter.
            cluster.Batteriewechselrichter.SOCStufe1 = inverterModel.SocStufe1.Value.ToString();
            cluster.Batteriewechselrichter.SOCStufe2 = inverterModel.SocStufe2.Value.ToString();
            cluster.Batteriewechselrichter.SOCStufe3 = inverterModel.SocStufe3.Value.ToString();
            // The time values are assigned as they are, with no string conversion, so the
            // serialization properties take the model values directly.
            cluster.Batteriewechselrichter.Time1Stufe1 = inverterModel.Time1Stufe1.Value;
            cluster.Batteriewechselrichter.Time2Stufe1 = inverterModel.Time2Stufe1.Value;
            cluster.Batteriewechselrichter.Time1Stufe2 = inverterModel.Time1Stufe2.Value;
            cluster.Batteriewechselrichter.Time2Stufe2 = inverterModel.Time2Stufe2.Value;
        }
        
        /// <summary>
        /// Writes the charge settings of one battery model into a ClusterTypeBatterie that the
        /// caller has already created. BatterieId is left to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void FillBatteryData(
                    QuareTix.PV.Main.Cluster.BatterieModelOffGrid batteryModel, 
                    QuareTix.PV.Serialization.ClusterTypeBatterie battery) {
            battery.CalculateLadeMax = batteryModel.CalculateLadeMax.Value.ToString();
            // Source and target names do not match one to one: LadeMaxProzent is stored as
            // ILadeMaxProzent, and below Lade1 to Lade3 land in TLade1 to TLade3.
            battery.ILadeMaxProzent = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.LadeMaxProzent.Value);
            battery.UseStandardLoadValues = batteryModel.UseStandardLoadValues.Value.ToString();
            battery.TLade1 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.Lade1.Value);
            battery.TLade2 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.Lade2.Value);
            battery.TLade3 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.Lade3.Value);
            battery.ULade1 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.ULade1.Value);
            battery.ULade2 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.ULade2.Value);
            battery.ULade3 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.ULade3.Value);
            battery.ULadeFloat = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.ULadeFloat.Value);
            battery.Zyklus2 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.Zyklus2.Value);
            battery.Zyklus3 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(batteryModel.Zyklus3.Value);
        }
        
        /// <summary>
        /// Copies one Prio into an existing PrioData and serves both consumption priority blocks.
        /// Time1, Time2 and LastStart are copied as values, while the SOC levels and the start and
        /// stop load thresholds are converted with ToInvString.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void FillPrioData(QuareTix.PV.Main.Consumption.Prio prio, QuareTix.PV.Serialization.PrioData prioData) {
            prioData.Time1 = prio.Time1.Value;
            prioData.Time2 = prio.Time2.Value;
            prioData.SOC1 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.SOC1.Value);
            prioData.SOC2 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.SOC2.Value);
            prioData.SOC3 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.SOC3.Value);
            prioData.SOC4 = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.SOC4.Value);
            prioData.LastStart = prio.LastStart.Value;
            prioData.StartLastSchwelle = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.StartLastschwelle.Value);
            prioData.StoppLastSchwelle = QuareTix.Common.AlsavexExtensionMethods.ToInvString(prio.StoppLastschwelle.Value);
        }
    }
}
