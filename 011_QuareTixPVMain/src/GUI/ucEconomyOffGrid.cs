/*
 * The off-grid economy page: LoadPage recalculates the shared EconomyOffGridModel, fills a product
 * table and builds one numeric editor per model cost value, followed by the result labels. Price
 * and lifetime edits in the grid, and every editor change, write into the model. Edited rows are
 * then rewritten by presenter.update_Row and the labels are reread from the model. The loading
 * flag suppresses these handlers while the code itself changes values. presenter and table exist
 * only after LoadPage, so it must run before any edit.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.WorkflowManager;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Off-grid economy page (economy type 02): the components with unit price, service life and
    /// cost over the period under review (EconomyOffGridPresenter's table), the period, interest,
    /// price increase, labour, fuel, cable and other costs, and the resulting fuel costs per year,
    /// total investment and specific costs per kWh (EconomyOffGridModel).
    /// </summary>
    public class ucEconomyOffGrid : Page
    {
        // Editable columns of EconomyOffGridPresenter.SetGridFormat: unit price and service life.
        private const int PriceColumn = 3;
        /// <summary>
        /// These indices depend on the value order of the Rows.Add call in LoadPage: 3 is Kosten
        /// and 5 is Lebensdauer.
        /// </summary>
        private const int LifetimeColumn = 5;

        private readonly DataGridView gridProducts;
        private readonly TableLayoutPanel panelInputs;
        private readonly Label labelFuelCosts;
        private readonly Label labelTotalCosts;
        private readonly Label labelSpecificCosts;
        private EconomyOffGridPresenter presenter;
        private DataTable table;
        private bool loading;

        public ucEconomyOffGrid(string caption)
            : base(caption)
        {
            gridProducts = new DataGridView
            {
                Dock = DockStyle.Fill,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            };
            gridProducts.CellValueChanged += GridProducts_CellValueChanged;
            // Typing text that does not convert into a numeric cell is swallowed here instead of
            // raising an exception.
            gridProducts.DataError += (s, e) => e.ThrowException = false;

            // The panel is added after the grid, so it docks to the right first and the grid fills
            // the rest.
            panelInputs = new TableLayoutPanel { Dock = DockStyle.Right, Width = 320, ColumnCount = 2, AutoScroll = true };
            labelFuelCosts = new Label { AutoSize = true };
            labelTotalCosts = new Label { AutoSize = true };
            labelSpecificCosts = new Label { AutoSize = true };

            Controls.Add(gridProducts);
            Controls.Add(panelInputs);
            Size = new Size(900, 500);
        }

        public override void LoadPage()
        {
            loading = true;
            var model = ModelClass.Instance.EconomyOffGridModel;
            presenter = new EconomyOffGridPresenter();
            // The calculation runs before the rows are built, so the lifetime counts and costs
            // reflect the current model.
            new EconomyOffGridController().Calculation(model);

            table = presenter.SetGridFormat();
            // Rows follow the order of ProdukteMitPreis; the grid handler maps a row index
            // straight back to the product at that position.
            foreach (var product in model.ProdukteMitPreis)
            {
                table.Rows.Add(product.TypeOfProduct.ToString(), product.ProductName, product.InstalledElements, product.Kosten,
                    product.Installationskosten, product.Lebensdauer, product.AnzahlLebensdauer(model.Betrachtungszeitraum.Value),
                    product.KostenLebensdauer(model.Betrachtungszeitraum.Value));
            }
            gridProducts.DataSource = table;
            for (int i = 0; i < gridProducts.Columns.Count; i++)
            {
                // Only the price and lifetime columns stay editable.
                gridProducts.Columns[i].ReadOnly = i != PriceColumn && i != LifetimeColumn;
            }

            // Clearing first keeps repeated LoadPage calls from duplicating the editors and
            // labels.
            panelInputs.Controls.Clear();
            // The period gets zero decimals because it is stored as an int.
            AddInput(Resources.RS_Betrachtungszeitraum, model.Betrachtungszeitraum, v => model.Betrachtungszeitraum.Value = (int)v, 0);
            AddInput(Resources.RS_Kapitalzins, model.Kapitalzins, v => model.Kapitalzins.Value = (double)v, 2);
            AddInput(Resources.RS_Preissteigerung, model.Preissteigerung, v => model.Preissteigerung.Value = (double)v, 2);
            AddInput(Resources.RS_Arbeitskosten, model.Arbeitskosten, v => model.Arbeitskosten.Value = (double)v, 2);
            AddInput(Resources.RS_Brennstoffkosten, model.Brennstoffkosten, v => model.Brennstoffkosten.Value = (double)v, 2);
            AddInput(Resources.RS_Kabelkosten, model.Kabelkosten, v => model.Kabelkosten.Value = (double)v, 2);
            AddInput(Resources.RS_SonstigeKosten, model.SonstigeKosten, v => model.SonstigeKosten.Value = (double)v, 2);
            AddResult(Resources.RS_Brennstoffkosten, labelFuelCosts);
            AddResult(Resources.RS_SummeInvestitionkosten, labelTotalCosts);
            AddResult(Resources.RS_SpezifischeKosten, labelSpecificCosts);
            loading = false;
            // Runs after loading is cleared, so the labels show the freshly calculated model.
            RefreshResults();
        }

        private void AddInput<T>(string caption, ValueForGui<T> value, Action<decimal> setValue, int decimals)
        {
            var editor = new NumericUpDown
            {
                DecimalPlaces = decimals,
                Minimum = (decimal)Math.Max(value.Min, (double)decimal.MinValue / 10),
                Maximum = (decimal)Math.Min(value.Max > value.Min ? value.Max : 1e9, 1e9),
                Width = 100
            };
            decimal current = Convert.ToDecimal(value.Value);
            // The stored value is clamped because NumericUpDown throws on a Value outside its
            // limits.
            editor.Value = Math.Max(editor.Minimum, Math.Min(editor.Maximum, current));
            // A general input can change every product's lifetime count and cost, so all rows are
            // rewritten, not just one.
            editor.ValueChanged += (s, e) =>
            {
                if (loading) return;
                setValue(editor.Value);
                RefreshTable();
                RefreshResults();
                UpdateStatus();
            };
            panelInputs.Controls.Add(new Label { Text = caption + " " + value.UnitText, AutoSize = true });
            panelInputs.Controls.Add(editor);
        }

        private void AddResult(string caption, Label result)
        {
            panelInputs.Controls.Add(new Label { Text = caption, AutoSize = true });
            panelInputs.Controls.Add(result);
        }

        private void GridProducts_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // A negative row index means the header row.
            if (loading || e.RowIndex < 0) return;
            var product = ModelClass.Instance.EconomyOffGridModel.ProdukteMitPreis[e.RowIndex];
            var cell = table.Rows[e.RowIndex][e.ColumnIndex];
            // An emptied cell leaves the product unchanged.
            if (cell == DBNull.Value) return;
            if (e.ColumnIndex == PriceColumn)
            {
                product.Kosten = Convert.ToDouble(cell);
            }
            else if (e.ColumnIndex == LifetimeColumn)
            {
                product.Lebensdauer = Convert.ToDouble(cell);
            }
            // update_Row writes table cells, so the flag stops any CellValueChanged raised
            // meanwhile from re-entering this handler.
            loading = true;
            presenter.update_Row(table, e.RowIndex);
            loading = false;
            RefreshResults();
            UpdateStatus();
        }

        private void RefreshTable()
        {
            // The flag stays set while every row is rewritten, for the same reason as in the grid
            // handler.
            loading = true;
            for (int i = 0; i < table.Rows.Count; i++)
            {
                presenter.update_Row(table, i);
            }
            loading = false;
        }

        private void RefreshResults()
        {
            var model = ModelClass.Instance.EconomyOffGridModel;
            labelFuelCosts.Text = model.JahresBrennstoffkosten.ToCurrencyString() + @" / " + Resources.RS_Jahr;
            labelTotalCosts.Text = model.Gesamtkosten.ToCurrencyString();
            labelSpecificCosts.Text = model.SpezKosten.ToCurrencyString() + @" / " + Resources.RS_kWh;
        }
    }
}
