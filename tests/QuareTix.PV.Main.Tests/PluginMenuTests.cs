using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Units;
using Xunit;

namespace QuareTix.PV.Main.Tests
{
    /// <summary>
    /// The main window's constructor loads the menu extension plug-in (008) found among the extension DLLs and puts
    /// its item after the menu item whose tag the plug-in names. Makes a window: run under xvfb-run -a.
    /// </summary>
    [Collection("ProgramState")]
    public class PluginMenuTests
    {
        [Fact]
        public void ThePluginItemFollowsTheImportItemOfTheFileMenu()
        {
            var dir = AppDomain.CurrentDomain.BaseDirectory;
            var config = new ConfigController();
            config.SetProgramValues();
            config.SetConfigValues();
            config.CreateDirectories();
            UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
            UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;
            System.Data.SqlServerCe.SqlCeProviderFactory.Register();
            DbInitializer.GetInstance().InitializeDB();
            ProgramInfo.ExtensionPaths = new[] { Path.Combine(dir, "plugin", "QuareTix.PV.Extension.DorraVel.dll") };

            using (var form = new FormMain(null))
            {
                var file = form.Controls.OfType<MenuStrip>().Single().Items.OfType<ToolStripMenuItem>()
                    .Single(i => i.Name == "dateiToolStripMenuItem").DropDownItems;
                var import = file.IndexOfKey("importPvsolToolStripMenuItem");

                Assert.Equal("extenderToolStripMenuItem", file[import + 1].Name);
                Assert.Equal("销售机会获取", file[import + 1].Text);
            }
        }
    }
}
