/*
 * Feeds TestIfDb_3_5 an export whose root is NewDataSet and checks that it is flagged as not 3.5,
 * while the returned element still exposes PV_Module/Typ.
 */
using System.Xml.Linq;
using QuareTix.PV.DB;
using Xunit;

namespace QuareTix.PV.DB.Tests
{
    /// <summary>A project's exported product database, tested for its format as Program.ExtractV20DBFile does.</summary>
    public class ProductExportFormatTests
    {
        [Fact]
        public void A_NewDataSet_export_is_read_as_the_older_format()
        {
            bool isDb35;
            var data = new DBEntitySerializer().TestIfDb_3_5(XElement.Parse("<NewDataSet><PV_Module><Typ>M 250</Typ></PV_Module></NewDataSet>"), out isDb35);

            Assert.False(isDb35);
            Assert.Equal("M 250", (string)data.Element("PV_Module").Element("Typ"));
        }
    }
}
