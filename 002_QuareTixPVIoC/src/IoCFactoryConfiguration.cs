/*
 * Holds the settings IoCFactory reads while registering components.
 */
namespace QuareTix.PV.IoC
{
    public class IoCFactoryConfiguration
    {
        public string ConnectionStringProductDb;

        public string SdfFilePath
        { get; set; }

        public string ConsumptionSdfFilePath
        { get; set; }

        public string ExeName
        { get; set; }

        public string ConnectionStringConsumptionDb
        { get; set; }

        /// <summary>
        /// Starting empty makes IoCFactory build the product connection from SdfFilePath.
        /// </summary>
        public IoCFactoryConfiguration()
        { ConnectionStringProductDb = string.Empty; }
    }
}
