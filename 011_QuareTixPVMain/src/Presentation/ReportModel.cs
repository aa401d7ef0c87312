/*
 * Builds a fixed two-level tree of report sections and lets callers show or hide each section
 * based on the current project. The constructor gives every section a constant Guid field and adds
 * the sections in the order they are listed, with some sections nested under a parent's Childs.
 * ConfigureReport reads project state from ModelClass.Instance and sets Visible on each section,
 * finding it by Guid through GetItem. GetItem and GetAnzahlItems walk only the top level and its
 * direct Childs, which is the depth the constructor builds. Titelbild loads the title image from
 * the configured path.
 */
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Drawing;

namespace QuareTix.PV.Main.Presentation
{
    /// <summary>
    /// The list holds the top-level sections in the order they are added in the constructor, and
    /// sub-sections live in each item's Childs.
    /// </summary>
    public class ReportModel : List<ReportConfigItems>
    {
        /// <summary>
        /// One Guid per section, assigned once in the constructor; GetItem and ConfigureReport use
        /// these fields as the only way to find a section, so each value has to stay unique within
        /// the tree.
        /// </summary>
        public readonly System.Guid
          AufbauAnlage,
          Dachplan,
          Horizont,
          Moduldegradation,
          Datenblaetter,
          DatenblattBatterie,
          DatenblattBatterieWr,
          DatenblattInv,
          DatenblattPv,
          DatenblattZusatz,
          Ergebnisse,
          Energiebilanz,
          Titel,
          Uebersicht,
          Wirtschaftlichkeit,
          WirtschaftlichkeitUebersicht,
          Plaene,

          Schaltplan,
          Photoplan,
          DachplanImAnhang,
          UebersichtsBild3D,
          ModulflaechenBild3D,
          Kabelplan,
          Screenshots;

        /// <summary>
        /// Assigns all 24 Guids, then builds 9 top-level sections holding 15 children in total. The
        /// order of the Add calls is the order of the sections in the list.
        /// </summary>
        public ReportModel()
        {
            AufbauAnlage = new System.Guid(

            "36963EA8-A3A5-4494-9626-37F2C4060BCE");
            Dachplan = new System.Guid(

            "6FE254DA-0AA8-406d-987A-DB7CA0F099E6");
            Horizont = new System.Guid(

            "6B32F367-B9CC-4ed6-B6F0-2ADD3E48AAAB");
            Moduldegradation = new System.Guid(
            "F992F2A8-EF6B-4b93-85E5-93DADFD2BE40");
            Datenblaetter = new System.Guid(

            "53604AE6-07B8-4a20-9B0C-0AD8707DC275");
            DatenblattBatterie = new System.Guid(

            "8A39B741-9DB8-47a9-B3BE-AA6A1F99B557");
            DatenblattBatterieWr = new System.Guid(

            "978483D9-1590-4f31-8E6F-7ABA00CE1C53");
            DatenblattInv = new System.Guid(

            "F945F154-42C5-4192-9CF9-81867963EE9D");
            DatenblattPv = new System.Guid(

            "2BDC45F2-2F15-4a43-8A45-AEB6E4BC4AE0");
            DatenblattZusatz = new System.Guid(

            "49E05872-6DF4-4c1f-BC73-62F18124BFC3");
            Ergebnisse = new System.Guid(

            "6FE1CA29-97B5-40ce-800E-19980016BA69");
            Energiebilanz = new System.Guid("00F82B32-6C23-451E-8530-5255DEE94880");
            Titel = new System.Guid(

            "0DD432FC-5831-48aa-83C6-5AEF71F7E9D4");
            Uebersicht = new System.Guid(

            "2DDC1F9C-BB19-41d5-9C83-4097BF13F328");
            Wirtschaftlichkeit = new System.Guid(
            "B60E8FA8-0032-406d-9C08-64E3BD1F9AF7");
            WirtschaftlichkeitUebersicht = new System.Guid(
            "3B983FB3-322D-4A9E-8E74-36C28F8F4C13");
            Plaene = new System.Guid(

            "E437C35E-F044-4a04-910F-0EF16DBFD18A");

            Schaltplan = new System.Guid("AC854A88-EEE4-463D-B5EA-4D9FE45AE7F1");
            Photoplan = new System.Guid("97FE8F19-31A7-49D9-8BB7-0C669B9A835E");
            DachplanImAnhang = new System.Guid("F643BD31-5F72-402C-B55F-DE0C7AC38F03");
            UebersichtsBild3D = new System.Guid("D9A6F685-02F5-46E1-9647-D683CAC69096");
            ModulflaechenBild3D = new System.Guid("03B3A4B9-8103-4B1B-8073-4D9E5E6E38CF");
            Kabelplan = new System.Guid("0261CCF3-E61F-4B8F-B571-324D7205B160");
            Screenshots = new System.Guid("B2D3F384-8191-4EA2-B2D6-E5AEE539F45F");

            // Holds the parents so their Childs can be filled right after each parent is added.
            ReportConfigItems lResu, lAufb, lDa, lPl, lScr;

            // Each label is passed as a lambda that ignores its parameter and reads the resource
            // property, so the text is only read from the resources when the lambda is invoked.
            Add(new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_TitelblattAnzeigen, Titel));

            Add(lResu = new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_UebersichtAnzeigen, Uebersicht));

            lResu.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Übersichtsbild_3D_Planung, UebersichtsBild3D));

            lResu.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Rentabilitaet, WirtschaftlichkeitUebersicht));

            Add(lAufb = new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_AufbauDerAnlage, AufbauAnlage));

            lAufb.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Dachplan, Dachplan));

            lAufb.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Modulflächenbild_3D_Planung, ModulflaechenBild3D));

            lAufb.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Horizont, Horizont));

            lAufb.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.rs_Moduldegradation, Moduldegradation));

            Add(new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Ergebnisse, Ergebnisse));

            Add(new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_EnergieBilanz, Energiebilanz));

            Add(new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Wirtschaftlichkeitsanalyse, Wirtschaftlichkeit));

            Add(lDa = new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblätterAnzeigen, Datenblaetter));

            lDa.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblattPVModulAnzeigen, DatenblattPv));

            lDa.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblattWechselrichterAnzeigen, DatenblattInv));

            lDa.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblattZusatzgen, DatenblattZusatz));

            lDa.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblattBatterieWR, DatenblattBatterieWr));

            lDa.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_DatenblattBatterie, DatenblattBatterie));

            Add(lPl = new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Pläne, Plaene));

            lPl.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_PhotoplanPBAnzeigen, Photoplan));

            // Uses the same resource label as the Dachplan child under AufbauAnlage. Only its own
            // Guid, DachplanImAnhang, sets the two apart for GetItem.
            lPl.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Dachplan, DachplanImAnhang));

            lPl.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Schaltplan, Schaltplan));

            lPl.Childs.Add(
                        new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Kabelplan, Kabelplan));

            Add(lScr = new ReportConfigItems(
                        Resources => Main.Properties.Resources.RS_Screenshots, Screenshots));

            ReportAvailable = true;
        }

        /// <summary>
        /// Each get opens the file again and returns a new Bitmap, which the caller has to dispose.
        /// The Bitmap constructor throws if the path does not name a readable image.
        /// </summary>
        public Bitmap Titelbild
        {
            get { return new Bitmap(ProgramConfiguration.ConfigInfo.ImageTitelbildPath); }
        }

        /// <summary>
        /// GetAnzahlItems
        /// </summary>
        public int GetAnzahlItems
        {
            // Counts each top-level item plus its direct children, with no deeper levels. After
            // construction this gives 9 + (2 + 4 + 5 + 4) = 24.
            get
            {
                int retWert = 0;

                for (int i = 0; i < this.Count; i++)
                {
                    retWert++;
                    retWert += this[i].Childs.Count();
                }

                return retWert;
            }
        }

        public bool ReportAvailable { get; set; }

        /// <summary>
        /// ConfigureReport
        /// </summary>
        public void ConfigureReport()
        {
            var systemtypinfo = ModelClass.Instance.SystemData;
            var pvGeneratorModel = ModelClass.Instance.PVModule;
            var visual3DModel = ModelClass.Instance.Visual3DModel;

            GetItem(Wirtschaftlichkeit   ).Visible        = systemtypinfo.WithFinancialAnalysis;
            GetItem(WirtschaftlichkeitUebersicht).Visible = systemtypinfo.WithFinancialAnalysis;
            GetItem(Horizont             ).Visible        = pvGeneratorModel.AnyAreaWithHorizont;
            GetItem(Uebersicht           ).Visible        = !systemtypinfo.OffGrid;
            // This child needs both a 3D system and an existing project screenshot, while
            // ModulflaechenBild3D below only needs Has3D.
            GetItem(UebersichtsBild3D    ).Visible        = systemtypinfo.Has3D && visual3DModel.ProjScreenShot != null;
            GetItem(ModulflaechenBild3D  ).Visible        = systemtypinfo.Has3D;
            // The battery data sheet is shown for off-grid systems or any system with a battery,
            // but the battery inverter and additional data sheets only for off-grid ones.
            GetItem(DatenblattBatterie   ).Visible        = systemtypinfo.OffGrid || 
                                                            systemtypinfo.HasBatterySytem;
            GetItem(DatenblattBatterieWr ).Visible        = systemtypinfo.OffGrid;
            GetItem(DatenblattZusatz     ).Visible        = systemtypinfo.OffGrid;
            GetItem(Moduldegradation     ).Visible        = systemtypinfo.WithPVSOLEconomy;
            GetItem(Dachplan             ).Visible        = pvGeneratorModel.AnyAreaWithRoof;
            GetItem(Kabelplan            ).Visible        = systemtypinfo.Has3D;
            GetItem(Energiebilanz        ).Visible        = ProgramConfiguration.FeatureSettings.Inst.WithEnergyBalance;
            GetItem(DachplanImAnhang     ).Visible        = pvGeneratorModel.AnyAreaWithRoof;
            GetItem(Photoplan            ).Visible        = pvGeneratorModel.AnyPhotoplan;
            GetItem(Schaltplan           ).Visible        = systemtypinfo.HasPlan;

            // Plaene is derived from its four children, so it must be set after all four are
            // assigned above. Moving it earlier would read stale child values. For example, if
            // only Schaltplan is visible, Plaene stays visible.
            GetItem(Plaene).Visible = GetItem(DachplanImAnhang).Visible ||
                                      GetItem(Photoplan       ).Visible ||
                                      GetItem(Schaltplan      ).Visible ||
                                      GetItem(Kabelplan       ).Visible;

            // A 3D system alone is not enough: the project report screenshot list must also hold
            // at least one entry.
            GetItem(Screenshots          ).Visible        = systemtypinfo.Has3D &&
                                                            visual3DModel.ScreenShotsProjBericht.Count != 0;
        }

        /// <summary>
        /// GetItem
        /// </summary>
        public ReportConfigItems GetItem(System.Guid anId)
        {
            int lf;

            for (lf = 0; lf < this.Count; lf++)
            {
                if (this[lf].Id == anId)
                {
                    return (this[lf]);
                }

                // The loop returns on the first child whose Id matches, so it acts as a
                // first-match lookup among the children.
                foreach (var item in this[lf].Childs.Where(t => t.Id == anId))
                {
                    return item;
                }
            }

            return null;
        }
    }
}
