/*
 * Fills an EconomyModel with inputs, nested investment, loan and depreciation values, and results.
 * It saves the model with EconomyPersistierung to a temp XML file, loads it into a fresh model and
 * compares each value set. Before Save, EconomyModel and ProjectDir must be set. Load fills the
 * model it was given and returns the file object that carries the project folder.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using QuareTix.PV.Calculation;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>The economy file of a project written and read back (EconomyPersistierung).</summary>
    public class EconomyPersistenceTests
    {
        [Fact]
        public void EconomyFileRoundTripsInputsAndResults()
        {
            // A random name in the temp folder, deleted in finally even when an assert fails.
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
            try
            {
                var model = new EconomyModel
                {
                    PVLeistung = 9.5,
                    Kapitalzins = 0.025,
                    Betrachtungszeitraum = 25,
                    DatumDerInbetriebnahme = 42736,
                    MonatlicheEinsparungen = new List<double> { 10.5, 20.25 },
                };
                // A new model already holds a first position and a first loan, so these are set by
                // index without adding.
                model.Investitionen.Positionen[0].Betrag = 1234.5;
                model.Kredite[0].Kreditname = "KfW";
                model.Kredite[0].Kreditzins = 0.031;
                model.Steuern.Steuernberuecksichtigen = true;
                model.Abschreibung.Abschreibungsrate = 0.05;
                model.Results.Kapitalwert = 4321.5;
                model.Results.CashFlow.PeriodenErgebnisse = new List<PeriodResults>
                {
                    new PeriodResults { Periode = 1, KumulierterCashFlow = -900 },
                    new PeriodResults { Periode = 2, KumulierterCashFlow = -150.75 },
                };

                // ProjectDir is saved along with the model and comes back under Configuration on
                // load.
                new EconomyPersistierung { EconomyModel = model, ProjectDir = "/projects/a" }.Save(file);
                Assert.Equal("PVEconomyExtended", XDocument.Load(file).Root.Name.LocalName);

                var loaded = new EconomyModel();
                // Load writes into the model it is given and returns the file's content.
                var file2 = new EconomyPersistierung { EconomyModel = loaded }.Load(file);

                Assert.Equal("/projects/a", file2.Configuration.ProjectDir);
                Assert.Equal(9.5, loaded.PVLeistung);
                Assert.Equal(0.025, loaded.Kapitalzins);
                Assert.Equal(25, loaded.Betrachtungszeitraum);
                Assert.Equal(42736, loaded.DatumDerInbetriebnahme);
                // The list comes back in order, with both values.
                Assert.Equal(new List<double> { 10.5, 20.25 }, loaded.MonatlicheEinsparungen);
                Assert.Equal(1234.5, loaded.Investitionen.Positionen[0].Betrag);
                Assert.Equal("KfW", loaded.Kredite[0].Kreditname);
                Assert.Equal(0.031, loaded.Kredite[0].Kreditzins);
                Assert.Equal(0.05, loaded.Abschreibung.Abschreibungsrate);
                Assert.Equal(4321.5, loaded.Results.Kapitalwert);
                Assert.Equal(2, loaded.Results.CashFlow.PeriodenErgebnisse.Count);
                // Checking the second period, not just the count, shows that each period is read
                // into its own entry.
                Assert.Equal(-150.75, loaded.Results.CashFlow.PeriodenErgebnisse[1].KumulierterCashFlow);
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
