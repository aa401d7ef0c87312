/*
 * Converts values through UnitConvert, backed by the unit file copied next to the test assembly.
 * The tests cover a unit symbol converted to SI, an unknown symbol, and a catalogue quantity
 * converted into the unit of the current system. A last test saves and reloads a unit under a
 * culture whose minus sign differs.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using Xunit;

namespace QuareTix.Common.UnitConversion.Tests
{
    public class UnitConvertTests
    {
        /// <summary>
        /// UnitConvert.Repository is static, so each test instance sets it again and every test
        /// starts from the shipped file.
        /// </summary>
        public UnitConvertTests()
        {
            // The unit file shipped with the library, copied next to the test assembly.
            UnitConvert.Repository = new UnitConverterRepository(
                Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InitialData", "unit_conversion.xml"));
        }

        [Fact]
        public void ConvertsAValueGivenInAUnitSymbolToSi()
        {
            // 1 kWh is 3.6e6 J, so 1.5 kWh is 5.4e6 J, compared to six decimal places.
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

            // 293.15 K minus 273.15 gives 20 °C, the standard temperature unit of the PVSOL
            // system.
            Assert.Equal(20.0, UnitConvert.ToUserValue(293.15, Quantity.Temperatur), 6);
            Assert.Equal("°C", Quantity.Temperatur.GetUnitSymbol());
        }

        [Fact]
        public void UnitsSavedUnderACultureWithAnotherMinusSignReadBack()
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            // Works on a temp copy so that saving never touches the shipped file.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "InitialData", "unit_conversion.xml"), file);
            var culture = (CultureInfo)CultureInfo.InvariantCulture.Clone();
            // U+2212 replaces the ASCII hyphen as the negative sign, so any number written with
            // the current culture would carry it.
            culture.NumberFormat.NegativeSign = "\u2212";
            CultureInfo saved = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = culture;
                var repository = new UnitConverterRepository(file);
                repository.SaveUnit(repository.GetUnit(Unit.ProKelvin.ID));
                // The culture is restored before reading, so reading back -1 shows the save wrote
                // the exponent independently of the culture.
                Thread.CurrentThread.CurrentCulture = saved;

                Assert.Equal(-1, new UnitConverterRepository(file).GetUnit(Unit.ProKelvin.ID).Dimension[Dimension.Temperatur]);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = saved;
                File.Delete(file);
            }
        }
    }
}
