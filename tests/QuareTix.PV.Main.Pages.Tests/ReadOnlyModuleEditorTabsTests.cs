using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.DB;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>The PV module editor (Database menu, PVDBViewLoader.LoadPVModuleEditView) opened read-only on the program's product database.</summary>
    [Collection("program")]
    public class ReadOnlyModuleEditorTabsTests
    {
        /// <summary>The read-only editor of the shipped default module: its tabs can be changed, its values can't be edited.</summary>
        [Fact]
        public void ReadOnlyModuleEditorKeepsItsTabsUsable()
        {
            ProgramEnvironment.Model();
            bool? tabsEnabled = null, editorEnabled = null;
            using (var timer = new Timer { Interval = 100 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (var form in Application.OpenForms.OfType<GUI.FormProductEdit>().ToList())
                    {
                        var tabs = (Control)form.Controls.Find("ultraTabControl1", true).Single();
                        tabsEnabled = tabs.Enabled;
                        editorEnabled = QuareTix.Common.Forms.GuiConfig.GetAllControlsFromType(tabs, typeof(Infragistics.Win.UltraWinEditors.UltraNumericEditor)).First().Enabled;
                        form.Close();
                    }
                };
                timer.Start();
                new PVDBViewLoader().LoadPVModuleEditView(true, DBQuareTixDefaults.PvModule);
            }

            Assert.True(tabsEnabled);
            Assert.False(editorEnabled);
        }
    }
}
