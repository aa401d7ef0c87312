/*
 * Exercises TariffService on the shared database. The constructor makes sure a Canada country row
 * exists; the test then creates a production tariff, reads it back by country and copies it.
 * Service() builds a new TariffService and resolves its context anew on each call, so each step
 * reads what the previous one saved rather than state held in one service.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>Production tariffs added, listed and copied through the TariffService.</summary>
    [Collection("database")]
    public class TariffServiceTests
    {
        private static readonly Guid Canada = new Guid(DefaultTariffs.CANADA);

        public TariffServiceTests(ProductDatabase database)
        {
            // xUnit runs this constructor before every test and the database is shared, so the
            // country is added only if no row with that ID exists yet.
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                if (!context.CountrySet.Any(c => c.ID == Canada))
                {
                    var country = Country.CreateCountry(Canada, DateTime.Now);
                    country.Name = "Canada";
                    country.IsoCode = DefaultTariffs.CANADA_ISO;
                    context.CountrySet.AddObject(country);
                    context.SaveChanges();
                }
            }
        }

        private static TariffService Service()
        {
            return new TariffService(IoCFactory.Resolve<IMainModuleContext>())
            {
                IsDemandTarif = false,
                TranslatedCountries = new Dictionary<Guid, string> { { Canada, "Canada" } },
            };
        }

        [Fact]
        public void NewProductionTariffIsSavedListedAndCopied()
        {
            var created = (ProductionTariffViewModel)Service().GetNewViewModel();
            created.Name = "Feed-in 2016";
            // Relies on the new view model already having a first feed-in range value.
            created.FeedInTariff.RangeValues[0].Value = 0.2;
            Service().SaveViewModel(created);

            var listed = Service().GetAll(Canada, false, true, false).Cast<ProductionTariffViewModel>().Single(t => t.ID == created.ID);
            Assert.Equal("Feed-in 2016", listed.Name);
            Assert.Equal("CA", listed.CountryIso);
            Assert.Equal(0.2, listed.FeedInTariff.RangeValues.Single().Value);
            // The consumption side was never filled, so it comes back with no range values.
            Assert.Empty(listed.ConsumptionTariff.RangeValues);

            var service = Service();
            var copy = service.CopyViewModel(listed);
            // The copy is given a new ID so that it is saved as a second tariff.
            copy.ID = Guid.NewGuid();
            copy.Name = "Feed-in 2016 (copy)";
            service.SaveViewModel(copy);

            var names = Service().GetAll().Where(t => t.ID == created.ID || t.ID == copy.ID).Select(t => ((ProductionTariffViewModel)t).Name);
            Assert.Equal(new[] { "Feed-in 2016", "Feed-in 2016 (copy)" }, names.OrderBy(n => n));
        }
    }
}
