/*
 * Builds and refreshes the cost table for the off-grid economy view, with values taken from the
 * shared off-grid economy model. SetGridFormat creates an empty table with eight columns in a
 * fixed order, and update_Row later fills one row by column position. Row N of the table stands
 * for entry N of ProdukteMitPreis. The column order therefore has to stay in step with the indices
 * written in update_Row.
 */
namespace QuareTix.PV.Main.EconomyOffGrid {
    using System.Data;
    using Consumption;
    using Properties;

    public class EconomyOffGridPresenter {
        private EconomyOffGridModel _model;

        public EconomyOffGridPresenter() {
            this._model = ModelClass.Instance.EconomyOffGridModel;
        }

        /// <summary>
        /// The first three columns are read-only and the last five are editable; update_Row writes
        /// by position, so changing this order changes what lands in each column.
        /// </summary>
        public DataTable SetGridFormat() {
            var dt = new DataTable();
            DataColumn c;

            c = new DataColumn {
                DataType = typeof(string),
                ColumnName = Resources.RS_Komponenten,
                ReadOnly = true
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(string),
                ColumnName = Resources.RS_Typ,
                ReadOnly = true
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(int),
                ColumnName = Resources.RS_InstallierteElemente,
                ReadOnly = true
            };

            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(double),
                ColumnName = Resources.RS_Einzelpreis,
                ReadOnly = false
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                ColumnName = Resources.RS_Installationskosten,
                DataType = typeof(double),
                ReadOnly = false
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(double),
                ColumnName = Resources.RS_Lebensdauer,
                ReadOnly = false
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(double),
                ColumnName = Resources.RS_Anzahl,
                ReadOnly = false
            };
            dt.Columns.Add(c);
            c = new DataColumn {
                DataType = typeof(double),
                ColumnName = Resources.RS_KostenUeberBetrachtungszeitraum,
                ReadOnly = false
            };
            dt.Columns.Add(c);

            return dt;
        }

        /// <summary>
        /// Refreshes only the editable columns 3 to 7 from the model, leaving name, type and
        /// installed count alone. The row index is also used as the index into ProdukteMitPreis, so
        /// both must hold at least changedElement + 1 entries.
        /// </summary>
        public void update_Row(DataTable dataGrid, int changedElement) {
            var v = dataGrid.Rows[changedElement];
            v[3] = this._model.ProdukteMitPreis[changedElement].Kosten;
            v[4] = this._model.ProdukteMitPreis[changedElement].Installationskosten;
            v[5] = this._model.ProdukteMitPreis[changedElement].Lebensdauer;
            // The replacement count and lifetime cost are both worked out over the model's viewing
            // period, so Betrachtungszeitraum must have a value here.
            v[6] = this._model.ProdukteMitPreis[changedElement].AnzahlLebensdauer(this._model.Betrachtungszeitraum.Value);
            v[7] = this._model.ProdukteMitPreis[changedElement].KostenLebensdauer(this._model.Betrachtungszeitraum.Value);
        }
    }
}
