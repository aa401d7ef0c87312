using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>Pages loaded again and lists filled anew: the additional generator page, the cluster list and the cluster panel.</summary>
    [Collection("program")]
    public class PageReloadAndListTests
    {
        /// <summary>The page loaded a second time, as the workflow does on each visit, shows the current of the generator chosen since.</summary>
        [Fact]
        public void GeneratorPageLoadedAgainShowsTheNewGeneratorCurrent()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.ZusatzgeneratorData.Parameter = new GeneratorDb2Calc { Name = "Test generator", AC_RatedPower = 5, AC_RatedVoltage = 230, NumberOfPhases = 1 };
            var page = new QuareTix.PV.Main.GUI.ucZusatzgenerator("Generator") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();
                // Each load stops at the start settings' hidden binding names (README, What stays out).
                Record.Exception(() => page.LoadPage());
                m.ZusatzgeneratorData.Parameter = new GeneratorDb2Calc { Name = "Larger generator", AC_RatedPower = 10, AC_RatedVoltage = 230, NumberOfPhases = 1 };

                Record.Exception(() => page.LoadPage());

                Assert.Equal(43.5, page.Controls.Find("neSollstromGeneratorAuswahl", true).Cast<Infragistics.Win.UltraWinEditors.UltraNumericEditor>().Single().Value);
            }
        }

        /// <summary>On the third page of 25 configurations, a new list of 5 (another choice in the dialog's step) is shown from its start.</summary>
        [Fact]
        public void ShorterListAfterALaterPageIsShown()
        {
            ProgramEnvironment.Model();
            var inverter = new BatterieInvDb2Calc { Name = "Test battery inverter" };
            var list = new QuareTix.PV.Main.GUI.ucClusterList { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(800, 600) })
            {
                form.Controls.Add(list);
                form.Show();
                list.ClusterList = Enumerable.Range(0, 25).Select(i => new List<Cluster.Cluster> { new Cluster.Cluster(1, inverter, 1, 1, null, 1, 1) }).ToList();
                var next = (Button)list.Controls.Find("lAheadSmaller", true).Single();
                next.PerformClick();
                next.PerformClick();

                list.ClusterList = Enumerable.Range(0, 5).Select(i => new List<Cluster.Cluster> { new Cluster.Cluster(1, inverter, 1, 1, null, 1, 1) }).ToList();

                Assert.Equal(5, list.Controls.Find("PanelClusterSel", true).Length);
            }
        }

        /// <summary>The cluster page's configuration panel is built on a three-phase grid of 100 V, which offers no multi-cluster box.</summary>
        [Fact]
        public void ClusterPanelIsBuiltOnAThreePhaseGridBelow120V()
        {
            ModelClass m = ProgramEnvironment.Model();
            double voltage = m.ACNetz.NetzSpannung.Value;
            Assert.True(m.ACNetz.IsDreiPhasig);
            m.ACNetz.NetzSpannung.Value = 100;
            try
            {
                // As ucClusters builds it when the page loads.
                using (var panel = new QuareTix.PV.Main.GUI.ucClusterkonfiguration(new ClustersPresenter(m.Clusterkonfiguration)))
                {
                    Assert.Empty((IEnumerable<McBox>)panel.Controls.Find("cb_mcBoxSystem", true).Cast<ComboBox>().Single().DataSource);
                }
            }
            finally
            {
                m.ACNetz.NetzSpannung.Value = voltage;
            }
        }
    }
}
