using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class OutputAndUnitTests
    {
        [Fact]
        public void HourlyWhValueIsTheMeanIrradianceBothWays()
        {
            // Unit index 5 is Wh; m = -1 marks an hourly value. 500 W/m² over one hour is 500 Wh/m².
            Assert.Equal("500", mnd_math.UniGX(500f, -1, 5, 0));
            Assert.Equal("500", mnd_math.UniGXInv(500f, -1, 5, 0));
        }
    }
}
