/*
 * Collects the images, tables and plans of a report into a ReportDataObject and hands it to
 * ReportWriter. The constructor picks an off-grid or on-grid results presenter from the system
 * data, and that presenter supplies the economy, simulation and energy-balance parts. Most parts
 * are added only when the report configuration marks their item as shown. Off-grid systems skip
 * the wiring plans and the energy balance. For each module field, CreatePictures adds roof,
 * degradation, photo and horizon images keyed by the field id.
 */
using System;
using System.Drawing;
using System.IO;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Plan;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Results;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.Presentation
{
    public class PresentationPresenter
    {
        /// <summary>
        /// Read from the model on each access, so the current report configuration is used.
        /// </summary>
        private ReportModel Config { get { return ModelClass.Instance.Result.ReportConfig; } }

        private readonly ResultsDataPresenter _resultPresenter;

        public PresentationPresenter()
        {
            _resultPresenter = ModelClass.Instance.SystemData.OffGrid
	                                   ? (ResultsDataPresenter) new ResultsOffGridPresenter()
	                                   : new ResultsOnGridPresenter();
            Config.ConfigureReport();
        }
		
        public void ReportSettings()
        {
			using (var settings = new FormReportSettings())
            {
                settings.ShowDialog();
            }
        }

        /// <summary>
        /// Starts the report.
        /// </summary>
        /// <param name="anHandle">An handle.</param>
        public void StartReport(IntPtr anHandle)
        {
            // Uses the plain report mode.
            StartReport(anHandle, ReportMode.Report);
        }

        /// <summary>
        /// Starts the report.
        /// </summary>
        /// <param name="anHandle">An handle.</param>
        /// <param name="reportMode">The report mode.</param>
        public void StartReport(IntPtr anHandle, ReportMode reportMode)
        {
            // The data is fully built before the writer is created, and collected errors are sent
            // while the writer is still open.
            var data = CreateReportDataObject();
            using (var report = new ReportWriter(anHandle, data))
            {
                report.StartReport(reportMode);

                ErrorController.Instance.CollectErrorsAndSend();
            }
        }

        /// <summary>
        /// Creates the data.
        /// </summary>
        /// <returns></returns>
        private ReportDataObject CreateReportDataObject()
        {
            var data = new ReportDataObject();

            var logoPath = IniObj.Instance.UserData.Bildpfad;
            // The logo flag and bitmap both depend on the file existing; a missing file only
            // leaves the logo hidden.
            data.FirmenlogoVisible = File.Exists(logoPath);
            if (File.Exists(logoPath))
            {
                data.Firmenlogo = new Bitmap(logoPath);
            }
            CreatePictures(data);

            if (ModelClass.Instance.SystemData.WithFinancialAnalysis)
            {
                // The economy diagrams are added to the economy data's own image collection, so
                // MappingOfEconomy must run first.
                data.EconomyData = _resultPresenter.MappingOfEconomy();
                var economyDiagramms = _resultPresenter.CreateDiagramms(Resources.RS_Wirtschaftlichkeit);
                foreach (var diagramm in economyDiagramms)
                {
                    data.EconomyData.Bilder.Add(diagramm.Key, diagramm.Value);
                }
            }
            data.SimulationsBilder = _resultPresenter.CreateDiagramms(Resources.RS_Simulation);
            data.SimulationsErgebnisse = _resultPresenter.CreateGridSimulation();

            // Off-grid reports end here, without a wiring schema, wiring plan or energy balance.
            if (ModelClass.Instance.SystemData.OffGrid)
            {
                return data; 
            }

            var planPresenter = new PlanPresenter { PlanAusfuehrung = PlanArt.Schema };
            planPresenter.PaintElements(1890f);
            // If the schema comes out taller than 2000, it is repainted in the reduced form with
            // the same argument.
            if (planPresenter.HeightBitmap > 2000f)
            {
                planPresenter.PlanAusfuehrung = PlanArt.ReducedSchema;
                planPresenter.PaintElements(1890f);
            }
            data.Schaltschema = planPresenter.PaintSchaltplan();
            
            if (Config.GetItem(Config.Schaltplan).ShowInReport)
            {
                // The same PlanPresenter is reused; HeightBitmap is set after painting the full
                // plan and before PaintSchaltplan runs.
                planPresenter.PlanAusfuehrung = PlanArt.Schaltplan;
                planPresenter.MitLegende = IniObj.Instance.Schaltplan.MitLegende;
                planPresenter.MitZeichungsrahmen = IniObj.Instance.Schaltplan.MitZeichungsRahmen;
                planPresenter.PaintElements(2645f);
                planPresenter.HeightBitmap = 1890f;
                data.Schaltplan = planPresenter.PaintSchaltplan();
            }

            if (Config.GetItem(Config.Energiebilanz).ShowInReport)
            {
                data.EnergieBilanz = _resultPresenter.CreateGridEnergieBilanz(false);
            }
        
            return data;
        }

        private void CreatePictures(ReportDataObject dataObject)
        {
            // One roof-plan creator and one degradation control are shared by all module fields.
            var tempPath = ConfigInfo.RoofTempPath;
            var roofPlanCreator = new RoofPlan(tempPath);
            var ucDegradation = new ucDegradation();

            foreach (var module in ModelClass.Instance.PVModule.Modulfelder)
            {
                var key = module.ModulfeldId;
				// A roof field gets one roof-plan image, stored under its id, when either the main
				// or the appendix roof-plan item is shown.
				if (Config.GetItem(Config.Dachplan).ShowInReport || Config.GetItem(Config.DachplanImAnhang).ShowInReport)
				{
					if (module.IsRoof)
					{
						dataObject.DachplanBilder.Add(key, roofPlanCreator.DrawRoofPlan(module));
					}
				}

				if (Config.GetItem(Config.Moduldegradation).ShowInReport)
				{
					dataObject.ModuldegradationBilder.Add(key, (Image)ucDegradation.SaveChart(module));
				}

				if (Config.GetItem(Config.Photoplan).ShowInReport)
				{
					var plan = new PhotoPlan(key);
					// Fields without a photo-plan result picture get no entry.
					if (plan.PhotoPlanPictureExists())
					{
						dataObject.PhotoplanBilder.Add(key, new Bitmap(plan.ImgResultPath));
					}
				}

				if (Config.GetItem(Config.Horizont).ShowInReport)
				{
					if (module.Verschattung.IsHorizontVerschattung)
					{
						// The font is disposed after each horizon drawing, so a new one is created
						// for each field.
						using (var horizonFont = new Font(Fonts.DetailGraphicDiagramm, 14f, GraphicsUnit.Point))
						{
							var horizonPresenter = new HorizonPresenter(
								module.Verschattung.HorizonPoints,
								ModelClass.Instance.Meteo.GeometricData) { UsedFont = horizonFont };
							dataObject.Horizontbild.Add(key, horizonPresenter.DrawHorizon(1151, 637));
						}
					}
				}
            }
        }
    }	
}
