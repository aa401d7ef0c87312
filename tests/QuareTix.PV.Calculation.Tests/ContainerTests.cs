/*
 * Resolves repositories from the IoC container on the shared database fixture. It checks that an
 * added state is stored after commit, and that company and utility lookups read from the same
 * data.
 */
using System;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>The repositories that the program resolves from the IoC container.</summary>
    [Collection("database")]
    public class ContainerTests
    {
        /// <summary>
        /// Takes the collection's fixture so the database is set up before the test runs; the body
        /// needs nothing from it.
        /// </summary>
        public ContainerTests(ProductDatabase database)
        {
        }

        [Fact]
        public void StateRepositoryFromTheContainerStoresAndListsStates()
        {
            var repository = IoCFactory.Resolve<IRepository<State>>();
            repository.Add(State.CreateState(Guid.NewGuid(), Guid.NewGuid(), "Ontario", DateTime.Now, DateTime.Now));
            // Commit writes through the repository's store context, so a newly resolved repository
            // then sees the state.
            repository.StoreContext.Commit();

            Assert.Contains("Ontario", IoCFactory.Resolve<IRepository<State>>().GetAll().Select(s => s.Name));
            // Single requires exactly one company with this name in the fixture's data.
            Assert.NotNull(IoCFactory.Resolve<IRepository<Company>>().GetAll().Single(c => c.Name == "Manufacturer"));
            Assert.Empty(IoCFactory.Resolve<IRepository<UtilityCompany>>().GetFilteredElements(u => u.Name == "none"));
        }
    }
}
