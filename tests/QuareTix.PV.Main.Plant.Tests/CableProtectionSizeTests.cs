using QuareTix.PV.Main.Cable;
using Xunit;

namespace QuareTix.PV.Main.Plant.Tests
{
    /// <summary>
    /// The AC cable's protective devices as the cable page (ucCable) and the on-grid check
    /// propose them: the first standard size that covers 1.1 × the maximum AC current.
    /// </summary>
    public class CableProtectionSizeTests
    {
        [Fact]
        public void BreakerAndResidualCurrentDeviceTakeTheFirstStandardSizeAboveTheMargin()
        {
            var controller = new KabelController(new KabelToCalculate());

            // 14 A · 1.1 = 15.4 A: 16 A, not the next size 20 A.
            Assert.Equal("B16A ", controller.LeitungsSchutzschalter(14, false, false));
            Assert.Equal("16A", controller.FehlerstromSchutzschalter(14));
            // 105 A · 1.1 = 115.5 A: only the top size 125 A covers it.
            Assert.Equal("B125A ", controller.LeitungsSchutzschalter(105, false, false));
            Assert.Equal("125A", controller.FehlerstromSchutzschalter(105));
        }
    }
}
