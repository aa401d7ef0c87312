/*
 * Fixed five-step chain for producing a WBV file, in which WBVFileContentCreator sets FileName
 * before FileWriter runs.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class WbvPipeline : Pipeline<ClimateData>
    {
        public WbvPipeline()
        {
            Register(new ClimaDataCompleter())
                .Register(new MeteonormCaller())
                .Register(new ClimateDataMover())
                .Register(new WBVFileContentCreator())
                .Register(new FileWriter());
        }      
    }
}
