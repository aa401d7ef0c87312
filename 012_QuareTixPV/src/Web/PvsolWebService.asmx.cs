/*
 * Exposes one SOAP method that runs a plant calculation for each request. The method turns the
 * request into a CalculationInput, adds server paths and fixed values, and hands it with a logger
 * to WebPvsolCalculationController. After CalculatePlant returns, the yield and CO2 figures are
 * copied into a new reply.
 */
using System;
using System.IO;
using System.Web;
using System.Web.Services;
using QuareTix.Common.Logger;
using QuareTix.PV.Extension.WebService;

namespace QuareTix.PV.Web
{
    [WebService(Namespace = "http://www.solar-vendor.example")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.ComponentModel.ToolboxItem(false)]
    public class PvsolWebService : WebService
    {
        public PvsolWebService()
        {
            // Configures logging before CalculatePvSystem asks for a logger.
            AlsavexLoggingConfiguration.Configure();
        }

        [WebMethod]
        public PvsolWsOutput CalculatePvSystem(PvsolWsInput pvsolWsInput)
        {
            IAlsavexLogger alsavexLogger = AlsavexLoggingConfiguration.GetLogger<PvsolWebService>();

            // Maps the app-relative folder to a physical path. Both DatabaseDir and the XML input
            // file are built from it.
            string databaseDir = Server.MapPath(@"~/DataBaseDir");
            string xmlFile = Path.Combine(databaseDir, @"PlantPvDev.Cs.xml");
            Console.WriteLine("Server.MapPath(~): " + xmlFile);

            var pvsolOutput = new PvsolWsOutput();


            // PvAreaOutput goes into PvModuleEfficiency. The database module values and the 0.1 to
            // 15.0 efficiency bounds are constants here, and MeteoInfoFile is passed as an
            // unmapped ~ path.
            WebPvsolCalculationController webPvsolCalculationController = new WebPvsolCalculationController(
                new CalculationInput()
                {
                    MeteoLocationName = pvsolWsInput.Meteo,
                    PvModuleArea = pvsolWsInput.NumberOfPvModules,
                    PvModuleEfficiency = pvsolWsInput.PvAreaOutput,
                    PvModulesInclination = pvsolWsInput.PvModulesInclination,
                    PvModulesAzimut = pvsolWsInput.PvModulesAzimut,
                    TempDir = Path.GetTempPath(),
                    XmlInputFile = xmlFile,
                    MeteoInfoFile = @"~/Tools/MeteoInfo.txt",
                    PvModuleAreaDb = 0.825608,
                    PvModuleEfficiencyDb = 0.1,
                    DatabaseDir = databaseDir,
                    MaxSystemEfficientcy = 15.0,
                    MinSystemEfficientcy = 0.1
                 }, alsavexLogger
           );

            // CalcultionOutput is read from the controller only after this call returns.
            webPvsolCalculationController.CalculatePlant();
          
            pvsolOutput.AnualYield = webPvsolCalculationController.CalcultionOutput.AnualYield;
            pvsolOutput.Co2Savings = webPvsolCalculationController.CalcultionOutput.Co2Savings;

            return pvsolOutput;
        }
    }
}
