/*
 * Opens the Database menu's edit windows through PVDBViewLoader on a new pair of SQL Server
 * Compact files and plays the user in them from a WinForms timer. The loader call runs the
 * window's message loop, so the timer's ticks fire inside it and the call returns once the timer
 * has closed the window. Each test gets its own temp folder and points the static IoCFactory at
 * it; the tests share the "product database" collection with the other database tests, so xUnit
 * runs them one at a time.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Database.Tests
{
    /// <summary>
    /// Input in the Database menu's edit windows as PVDBViewLoader opens them on a new product database: the generator
    /// editor (FormProductEdit) and the feed-in tariff window (FormProductionTariff, from the tariff list).
    /// </summary>
    [Collection("product database")]
    public sealed class EditWindowInputTests : IDisposable
    {
        /// <summary>
        /// A new folder name per test instance, so no test sees another test's database files.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvmaindb-" + Guid.NewGuid().ToString("N"));

        public EditWindowInputTests()
        {
            Directory.CreateDirectory(folder);
            // Gives the shared GuiConfig the PV colour set before any window of the tests is
            // created.
            QuareTix.Common.Forms.GuiConfig.Instance.ProgrammColors = ColorsPV.Instance;
            System.Data.SqlServerCe.SqlCeProviderFactory.Register();
            // Both files are created empty; only QuareTix.PV.sdf is given its tables, by
            // EmptyDatabase.CreateTables below, once IoCFactory can resolve a context for it.
            foreach (var file in new[] { "QuareTix.PV.sdf", "Consumption.sdf" })
            {
                using (var engine = new System.Data.SqlServerCe.SqlCeEngine("Data Source=" + Path.Combine(folder, file)))
                {
                    engine.CreateDatabase();
                }
            }
            // IoCFactory is static, so this replaces whatever the previous test configured;
            // ExeName is the name of the assembly that holds Favorites.
            IoCFactory.Initzialize(new IoCFactoryConfiguration
            {
                SdfFilePath = Path.Combine(folder, "QuareTix.PV.sdf"),
                ConsumptionSdfFilePath = Path.Combine(folder, "Consumption.sdf"),
                ExeName = typeof(Favorites).Assembly.GetName().Name,
            });
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                EmptyDatabase.CreateTables(context);
            }
        }

        public void Dispose()
        {
            // Deletion is best effort: an IOException, such as a database file still held open,
            // leaves the folder behind instead of failing the test.
            try
            {
                Directory.Delete(folder, true);
            }
            catch (IOException)
            {
            }
        }

        /// <summary>
        /// A list view for DbListableItemPresenter that keeps only the view model the presenter
        /// assigns, so the test can run its commands without a list window.
        /// </summary>
        private sealed class TariffList : IDbEditView<ListableItemViewModel>
        {
            public ListableItemViewModel ViewModel { get; set; }
            public void Initialize() { }
        }

        /// <summary>Plays the user in the window of type TWindow, then closes what is open.</summary>
        private static Timer PlayUser<TWindow>(Action<Form> use)
        {
            var timer = new Timer { Interval = 100 };
            // Every open form is closed on the first tick that sees it, message boxes included,
            // right after any TWindow has been handed to use; use must therefore do all its work
            // in that one call.
            timer.Tick += (sender, e) =>
            {
                // OpenForms is copied first because closing a form removes it from the collection
                // while the loop runs.
                foreach (var form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (form is TWindow)
                    {
                        use(form);
                    }
                    form.Close();
                }
            };
            timer.Start();
            // The caller disposes the timer with using, which stops it once the loader call has
            // returned.
            return timer;
        }

        /// <summary>A number emptied in the generator editor keeps the editor on its section when another one is clicked in the tree.</summary>
        [Fact]
        public void ProductEditorStaysOnItsSectionWhileANumberIsEmpty()
        {
            // NewProduct with Guid.Empty as company stores a new generator; its rated power is
            // then set through a separate context, so the editor opens on a stored value rather
            // than an empty one.
            var id = new ProductRepository3<Products_Generator>(new Favorites(), null, DBProductTypeInfo.GeneratorId, null).NewProduct(Guid.Empty).ID;
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                context.Products.OfType<Products_Generator>().Single(p => p.ID == id).AC_RatedPower = 4.5;
                context.SaveChanges();
            }
            var shown = new List<bool>();
            using (PlayUser<GUI.FormProductEdit>(form =>
            {
                var tree = (UltraTree)form.Controls.Find("ultraTree1", true)[0];
                // The first nullable numeric editor is the one cleared; a null value there is what
                // should keep the editor from leaving its section.
                var editor = QuareTix.Common.Forms.GuiConfig.GetAllControlsFromType(form, typeof(UltraNumericEditor)).OfType<UltraNumericEditor>().First(e => e.Nullable);
                editor.Value = null;
                // Selecting the last child of the first root node is the click on another section;
                // the editor is expected to refuse it, so the first root node must still be
                // selected.
                tree.Nodes[0].Nodes.Cast<UltraTreeNode>().Last().Selected = true;
                shown.Add(tree.Nodes[0].Selected);
            }))
            {
                new PVDBViewLoader().LoadGeneratorEditView(false, id);
            }

            // One entry shows the window was played exactly once; true shows the selection stayed
            // on the first section.
            Assert.Equal(new[] { true }, shown);
        }

        /// <summary>Pressing add twice on a tariff's empty consumption table gives one new row, the second press going back to it.</summary>
        [Fact]
        public void FeedInTariffAddPressedTwiceGivesOneBlankRow()
        {
            // Canada's tariff country is stored with a matching line in the country code file,
            // which is written to the folder that ConfigInfo.ConfigDir now points at.
            var canada = new Guid(DefaultTariffs.CANADA);
            ConfigInfo.ConfigDir = folder;
            File.WriteAllText(Path.Combine(folder, Properties.Resources.RS_CountrycodesDeu), "CAN Canada\n");
            // Stays -1 if the tariff window never opened, so the final assert fails in that case
            // too.
            int rows = -1;
            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                var country = Country.CreateCountry(canada, DateTime.Now);
                country.Name = "Canada";
                context.CountrySet.AddObject(country);
                context.SaveChanges();
                var service = new TariffService(context) { IsDemandTarif = false, TranslatedCountries = new Dictionary<Guid, string> { { canada, "Canada" } } };
                var tariffs = new TariffList();
                // Initialize gives tariffs its view model, whose NewItem command opens
                // FormProductionTariff on a new tariff.
                new DbListableItemPresenter<ProductionTariffViewModel>(tariffs, new PVDBViewLoader(), service, new DbListableItemPresenterConfiguration(), Guid.Empty).Initialize();
                using (PlayUser<GUI.FormProductionTariff>(window =>
                {
                    var add = (Button)window.Controls.Find("buttonAddConsumption", true)[0];
                    // The consumption table starts empty: the first press adds a blank row, and
                    // the second is expected to go back to that row instead of adding another,
                    // leaving a count of 1.
                    add.PerformClick();
                    add.PerformClick();
                    rows = ((DataGridView)window.Controls.Find("dataGridViewConsumption", true)[0]).Rows.Count;
                }))
                {
                    tariffs.ViewModel.NewItem.Execute(null);
                }
            }

            Assert.Equal(1, rows);
        }
    }
}
