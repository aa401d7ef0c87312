/*
 * Reads an off-grid project XML file and writes its values into the application's consumption,
 * generator, cluster and economy models. The constructor takes those four models from
 * ModelClass.Instance, and the setters can replace them before Load is called. Load deserializes
 * the file into OffGridData and then copies each section into its model in a fixed order:
 * consumption, generator, clusters, economy. Battery, inverter and generator products are found by
 * GUID in the lists on Serialization.Load and turned into calculation objects by the matching
 * service. IsGeneratorOperated reads a single flag from a file and changes no state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.PV.Main;
using QuareTix.PV.Main.Consumption;
using QuareTix.Common;
using System.Resources;
using QuareTix.PV.Serialization;

namespace OffGridProjectLoading
{
    class OffGridFileLoader
    {
        /// <summary>
        /// Starts as an empty OffGridData and is replaced by the deserialized content in Load;
        /// every private Load* method reads from it, so they must run after deserialization.
        /// </summary>
        OffGridData offGridData;
        /// <summary>
        /// Read only in LoadConsumption, where it decides whether LeistungEingabe was stored in kW
        /// (version 3 or lower) or in W.
        /// </summary>
        double fileVersion;
        QuareTix.PV.Main.Cluster.ClusterkonfigurationModel clusterConfiguration;

        QuareTix.PV.Main.EconomyOffGrid.EconomyOffGridModel economyModel;
        QuareTix.PV.Main.Consumption.VerbrauchModel consumptionModel;
        QuareTix.PV.Main.BackUpGenerator.ZusatzgeneratorModel generatorModel;


        /// <summary>
        /// Binds to the models held by ModelClass.Instance at construction time, so Load writes
        /// into those objects unless the setters swap them first.
        /// </summary>
        internal OffGridFileLoader(double version)
        {
            offGridData = new OffGridData();
            fileVersion = version;

            SetConsumption(ModelClass.Instance.VerbrauchData);
            
            SetGenerator(ModelClass.Instance.ZusatzgeneratorData);

            SetClusterConfiguration(ModelClass.Instance.Clusterkonfiguration);
            
            SetEconomy(ModelClass.Instance.EconomyOffGridModel);
            
        }

        #region Eigenschaften
        
        internal void SetClusterConfiguration(QuareTix.PV.Main.Cluster.ClusterkonfigurationModel model) { clusterConfiguration = model; }
        internal QuareTix.PV.Main.Cluster.ClusterkonfigurationModel GetClusterConfiguration() { return clusterConfiguration; }
        
        internal void SetEconomy(QuareTix.PV.Main.EconomyOffGrid.EconomyOffGridModel model) { economyModel = model; }
        internal QuareTix.PV.Main.EconomyOffGrid.EconomyOffGridModel GetEconomy() { return economyModel; }
        

        internal void SetConsumption(QuareTix.PV.Main.Consumption.VerbrauchModel model) { consumptionModel = model; }
        internal QuareTix.PV.Main.Consumption.VerbrauchModel GetConsumption() { return consumptionModel; }

        internal void SetGenerator(QuareTix.PV.Main.BackUpGenerator.ZusatzgeneratorModel model) { generatorModel = model; }
        internal QuareTix.PV.Main.BackUpGenerator.ZusatzgeneratorModel GetGenerator() { return generatorModel; }
        #endregion


        /// <summary>
        /// A missing file returns silently and leaves every model unchanged. Once deserialization
        /// succeeds, the sections are applied one after another. If a later step throws, for
        /// example a First lookup with no match or a malformed GUID, the sections already written
        /// stay applied.
        /// </summary>
        internal void Load(string filePath)
        {
            if (!System.IO.File.Exists(filePath))
                return;

            using (System.IO.TextReader reader = new System.IO.StreamReader(filePath))
            {
                System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(OffGridData));
                offGridData = xmlSerializer.Deserialize(reader) as OffGridData;
            }

            LoadConsumption();
            LoadGenerator();
            LoadClusters();
            LoadEconomy();
        }

        /// <summary>
        /// Deserializes the whole file again just to read GeneratorBetrieb, without touching
        /// offGridData or any model. There is no existence check, so a missing file makes the
        /// StreamReader throw.
        /// </summary>
        internal bool IsGeneratorOperated(string filePath)
        {

            using (System.IO.TextReader reader = new System.IO.StreamReader(filePath))
            {
                System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(OffGridData));
                OffGridData dataTemp = xmlSerializer.Deserialize(reader) as OffGridData;
                return dataTemp.ZusatzgeneratorData.GeneratorBetrieb;
            }
        }

        #region BatteriewechselrichterClusterConfig
        /// <summary>
        /// Copies the three SOC thresholds as ints and the four time values unchanged. LoadClusters
        /// repeats these assignments inline instead of calling this method, so changes here do not
        /// affect cluster loading.
        /// </summary>
        internal void LoadBatteryInverter(QuareTix.PV.Main.Cluster.BatteriewechselrichterModel model, ClusterTypeBatteriewechselrichter battWR)
        {
            model.SocStufe1.Value = battWR.SOCStufe1.ToInt();
            model.SocStufe2.Value = battWR.SOCStufe2.ToInt();
            model.SocStufe3.Value = battWR.SOCStufe3.ToInt();
            model.Time1Stufe1.Value = battWR.Time1Stufe1;
            model.Time2Stufe1.Value = battWR.Time2Stufe1;
            model.Time1Stufe2.Value = battWR.Time1Stufe2;
            model.Time2Stufe2.Value = battWR.Time2Stufe2;
        }
        #endregion

        #region Battery
        internal void LoadBattery(QuareTix.PV.Main.Cluster.BatterieModelOffGrid model, ClusterTypeBatterie battery)
        {
            model.CalculateLadeMax.Value = battery.CalculateLadeMax.ToBool();
            model.LadeMaxProzent.Value = battery.ILadeMaxProzent.ToDouble();
            model.UseStandardLoadValues.Value = battery.UseStandardLoadValues.ToBool();
            model.Lade1.Value = battery.TLade1.ToDouble();
            model.Lade2.Value = battery.TLade2.ToDouble();
            model.Lade3.Value = battery.TLade3.ToDouble();
            model.ULade1.Value = battery.ULade1.ToDouble();
            model.ULade2.Value = battery.ULade2.ToDouble();
            model.ULade3.Value = battery.ULade3.ToDouble();
            model.ULadeFloat.Value = battery.ULadeFloat.ToDouble();
            model.Zyklus2.Value = battery.Zyklus2.ToDouble();
            model.Zyklus3.Value = battery.Zyklus3.ToDouble();
        }
        #endregion

        #region Prio
        /// <summary>
        /// Shared by the two consumption priority groups and by the generator's SOCStart settings.
        /// Time1, Time2 and LastStart are assigned as read; the SOC values and both load thresholds
        /// are converted to double.
        /// </summary>
        internal void LoadPrio(QuareTix.PV.Main.Consumption.Prio model, PrioData prio)
        {
            model.Time1.Value = prio.Time1;
            model.Time2.Value = prio.Time2;
            model.SOC1.Value = prio.SOC1.ToDouble();
            model.SOC2.Value = prio.SOC2.ToDouble();
            model.SOC3.Value = prio.SOC3.ToDouble();
            model.SOC4.Value = prio.SOC4.ToDouble();
            model.LastStart.Value = prio.LastStart;
            model.StartLastschwelle.Value = prio.StartLastSchwelle.ToDouble();
            model.StoppLastschwelle.Value = prio.StoppLastSchwelle.ToDouble();
        }
        #endregion

        void LoadClusters()
        {
            // Picks the MC box from the models already in McBoxes by matching the stored ID. First
            // throws if no box has that GUID, and new Guid throws on a malformed string.
            GetClusterConfiguration().SelectedMcBox = GetClusterConfiguration().McBoxes.First(a => a.Id == new Guid(offGridData.ClustersData.MCBox.ID));
            GetClusterConfiguration().SollAutonomieZeit.Value = offGridData.ClustersData.Autonomiezeit.ToFloat();
            GetClusterConfiguration().Auslegungsfenster.Value = offGridData.ClustersData.Auslegungsfenster.ToInt();
            // Replaces the cluster list, so clusters from any earlier project are dropped and only
            // the file's clusters remain, in file order.
            GetClusterConfiguration().Clusters = new List<QuareTix.PV.Main.Cluster.ClusterModel>();

            foreach (ClusterType xmlCluster in offGridData.ClustersData.Cluster)
            {
                // The nested initializers for AnzahlBatt and AnzahlWR set Value on the objects the
                // ClusterModel constructor already created, rather than assigning new objects.
                // AnzahlBattReihe is a plain property and is assigned directly.
                QuareTix.PV.Main.Cluster.ClusterModel model = new QuareTix.PV.Main.Cluster.ClusterModel() {
                    ClusterName = xmlCluster.ClusterName,
                    AnzahlBatt = { Value = xmlCluster.AnzahlBatt.ToInt() }, 
                    AnzahlWR = { Value = xmlCluster.AnzahlWR.ToInt() }, 
                    AnzahlBattReihe = xmlCluster.AnzahlBattReihe.ToInt() 
                };

                // The battery's charge settings are loaded first. BatterieDBParameter is then
                // filled from the product database entry matched by BatterieId.
                LoadBattery(model.Batterie, xmlCluster.Batterie);

                // Throws if no entry in XmlBatteries has the stored BatterieId. A new
                // BatterieService is created for each cluster.
                QuareTix.PV.Contracts.Model.Products_PVBattery batteryDb = QuareTix.PV.Main.Serialization.Load.XmlBatteries.First(a => a.ID == new Guid(xmlCluster.Batterie.BatterieId));
                QuareTix.PV.Calculation.BatterieService battService = new QuareTix.PV.Calculation.BatterieService();
                model.Batterie.BatterieDBParameter = battService.DbObjectToCalcObject(batteryDb);

                // Performs the same field copies as LoadBatteryInverter, done inline on the
                // cluster's BattWechselrichter.
                model.BattWechselrichter.Time1Stufe1.Value = xmlCluster.Batteriewechselrichter.Time1Stufe1;
                model.BattWechselrichter.Time2Stufe1.Value = xmlCluster.Batteriewechselrichter.Time2Stufe1;
                model.BattWechselrichter.Time1Stufe2.Value = xmlCluster.Batteriewechselrichter.Time1Stufe2;
                model.BattWechselrichter.Time2Stufe2.Value = xmlCluster.Batteriewechselrichter.Time2Stufe2;
                model.BattWechselrichter.SocStufe1.Value = xmlCluster.Batteriewechselrichter.SOCStufe1.ToInt();
                model.BattWechselrichter.SocStufe2.Value = xmlCluster.Batteriewechselrichter.SOCStufe2.ToInt();
                model.BattWechselrichter.SocStufe3.Value = xmlCluster.Batteriewechselrichter.SOCStufe3.ToInt();
                Guid invID = new Guid(xmlCluster.Batteriewechselrichter.BatterieInvId);
                
                // The inverter product is matched by BatterieInvId in XmlOffGridInverters. As with
                // the battery, a missing ID makes First throw.
                QuareTix.PV.Contracts.Model.Products_PVInvBidirectional invDb = QuareTix.PV.Main.Serialization.Load.XmlOffGridInverters.First(inv => inv.ID == invID);
                QuareTix.PV.Calculation.BatterieInvService invService = new QuareTix.PV.Calculation.BatterieInvService();
                model.BattWechselrichter.Parameter = invService.DbObjectToCalcObject(invDb);

                GetClusterConfiguration().Clusters.Add(model);
            }
        }

        /// <summary>
        /// The scalar cost and interest values are always overwritten. The product price list is
        /// only rebuilt when the file contains a Komponente list.
        /// </summary>
        void LoadEconomy()
        {
            GetEconomy().Kapitalzins.Value = offGridData.WirtschaftlichkeitOffGrid.Kapitalzins.ToDouble();
            GetEconomy().Preissteigerung.Value = offGridData.WirtschaftlichkeitOffGrid.Preissteigerung.ToDouble();
            GetEconomy().Arbeitskosten.Value = offGridData.WirtschaftlichkeitOffGrid.Arbeitskosten.ToDouble();
            GetEconomy().Brennstoffkosten.Value = offGridData.WirtschaftlichkeitOffGrid.Brennstoffkosten.ToDouble();
            GetEconomy().Betrachtungszeitraum.Value = offGridData.WirtschaftlichkeitOffGrid.Betrachtungszeitraum.ToInt();
            GetEconomy().Kabelkosten.Value = offGridData.WirtschaftlichkeitOffGrid.Kabelkosten.ToDouble();
            GetEconomy().SonstigeKosten.Value = offGridData.WirtschaftlichkeitOffGrid.SonstigeKosten.ToDouble();

            // A file without Komponente entries leaves ProdukteMitPreis exactly as it was before
            // loading.
            if (offGridData.WirtschaftlichkeitOffGrid.Komponente == null)
                return;

            // A non-empty list is replaced and an empty one is reused. Either way, adding starts
            // from an empty list, so products are not duplicated across loads.
            if (GetEconomy().ProdukteMitPreis.Count != 0)
            {
                GetEconomy().ProdukteMitPreis = new List<QuareTix.PV.Main.EconomyOffGrid.ProduktMitPreis>();
            }
            foreach (KomponenteType dataKomponente in offGridData.WirtschaftlichkeitOffGrid.Komponente)
            {
                // The string is compared with each enum name, and the last match wins. A name that
                // matches none of them falls back to Solarwechselrichter. For example, "Batterie"
                // yields TypeOfProduct.Batterie.
                QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Solarwechselrichter;

                if (dataKomponente.Komponente == QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.PvModule.ToString())
                {
                    type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.PvModule;
                }
                if (dataKomponente.Komponente == QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Solarwechselrichter.ToString())
                {
                    type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Solarwechselrichter;
                }
                if (dataKomponente.Komponente == QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Batteriewechselrichter.ToString())
                {
                    type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Batteriewechselrichter;
                }
                if (dataKomponente.Komponente == QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Batterie.ToString())
                {
                    type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Batterie;
                }
                if (dataKomponente.Komponente == QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Zusatzgenerator.ToString())
                {
                    type = QuareTix.PV.Main.EconomyOffGrid.TypeOfProduct.Zusatzgenerator;
                }

                // Kosten and Lebensdauer are parsed with ToFloat and then widened to double, so
                // they carry only float precision.
                QuareTix.PV.Main.EconomyOffGrid.ProduktMitPreis produkt = new QuareTix.PV.Main.EconomyOffGrid.ProduktMitPreis(type, dataKomponente.Id, (double)dataKomponente.Kosten.ToFloat(), (double)dataKomponente.Lebensdauer.ToFloat());
                GetEconomy().ProdukteMitPreis.Add(produkt);
            }
        }

        void LoadConsumption()
        {
            GetConsumption().Lastabwurf.Value = offGridData.Verbrauch.Lastabwurf.ToBool();

            // Both entries must be present. If either one is missing, the model keeps its previous
            // LeistungEingebenStattBerechnen and LeistungEingabe values.
            if (offGridData.Verbrauch.LeistungEingabe != null && offGridData.Verbrauch.LeistungEingebenStattBerechnen != null)
            {
                GetConsumption().LeistungEingebenStattBerechnen.Value = offGridData.Verbrauch.LeistungEingebenStattBerechnen.ToBool();

                // Example: a version 3 file storing 2.5 gives 2500, while a version 4 file storing
                // 2500 is taken as is. Versions above 3 but below 4, such as 3.5, also count as
                // new format.
                if(fileVersion > 3)
                    GetConsumption().LeistungEingabe.Value = offGridData.Verbrauch.LeistungEingabe.ToDouble();
                else//COmpatibality to old file-formats, where input was in kW instead of W
                    GetConsumption().LeistungEingabe.Value = offGridData.Verbrauch.LeistungEingabe.ToDouble() * 1000;
            }

            LoadPrio(GetConsumption().Prio1.Prio, offGridData.Verbrauch.Prio1);
            LoadPrio(GetConsumption().Prio2.Prio, offGridData.Verbrauch.Prio2);

            // Overrides the LastStart values that LoadPrio just copied from the file, so both
            // groups always start with LastStart false.
            GetConsumption().Prio1.Prio.LastStart.Value = false;
            GetConsumption().Prio2.Prio.LastStart.Value = false;

            // Taken from the PVGenerator section, not from Verbrauch, so that section must be
            // present in the file.
            GetConsumption().SolarAuslegungszeitraum = offGridData.PVGenerator.Auslegungszeitraum.ToInt();

            // Sets SumHasChanged on all three groups after the priority data is written, including
            // KeinPrio, which gets no values from the file here.
            GetConsumption().KeinPrio.SumHasChanged = true;
            GetConsumption().Prio1.SumHasChanged = true;
            GetConsumption().Prio2.SumHasChanged = true;
        }

        /// <summary>
        /// The generator product lookup runs whether or not GeneratorBetrieb is set. A file whose
        /// GeneratorId is missing from XmlGenerators therefore makes Load throw, after consumption
        /// has already been applied.
        /// </summary>
        void LoadGenerator()
        {
            QuareTix.PV.Contracts.Model.Products_Generator generatorDb = QuareTix.PV.Main.Serialization.Load.XmlGenerators.First(a => a.ID == new Guid(offGridData.ZusatzgeneratorData.GeneratorId));
            QuareTix.PV.Calculation.GeneratorService generatorService = new QuareTix.PV.Calculation.GeneratorService();
            GetGenerator().Parameter = generatorService.DbObjectToCalcObject(generatorDb);

            GetGenerator().Generatorstrom.Value = offGridData.ZusatzgeneratorData.Generatorstrom.ToDouble();

            // The generator's start conditions use the same PrioData layout as the consumer
            // groups, so LoadPrio fills them. Unlike the consumer groups, their LastStart is kept
            // as read from the file.
            LoadPrio(GetGenerator().SOCStart, offGridData.ZusatzgeneratorData.SOCStart);
        }
    }
}
