/*
 * Editor for a module area's horizon: a grid of azimuth and elevation pairs beside a picture that
 * the presenter draws from the same points. The presenter owns the list; the grid is only a view,
 * which FillGrid rebuilds from presenter.HorizonList after a stored edit, a paste or a file
 * import. Cell edits go to presenter.ValidatePoint, which can reject them with its error text, and
 * row deletions go to RemoveEntry. The picture is redrawn on resize and after each refill or
 * deletion, and the previous image is disposed.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI.UserControls
{
    /// <summary>
    /// The horizon of a module area (PV field page, 3D horizon dialog): the points as a table
    /// (azimuth, elevation), checked and stored by the HorizonPresenter, and its horizon picture.
    /// </summary>
    public class Horizon : UserControl
    {
        private readonly HorizonPresenter presenter;
        private readonly DataGridView grid;
        private readonly PictureBox picture;
        private readonly ErrorProvider errorProvider;
        /// <summary>
        /// CellValidating returns early while FillGrid is adding rows.
        /// </summary>
        private bool filling;

        public Horizon(HorizonPresenter presenter)
        {
            this.presenter = presenter;
            errorProvider = new ErrorProvider();

            grid = new DataGridView
            {
                Dock = DockStyle.Left,
                Width = 190,
                AllowUserToResizeRows = false,
                RowHeadersVisible = false,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            };
            grid.Columns.Add("Azimut", Resources.RS_Azimut);
            grid.Columns.Add("Hoehenwinkel", Resources.RS_Hoehenwinkel);
            grid.CellValidating += OnCellValidating;
            // The presenter entry is removed before the grid row goes; since FillGrid adds rows in
            // list order, the row index is the list index.
            grid.UserDeletingRow += (s, e) => { presenter.RemoveEntry(e.Row.Index); };
            grid.UserDeletedRow += (s, e) => RefreshPicture();
            grid.KeyDown += OnGridKeyDown;

            var import = new Button { Text = Resources.RS_Import, Dock = DockStyle.Bottom };
            import.Click += OnImportClick;
            var left = new Panel { Dock = DockStyle.Left, Width = 190 };
            left.Controls.Add(grid);
            // Inside the panel, the grid fills whatever space the bottom import button leaves.
            grid.Dock = DockStyle.Fill;
            left.Controls.Add(import);

            picture = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Normal };
            picture.Resize += (s, e) => RefreshPicture();

            // The picture is added before the left panel, so the left panel docks first and the
            // picture fills the rest.
            Controls.Add(picture);
            Controls.Add(left);
            FillGrid();
        }

        private void FillGrid()
        {
            filling = true;
            grid.Rows.Clear();
            foreach (var point in presenter.HorizonList)
            {
                grid.Rows.Add(point.Key.ToString(), point.Value.ToString());
            }
            filling = false;
            RefreshPicture();
        }

        private void RefreshPicture()
        {
            // Below 50 px in either direction nothing is drawn and the old image stays.
            if (picture.Width < 50 || picture.Height < 50)
            {
                return;
            }
            // The old image is disposed only after the new one is set, so the box never shows a
            // disposed image.
            var old = picture.Image;
            picture.Image = presenter.DrawHorizon(picture.Width, picture.Height);
            if (old != null)
            {
                old.Dispose();
            }
        }

        private void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // && binds tighter than ||: cells filled by code are skipped, and so is the add-row
            // when it is left empty, so leaving the add-row does not raise an error.
            if (filling || grid.Rows[e.RowIndex].IsNewRow && string.IsNullOrEmpty(e.FormattedValue as string))
            {
                return;
            }
            var row = grid.Rows[e.RowIndex];
            // The edited cell's pending text is not yet in the cell, and the other column comes
            // from the row. For example, typing 30 into the elevation of a row with azimuth 180
            // checks ("180", "30").
            string azimuth = e.ColumnIndex == 0 ? e.FormattedValue as string : row.Cells[0].Value as string;
            string elevation = e.ColumnIndex == 1 ? e.FormattedValue as string : row.Cells[1].Value as string;
            // The presenter maps rows to points in its list order; a new row is a new point.
            int listRow = Math.Min(e.RowIndex, presenter.HorizonList.Count);
            if (!presenter.ValidatePoint(listRow, azimuth, elevation))
            {
                // Cancelling keeps the cell in edit mode until a valid value is entered, and the
                // error icon shows next to the grid.
                e.Cancel = true;
                errorProvider.SetError(grid, presenter.ErrorString);
                return;
            }
            errorProvider.SetError(grid, string.Empty);
            // Only a complete pair triggers the refill; a half-filled new row stays as typed until
            // its second value is entered.
            if (!string.IsNullOrEmpty(azimuth) && !string.IsNullOrEmpty(elevation))
            {
                // The stored point moves to the end of the presenter's list: the table is shown
                // again in that order once the edit is done.
                BeginInvoke(new Action(FillGrid));
            }
        }

        private void OnGridKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.KeyCode == Keys.V && Clipboard.ContainsText())
            {
                // With no current cell, the paste goes to the position after the last point.
                int row = grid.CurrentCell == null ? presenter.HorizonList.Count : grid.CurrentCell.RowIndex;
                string message = presenter.ReadHorizonFromClipboard(row, Clipboard.GetText());
                if (!string.IsNullOrEmpty(message))
                {
                    MessageBox.Show(message);
                }
                // The grid is rebuilt whatever the message says, so it shows what the presenter
                // now holds.
                FillGrid();
                e.Handled = true;
            }
        }

        private void OnImportClick(object sender, EventArgs e)
        {
            using (var dialog = new OpenFileDialog())
            {
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                presenter.ReadHorizon(dialog.FileName);
                // An error from reading is shown, but the grid is still refilled from the
                // presenter's list.
                if (!string.IsNullOrEmpty(presenter.ErrorString))
                {
                    MessageBox.Show(presenter.ErrorString);
                }
                FillGrid();
            }
        }
    }
}
