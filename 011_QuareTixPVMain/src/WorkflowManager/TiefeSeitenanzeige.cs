/*
 * Builds the status overview of the workflow: for each enabled page it collects caption and value
 * rows that describe the current project state, read from the shared ModelClass instance. Row
 * holds two text columns, and Group is a Row that nests further rows and carries an id and an
 * expanded flag. TiefeSeitenanzeige is itself the dictionary it returns, keyed by page class name,
 * and each read of StatusContent clears and refills it, so a result a caller already holds changes
 * too. A switch on the class name selects the row builder, and one page adds its entries directly
 * instead of returning a list.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;

using QuareTix.PV.Main.Authorization;
using QuareTix.PV.Main.BackUpGenerator;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Visual3D;

#endregion

namespace QuareTix.PV.Main.WorkflowManager
{
    /// <summary>
    /// Two-column entry: Text1 is the caption and Text2 the value, and either may be empty, as in
    /// heading rows built with string.Empty.
    /// </summary>
    public class Row : IRow
    {
        private string text1;
        private string text2;

        public Row(string aText1, string aText2)
        {
            Text1 = aText1;
            Text2 = aText2;
        }

        /// <summary>
        /// Lets Group set the texts itself through the properties.
        /// </summary>
        protected Row()
        {
        }

        public string Text1
        {
            get { return text1; }
            set { text1 = value; }
        }

        public string Text2
        {
            get { return text2; }
            set { text2 = value; }
        }
    }

    /// <summary>
    /// A row that carries child rows; the builders below make one per module field, inverter
    /// connection or cluster.
    /// </summary>
    public class Group : Row
    {
        private List<Row> content;
        private Guid id;
        private bool isExpanded;

        public Group(string aText1, string aText2, bool aIsExpanded, Guid aId)
        {
            Text1 = aText1;
            Text2 = aText2;
            isExpanded = aIsExpanded;
            Id = aId;
            // Content starts as an empty list so builders can call Content.Add right after
            // construction.
            Content = new List<Row>();
        }

        public List<Row> Content
        {
            get { return content; }
            set { content = value; }
        }

        public Guid Id
        {
            get { return id; }
            set { id = value; }
        }

        public bool IsExpanded
        {
            get { return isExpanded; }
            set { isExpanded = value; }
        }
    }

    /// <summary>
    /// Acts both as the result store and as the reporter; StatusContent returns this instance, not
    /// a copy.
    /// </summary>
    internal class TiefeSeitenanzeige : Dictionary<string, List<IRow>>, IStatusReporter
    {
        public Dictionary<string, List<IRow>> StatusContent
        {
            get
            {

                // Clears first so every read reflects only the currently enabled pages and the
                // model's current values.
                this.Clear();
                foreach (var item in WorkflowSetting.Instance.PageItemList.Values)
                {
                    // Disabled pages get no entry at all, even when a builder exists for them.
                    if (!item.IsPageEnabled)
                        continue;

                    List<IRow> rowList = GetRowListForClassname(item.ClassName);
                    // A null list means no entry for this class name; unknown names, and cases
                    // whose condition fails or that add their own entries, end up here.
                    if (rowList != null)
                    {
                        // The page caption becomes the first row, with an empty value, followed by
                        // the builder's rows; Dictionary.Add throws if the class name is already a
                        // key.
                        var content = new List<IRow> {new Row(item.CaptionName, string.Empty)};
                        content.AddRange(rowList);
                        Add(item.ClassName, content);
                    }
                }
                return this;
            }
        }

        /// <summary>
        /// Maps a page class name to its row builder, returning null for unknown names and for the
        /// cases that break out of the switch.
        /// </summary>
        private List<IRow> GetRowListForClassname(string anClassName)
        {
            switch (anClassName)
            {
                    #region Tag Projektdaten

                case "ProjectView":
                    return GetRowListForProjectdaten();

                #endregion

                    #region Verbrauch (Tag Stromverbrauch)

                case "EnergyConsumptionView":
                    return GetRowListForVerbrauch();

                #endregion

                    #region Generator

                case "GeneratorView":
                    return GetRowListForZusatzgenerator();

                #endregion

                    #region Batteriesystem

                case "BatterySystemView":
                    return GetRowListForBatteriesystem();

                #endregion

                    #region Clusterkonfiguration

                case "ClusterConfigurationView":
                    {
                        return GetRowListForClusterkonfiguration();
                    }

                #endregion

                    #region PV-Anlage

                // Instead of returning rows, adds two entries under the keys PVModuleView and
                // Visual3DView3, each headed by its own caption row, then breaks so the method
                // returns null and no Visual3DView entry is made. Nothing is added when
                // Visual3DController.EmptyProjectAnd3D is true.
                case "Visual3DView":
                    {
                        if (!Visual3DController.EmptyProjectAnd3D)
                        {
                            List<IRow> tn = new List<IRow>();
                            tn.Add(new Row(Resources.RS_3D_Planung, string.Empty));
                            tn.AddRange(GetRowListForPVAnlage());
                            Add("PVModuleView", tn);

                            tn = new List<IRow>();
                            tn.Add(new Row(Resources.RS_Verschaltung, string.Empty));
                            tn.AddRange(GetRowListForVerschaltung());
                            Add("Visual3DView3", tn);
                        }
                        break;
                    }

                    #endregion

                    #region Verschaltung

                case "InverterConnectionView":
                    {
                        return GetRowListForVerschaltung();
                    }

                #endregion

                    #region DC-Verkabelung

                // The DC cabling page shows the same module field rows as the PV system.
                case "DCCableConnectionView":
                    {
                        return GetRowListForPVAnlage();
                    }

                #endregion

                    #region Wirtschaftlichkeit

                case "EconomicalEfficiencyView":
                    {

                        return GetRowListForWirtschaftlichkeit();
                    }

                // The EconomyView page lists investment costs and tariffs, while
                // EconomicalEfficiencyView lists location, grid and project type.
                case "EconomyView":
                    {
                        return GetRowListForInvestition();
                    }

                #endregion

                    #region AC-Verkabelung

                case "EnergyProductionView":
                    {
                        // The AC loss summary is shown only when EmptyProjectAnd3D is false;
                        // otherwise the break leads to null and the page gets no entry.
                        if (!Visual3DController.EmptyProjectAnd3D)
                        {
                            return GetRowListForACVerkabelung();
                        }
                        break;
                    }

                #endregion

                default:
                    return null;
            }

            return null;
        }

        /// <summary>
        /// One row with the total AC loss caption and two loss texts joined by "; ", computed by a
        /// KabelController over the cable list that KabelToCalculateFactory builds.
        /// </summary>
        private List<IRow> GetRowListForACVerkabelung()
        {
            var consumerList = KabelToCalculateFactory.Create();

            KabelController kCont = new KabelController(consumerList);
            List<IRow> list = new List<IRow>();
            list.Add(new Row(ModelClass.Instance.ACNetz.Gesamtverlust.ShortCaption, kCont.GesamtVerlustProText + "; " + kCont.GesamtVerlustLeistungText));

            return list;
        }

        /// <summary>
        /// One Group per connection, titled with the names of its connected module areas and
        /// identified by the first area's ModulfeldId, so each connection needs at least one module
        /// area; only the first group starts expanded.
        /// </summary>
        private List<IRow> GetRowListForVerschaltung()
        {
            var inverter2Pv = ModelClass.Instance.InverterData.Verschaltungen;
            List<IRow> list = new List<IRow>();

            for (int i = 0; i < inverter2Pv.Count; i++)
            {
                PvSystem pvSystem = inverter2Pv[i];
                var moduleAreas = new ModuleAreaList(pvSystem.ConnectedModulAreaIDs);
                var group = new Group(moduleAreas.Bezeichnung, string.Empty, i == 0,moduleAreas[0].ModulfeldId);

                for (int j = 0; j < pvSystem.Count; j++)
                {
                    WrObj wrObj = pvSystem[j];

                    // Inverters are numbered from 1 and show their multiplicity, e.g. j = 0 with
                    // Haeufigkeit 2 gives the label followed by " 1: 2x".
                    string s1 = string.Format("{0} {1}: {2}x", Resources.RS_Wechselr, j + 1, wrObj.Haeufigkeit);
                    string s2 = wrObj.Inverter.Name;
                    group.Content.Add(new Row(s1,s2));


                    // Each inverter adds three rows to the group: name, manufacturer and MPP
                    // connection text.
                    string firma = wrObj.Inverter.Company;
                    group.Content.Add(new Row(Resources.RS_Hersteller, firma));

                    string verschaltung = wrObj.MppText;
                    group.Content.Add(new Row(Resources.RS_Verschaltung, verschaltung));
                }

                list.Add(group);
            }

            return list;
        }

        /// <summary>
        /// PV system rows followed by one row with two empty texts.
        /// </summary>
        private List<IRow> GetRowListForConvertToPv()
        {
            List<IRow> list = new List<IRow>();
            list.AddRange(GetRowListForPVAnlage());
            list.Add(new Row("", ""));

            return list;
        }

        /// <summary>
        /// One group per module field with module, manufacturer, module count, generator power,
        /// orientation, tilt and mounting rows; the first field's group is expanded, and each Id is
        /// the field's ModulfeldId.
        /// </summary>
        private List<IRow> GetRowListForPVAnlage()
        {
            var modulfelder = ModelClass.Instance.PVModule.Modulfelder;
            List<IRow> list = new List<IRow>();

            for (int i = 0; i < modulfelder.Count; i++)
            {
                var group = new Group(modulfelder[i].ModulflaechenName, string.Empty, i == 0, modulfelder[i].ModulfeldId);
                group.Content.Add(new Row(Resources.RS_Moduldaten, modulfelder[i].Modul.Name));
                group.Content.Add(new Row(Resources.RS_Hersteller, modulfelder[i].Modul.Company.ToString()));
                group.Content.Add(new Row(modulfelder[i].ModulanzahlDirekteEingabe.ShortCaption, modulfelder[i].UsedModulAnzahl.ToString()));
                group.Content.Add(new Row(Resources.RS_PVGeneratorleistung, modulfelder[i].GeneratorleistungText));
                group.Content.Add(new Row(modulfelder[i].ModulausrichtungDirekteEingabe.ShortCaption, modulfelder[i].UsedModulausrichtungAndUnit));
                group.Content.Add(new Row(modulfelder[i].ModulneigungDirekteEingabe.ShortCaption, modulfelder[i].UsedModulneigungAndUnit));


                group.Content.Add(new Row(modulfelder[i].EinbausituationDirekteEingabe.ShortCaption, modulfelder[i].GetEinbausituation()));
                list.Add(group);
            }

            return list;
        }

        private List<IRow> GetRowListForInvestition()
        {
            List<IRow> list = new List<IRow>();
            EconomyModel economyModel = ModelClass.Instance.EconomyModel;
            EconomyOffGridModel economyOffGridModel = ModelClass.Instance.EconomyOffGridModel;

            // Investment sum rounded to two decimals followed by its unit, e.g. 12345.678 becomes
            // 12345.68 plus the unit text.
            string investition = string.Format("{0} {1}", economyModel.Investitionen.Summe.Round(2), economyModel.InvestitionskostenEinheit);
            if (ModelClass.Instance.SystemData.OffGrid)
            {
                // Off-grid systems replace this with the off-grid total cost converted to an
                // integer, without a unit.
                investition = string.Format("{0}", economyOffGridModel.Gesamtkosten.ToInt());
            }
            list.Add(new Row(Resources.RS_Investitionskosten, investition));

            // Tariff rows appear only when WithPVSOLEconomy is set.
            if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
            {
                int index = 0;
                foreach (ProductionTariffModel tariff in ModelClass.Instance.ProductionTariffList.ProductionTariffModels)
                {
                    // Only the first feed-in tariff row carries the caption, so several tariffs
                    // read as one labelled block.
                    string caption = index == 0 ? Resources.RS_Einspeisetarife : string.Empty;
                    list.Add(new Row(caption, tariff.FullName));
                    index++;
                }

                if (ModelClass.Instance.SystemData.HasConsumption)
                {
                    // The demand tariff is listed only for systems with consumption.
                    list.Add(new Row(Resources.RS_Bezugstarif, ModelClass.Instance.DemandTariffModel.FullName));
                }
            }

            return list;
        }

        private List<IRow> GetRowListForWirtschaftlichkeit()
        {
            MeteoModel meteoModel = ModelClass.Instance.Meteo;
            ACNetzModel acNetzModel = ModelClass.Instance.ACNetz;

            var liste = new List<IRow>
                            {
                                new Row(meteoModel.GetMeteoValueForGui.ShortCaption, meteoModel.MeteoName),
                                new Row(Resources.RS_AC_Netz, acNetzModel.AcGridText)
                            };

            // The curtailment row appears only when the WithEinspeiseAbregelung feature setting is
            // on.
            if (ProgramConfiguration.FeatureSettings.Inst.WithEinspeiseAbregelung)
            {
                liste.Add(new Row(Resources.RS_EinspeiseAbregelung, acNetzModel.TextAbregelung()));
            }
            // The project type name is read from a new SystemAndEconomySelect instance.
            liste.Add(new Row(Resources.RS_Anlagenart, new SystemAndEconomySelect().SelectedProjectType.DisplayName));
            return liste;
        }

        private List<IRow> GetRowListForBatteriesystem()
        {
            BatterySystemModel batterySystemModel = ModelClass.Instance.BatterySystem;
            // Third caption combines count and label, e.g. 4 batteries give "4 x " followed by the
            // battery label, with the battery type name as value.
            var list = new List<IRow>
                           {
                               new Row(batterySystemModel.SystemName.ShortCaption, batterySystemModel.SystemName.Value),
                               new Row(batterySystemModel.NominalPower.ShortCaption, batterySystemModel.NominalPower.ValueAndUnit),
                               new Row(batterySystemModel.NumberOfBatteries + " x " + Resources.RS_Batterie, batterySystemModel.BatteryType.Name),
                               new Row(Resources.RS_Batteriekapazitaet, batterySystemModel.C10)
                           };

            return list;
        }

        private List<IRow> GetRowListForProjectdaten()
        {
            var projektdatenModel = ModelClass.Instance.ProjectData;
            var list = new List<IRow>
                           {
                               new Row(projektdatenModel.Projekttitel.ShortCaption, projektdatenModel.Projekttitel.Value),
                               new Row(projektdatenModel.Projektnummer.ShortCaption, projektdatenModel.Projektnummer.Value),
                               new Row(projektdatenModel.Bearbeiterin.ShortCaption, projektdatenModel.Bearbeiterin.Value),
                               new Row(projektdatenModel.InbetriebnahmeDatum.ShortCaption, projektdatenModel.InbetriebnahmeDatum.Value.ToShortDateString()),
                               new Row(projektdatenModel.AnlagenStandort.City.ShortCaption, projektdatenModel.AnlagenStandort.City.Value)

                           };
            return list;
        }

        private List<IRow> GetRowListForVerbrauch()
        {
            VerbrauchModel verbrauchData = ModelClass.Instance.VerbrauchData;

            var list = new List<IRow>
                           {
                               new Row(Resources.RS_Gesamtverbrauch,verbrauchData.Verbrauch.JahreswertGui),
                               new Row(Resources.RS_Spitzenlast,verbrauchData.VerbrauchsleistungMaxText)
                           };
            return list;
        }

        private List<IRow> GetRowListForZusatzgenerator()
        {
            ZusatzgeneratorModel zusatzgeneratorData = ModelClass.Instance.ZusatzgeneratorData;
            var list = new List<IRow>
                           {
                               new Row(Resources.RS_Dauerleistung, zusatzgeneratorData.Dauerleistung_GesamtPhasen + " kVA")
                           };
            return list;
        }

        private List<IRow> GetRowListForClusterkonfiguration()
        {
            ClusterkonfigurationModel clusterkonfiguration = ModelClass.Instance.Clusterkonfiguration;
            // Two total rows come first, power with " W" and battery energy rounded to whole kWh,
            // followed by one group per cluster.
            var list = new List<IRow> 
            { 
            new Row(Resources.RS_Gesamtleistung,clusterkonfiguration.GesamtLeistungEineNachkommastelle + " W"),
            new Row(Resources.RS_Gesamtbatterieenergie,clusterkonfiguration.GesamtBatterieenergieKwh.Round(0) + " kWh")
            };

            // Clusters.Count() is evaluated on every pass; each cluster becomes an expanded group
            // whose id is new Guid() rather than a module field id.
            for (int i = 0; i < clusterkonfiguration.Clusters.Count(); i++)
            {
                var cluster = clusterkonfiguration.Clusters[i];
                var clusterGroup = new Group(cluster.ClusterName, string.Empty, true, new Guid());

                clusterGroup.Content.Add(new Row(Resources.RS_Wechselrichter, string.Format("{0} x {1}", cluster.AnzahlWR.Value, cluster.BattWechselrichter.Parameter.Name)));
                clusterGroup.Content.Add(new Row(Resources.RS_Batterie, string.Format("{0} x {1}", cluster.AnzahlBatt.Value, cluster.Batterie.BatterieDBParameter.Name)));
                // Cluster power is read through the indexed list instead of the local variable;
                // both refer to the same element.
                clusterGroup.Content.Add(new Row(Resources.RS_Leistung, clusterkonfiguration.Clusters[i].GetClusterleistung + " W"));
                clusterGroup.Content.Add(new Row(Resources.RS_Batterieenergie, cluster.BattKapKWh.Round(0) + " kWh"));

                list.Add(clusterGroup);

            }
            return list;
        }

    }
}
