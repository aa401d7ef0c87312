using System;
using System.IO;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using Xunit;

namespace QuareTix.Common.UnitConversion.Tests
{
    public class UnitConvertTests
    {
        public UnitConvertTests()
        {
            // The unit file shipped with the library, copied next to the test assembly.
            UnitConvert.Repository = new UnitConverterRepository(
                Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InitialData", "unit_conversion.xml"));
        }

        [Fact]
        public void ConvertsAValueGivenInAUnitSymbolToSi()
        {
            Assert.Equal(5.4e6, UnitConvert.ToSIvalue(1.5, "kWh"), 6);
        }

        [Fact]
        public void RejectsAUnitSymbolTheFileDoesNotKnow()
        {
            Assert.Throws<ArgumentOutOfRangeException>(() => UnitConvert.ToSIvalue(1.0, "furlong"));
        }

        [Fact]
        public void ConvertsToTheStandardUnitOfACatalogueQuantityInTheCurrentSystem()
        {
            UnitConvert.CurrentSystem = UnitConvert.Repository.GetSystem(UnitSystem.PVSOL.ID);

            Assert.Equal(20.0, UnitConvert.ToUserValue(293.15, Quantity.Temperatur), 6);
            Assert.Equal("°C", Quantity.Temperatur.GetUnitSymbol());
        }
    }
}
