/*
 * Edits the wiring of one MPP tracker on a grid in which each cell stands for a number of modules
 * in series (column) times a number of strings (row), with the layout supplied by a
 * VsViewController. The constructor builds the controller, its limits and a validator, then
 * paintDisplay fills the main grid and the one-cell TableMesser grid and redraws both rulers as
 * bitmaps. Clicks, double-clicks, drops and the Delete menu item all end in verschaltungsDropFeld.
 * It either moves the tracker to a cell or frees it, depending on _isDragOperation, and then
 * rebuilds the display and the validation. GetDataGridView, SelectionChanged and MoveItem_Click
 * share state through _isDragOperation, _currentCell and the blink backup fields.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;


namespace QuareTix.PV.Main.GUI
{
	public partial class FormVSedit : Form
    {
        /// <summary>
        /// Order matters: the controls must exist before they are configured. m_modulArea is looked
        /// up by the tracker's ModuleAreaID before the controller is built, because the controller
        /// is built from it.
        /// </summary>
        public FormVSedit(MPPTracker anMpp, WrObj wr, PvSystem verschaltung, ModuleAreaList areaList)
        {
            this.InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            lbl_Hinweis_2.ForeColor = ColorsPV.Instance.BordersMainMenuFonts;
            _tracker = anMpp;
            _wr = wr;
            _verschaltung = verschaltung;
            m_modulArea = areaList.Area(anMpp.ModuleAreaID);
            m_modulAreaList = areaList;
            // The validator receives the controller's limits, so _viewController and m_Grenzen
            // must be assigned first.
            _viewController = new VsViewController(anMpp, wr, m_modulArea);
            m_Grenzen = _viewController.Grenzen;
            _validationMpp = new ValidationMppTracker(anMpp, _viewController, m_Grenzen);

            // The inverter images are drawn before the grids so that the side panel is filled when
            // the dialog first appears.
            FillWechselrichterModuleArea();
            paintDisplay();
        }

        #region Declarations

        /// <summary>
        /// This text is drawn centered in every TableMesser cell, whatever the cell's value is.
        /// </summary>
        private const string MesserCellText = "0";
        /// <summary>
        /// Erster in den Map aufgenommene Parallelstrang
        /// </summary>
        private int m_CurrentColumn = 0, m_CurrentRow = 0;
        /// <summary>
        /// Controller for the view
        /// </summary>
        private readonly VsViewController _viewController;
        /// <summary>
        /// Stays null until the first Move from the context menu. setzeFarbeMesserzeile checks for
        /// null before it restores the backed-up cell.
        /// </summary>
        private Timer m_blinkTimer;
        /// <summary>
        /// Grenzen des MPPs (Kenndatenberechnung)
        /// </summary>
        private MppGrenzen m_Grenzen;
        /// <summary>
        /// Has a drag operation been initiated?
        /// </summary>
        private bool _isDragOperation = false;
        /// <summary>
        /// Has a drag event... begun?
        /// </summary>
        private bool _dragHasBegun = false;
        /// <summary>
        /// aktuell in Bearbeitung befindliche Zelle
        /// </summary>
        private DataGridViewCell _currentCell;
        /// <summary>
        /// True while a move started from the context menu is pending. It switches which menu item
        /// is enabled and keeps a right-press on an empty cell from blocking the context menu.
        /// </summary>
        private bool _colorHeaderRow = false;
        /// <summary>
        /// Image value of m_colorHeaderCellBackup saved when a move starts. It is written back when
        /// blinking stops, because the blink timer clears the cell's value on every other tick.
        /// </summary>
        private object m_colorHeadreValueBackup;
        /// <summary>
        /// Validation source of the MPP tracker
        /// </summary>
        private ValidationMppTracker _validationMpp;
        /// <summary>
        /// Alter Wert einer Zelle vor einem Drag-Vorgang
        /// </summary>
        private DataGridViewCell m_colorHeaderCellBackup;
        /// <summary>
        /// These five references are set once in the constructor. verschaltungsDropFeld recomputes
        /// limits and validation from them after each change.
        /// </summary>
        private MPPTracker _tracker;
        private PvSystem _verschaltung;
        private ModuleArea m_modulArea;
        private ModuleAreaList m_modulAreaList;
        private WrObj _wr;
        #endregion

        #region Properties

        /// <summary>
        /// Erster in den Map aufgenommene Parallelstrang
        /// </summary>
        private int CurrentColumn
        {
            // Clamps the stored column to the last existing column, so a rebuilt, smaller grid
            // never gets an index out of range. Example: 5 columns and a stored 8 give 4. With no
            // columns it yields -1.
            get { return Math.Min(tableVSedit.Columns.Count - 1, m_CurrentColumn); }
            set
            {
                // -1 is ignored because FirstDisplayedScrollingColumnIndex reports it when nothing
                // is shown, and the last real position should survive that.
                if (value != -1)
                    m_CurrentColumn = value;
            }
        }

        /// <summary>
        /// Erste in den Map aufgenomene Reihe im Strang
        /// </summary>
        private int CurrentRow
        {
            // Same clamp as CurrentColumn, applied against the row count.
            get { return Math.Min(tableVSedit.Rows.Count - 1, m_CurrentRow); }
            set
            {
                if (value != -1)
                    m_CurrentRow = value;
            }
        }

        #endregion

        #region Private functions

        /// <summary>
        /// tableLayoutVS.Resize is wired inside InitializeComponent, so it can fire before the
        /// constructor has assigned the readonly controller. The null check skips that early call.
        /// </summary>
        private void VerschaltungBearbeiten_Resize(object sender, EventArgs e)
        {
            if (_viewController == null)
                return;

            DisplayValues();
            Messerrichigkeit();
            FillWechselrichterModuleArea();
        }

        /// <summary>
        /// Aligns TableMesser's right edge with the last visible column of the main grid. Example:
        /// 10 columns of 30 px in a 250 px grid give min(300, 240) = 240, so Left = 240 - 29 +
        /// picVSTA.Width + 6. picVSTA.Width is added because the vertical ruler sits left of the
        /// grid.
        /// </summary>
        private void Messerrichigkeit()
        {
            if (tableVSedit.Columns.Count == 0 || TableMesser.Columns.Count == 0)
                return;

            int tableWidth = Math.Min(tableVSedit.Columns.Count * tableVSedit.Columns[0].Width, tableVSedit.Width - 10);
            TableMesser.Left = tableWidth - TableMesser.Columns[0].Width + picVSTA.Width + 6;
            lbl_Messer.Left = TableMesser.Left - lbl_Messer.Width;
        }

        /// <summary>
        /// Owner-draws the single TableMesser cell: background, frame, the "0" text, then any image
        /// at the top-left corner. Setting Handled suppresses the default painting, whose selection
        /// color is made transparent anyway.
        /// </summary>
        private void TableMesser_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.ColumnIndex == -1 || e.RowIndex == -1)
                return;

            Rectangle mppBig = e.CellBounds;
            // A selected cell gets a second frame inset by 3 px on each side, and that double
            // frame is the only visible selection marker.
            if (TableMesser.Rows[e.RowIndex].Cells[e.ColumnIndex].Selected)
                mppBig = new Rectangle(e.CellBounds.X + 3, e.CellBounds.Y + 3,
                                       e.CellBounds.Width - 6, e.CellBounds.Height - 6);

            using (Brush pen = new SolidBrush(tableVSedit.GridColor))
            using (Brush brush = new SolidBrush(ColorsPV.Instance.BackGround))
            using (Pen pen2 = new Pen(pen))
            {
                e.Graphics.FillRectangle(brush, e.CellBounds);
                e.Graphics.FillRectangle(brush, mppBig);

                e.Graphics.DrawRectangle(pen2, e.CellBounds);
                e.Graphics.DrawRectangle(pen2, mppBig);

                SizeF size = e.Graphics.MeasureString(MesserCellText, GuiConfig.Instance.SmallFont);
                using (Brush textBrush = new SolidBrush(ColorsPV.Instance.Hints))
                e.Graphics.DrawString(MesserCellText,
                                      GuiConfig.Instance.SmallFont,
                                      textBrush, new Point(e.CellBounds.X +
                                                                       Convert.ToInt32(e.CellBounds.Width/2 -
                                                                                       size.Width/2),
                                                                       e.CellBounds.Y +
                                                                       Convert.ToInt32(e.CellBounds.Height/2 -
                                                                                       size.Height/2)));

                if (e.Value != null)
                    e.Graphics.DrawImage((Image)e.Value, e.CellBounds.X, e.CellBounds.Y);

                e.Handled = true;
            }
        }

        /// <summary>
        /// Each main-grid cell shows the product of the series count for its column and the string
        /// count for its row. Example: 12 in series and 2 strings give "24". The inner rectangle is
        /// filled green for validation result 2, yellow for 1 and red for 0; any other result
        /// leaves only the background.
        /// </summary>
        private void tableVSedit_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.ColumnIndex == -1 || e.RowIndex == -1)
                return;

            // Indices are mapped to module counts by the controller, so the grid's column 0 does
            // not mean 0 modules in series.
            int mppCount = _viewController.GetAnzahlInReihe(e.ColumnIndex) * _viewController.GetStrings(e.RowIndex);
            int validate = _validationMpp.IsInTolerance(_viewController.GetAnzahlInReihe(e.ColumnIndex), _viewController.GetStrings(e.RowIndex));

            Rectangle mppBig = e.CellBounds;
            if (tableVSedit.Rows[e.RowIndex].Cells[e.ColumnIndex].Selected)
                mppBig = new Rectangle(e.CellBounds.X + 3, e.CellBounds.Y + 3,
                                       e.CellBounds.Width - 6, e.CellBounds.Height - 6);

            using (Brush pen = new SolidBrush(tableVSedit.GridColor))
            using (Brush brush = new SolidBrush(ColorsPV.Instance.BackGround))
            using (Pen pen2 = new Pen(pen))
            {
                e.Graphics.FillRectangle(brush, e.CellBounds);
                if (validate == 2)
                    e.Graphics.FillRectangle(ColorsPV.Instance.BrushGreen, mppBig);
                if (validate == 1)
                    e.Graphics.FillRectangle(ColorsPV.Instance.BrushYellow, mppBig);
                if (validate == 0)
                    e.Graphics.FillRectangle(ColorsPV.Instance.BrushRed, mppBig);

                e.Graphics.DrawRectangle(pen2, e.CellBounds);
                e.Graphics.DrawRectangle(pen2, mppBig);

                
                SizeF size = e.Graphics.MeasureString(mppCount.ToString(), GuiConfig.Instance.SmallFont);
                using (Brush textBrush = new SolidBrush(ColorsPV.Instance.Hints))
                e.Graphics.DrawString(mppCount.ToString(),
                                      GuiConfig.Instance.SmallFont,
                                      textBrush, new Point(e.CellBounds.X +
                                                                       Convert.ToInt32(e.CellBounds.Width/2 -
                                                                                       size.Width/2),
                                                                       e.CellBounds.Y +
                                                                       Convert.ToInt32(e.CellBounds.Height/2 -
                                                                                       size.Height/2)));

                // The tracker marker image is drawn over the count, at the cell's top-left corner.
                if (e.Value != null)
                    e.Graphics.DrawImage((Image)e.Value, e.CellBounds.X, e.CellBounds.Y);

                e.Handled = true;
            }
        }

        /// <summary>
        /// Drop coordinates arrive in screen space. They are shifted by the screen origin of the
        /// grid's display rectangle before the hit test. GetDataGridView also sets _isDragOperation
        /// here, and verschaltungsDropFeld reads it to decide between freeing and moving.
        /// </summary>
        private void tableVSedit_DragDrop(object sender, DragEventArgs e)
        {
            Rectangle rect = GetDataGridView().RectangleToScreen(GetDataGridView().DisplayRectangle);
            DataGridView.HitTestInfo hit = GetDataGridView().HitTest(e.X - rect.X, e.Y - rect.Y);
            if (hit.RowIndex == -1 || hit.ColumnIndex == -1)
                return;

            verschaltungsDropFeld(hit.RowIndex, hit.ColumnIndex);
        }

        private void tableVSedit_DragEnter(object sender, DragEventArgs e)
        {
            // Any payload is accepted as a move; what happens depends only on the target cell.
            e.Effect = DragDropEffects.Move;
        }

        private void tableVSedit_DragOver(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        /// <summary>
        /// Selects the pressed cell in whichever grid GetDataGridView picks. A right-press on an
        /// empty cell while no move is pending sets _dragHasBegun, and MesserItem_Opening then
        /// cancels the context menu.
        /// </summary>
        private void tableVSedit_MouseDown(object sender, MouseEventArgs e)
        {
            DataGridView.HitTestInfo hit = GetDataGridView().HitTest(e.X, e.Y);
            if (hit.RowIndex == -1 || hit.ColumnIndex == -1)
                return;

            DataGridViewCell cel = GetDataGridView().Rows[hit.RowIndex].Cells[hit.ColumnIndex];
            cel.Selected = true;
            if (e.Button != MouseButtons.Right)
                return;

            _dragHasBegun = false;
            if (cel.Value == null && !_colorHeaderRow)
                _dragHasBegun = true;
        }

        private void tableVSedit_MouseMove(object sender, MouseEventArgs e)
        {
            // Only a left-button drag starts DoDragDrop, and only from a cell that holds the
            // marker image. Any pending move is cancelled first, even when the cell turns out to
            // be empty.
            if (e.Button != MouseButtons.Left)
                return;

            DataGridView.HitTestInfo hit = GetDataGridView().HitTest(e.X, e.Y);
            if (hit.RowIndex == -1 || hit.ColumnIndex == -1)
                return;

            setzeFarbeMesserzeile(false);
            DataGridViewCell cel = GetDataGridView().Rows[hit.RowIndex].Cells[hit.ColumnIndex];
            if (cel.Value == null)
                return;

            DoDragDrop(cel.Value, DragDropEffects.Move);
        }

        private void tableVSedit_Scroll(object sender, ScrollEventArgs e)
        {
            // The setters ignore -1, so the remembered scroll position survives moments when
            // nothing is displayed. FillTableVS uses it to restore the view after a rebuild.
            CurrentColumn = tableVSedit.FirstDisplayedScrollingColumnIndex;
            CurrentRow = tableVSedit.FirstDisplayedScrollingRowIndex;
            if (e.ScrollOrientation == ScrollOrientation.HorizontalScroll)
                PaintLinealHorizontal();
            else
                PaintLinealVertikal();

            tableVSedit.Refresh();
        }

        /// <summary>
        /// Keeps a selection in only one grid: main-grid activity clears TableMesser, and activity
        /// over TableMesser clears the main grid. _currentCell is later used by Move and Delete
        /// from the context menu.
        /// </summary>
        private void tableVSedit_SelectionChanged(object sender, EventArgs e)
        {
            if (GetDataGridView().SelectedCells.Count == 0)
                return;
            if (!_isDragOperation)
            {
                TableMesser.ClearSelection();
            }
            else
            {
                tableVSedit.ClearSelection();
            }
            _currentCell = GetDataGridView().SelectedCells[0];
        }

        /// <summary>
        /// Picks the grid an event refers to. If the shared context menu has a SourceControl, that
        /// grid is used. Otherwise the cursor is hit-tested against TableMesser. The second path
        /// also sets _isDragOperation as a side effect, which decides whether the next
        /// verschaltungsDropFeld frees or moves the tracker.
        /// </summary>
        private DataGridView GetDataGridView()
        {
            if (tableVSedit.ContextMenuStrip.SourceControl != null)
                return (DataGridView)tableVSedit.ContextMenuStrip.SourceControl;

            Rectangle rect = TableMesser.RectangleToScreen(TableMesser.DisplayRectangle);
            DataGridView.HitTestInfo hit = TableMesser.HitTest(Cursor.Position.X - rect.X, Cursor.Position.Y - rect.Y);
            if (hit.RowIndex != -1 && hit.ColumnIndex != -1) //the message row has been clicked
            {
                _isDragOperation = true;
                return TableMesser;
            }

            // Default to main grid
            _isDragOperation = false;
            return tableVSedit;
        }

        /// <summary>
        /// Arguments are module counts, not grid indices. Example: the first visible row maps to 8
        /// strings, and picVSTA at 150 px with 30 px rows shows 5 rows, so strings 4..8 count as
        /// visible. Columns run from the first visible series count over min(ruler width / column
        /// width, column count) entries.
        /// </summary>
        private bool inSichtbarenBereichVS(int columnIndex, int rowIndex)
        {
            int heightPreviewCount = _viewController.GetStrings(tableVSedit.FirstDisplayedScrollingRowIndex);
            int startY = heightPreviewCount -
                         Convert.ToInt32(Math.Round(picVSTA.Height*1.0/tableVSedit.RowTemplate.Height)) + 1;
            if (rowIndex > heightPreviewCount || rowIndex < startY)
                return false;

            int startX = _viewController.GetAnzahlInReihe(tableVSedit.FirstDisplayedScrollingColumnIndex);
            int endX = Math.Min(picVSHLineal.Width/tableVSedit.Columns[0].Width, tableVSedit.Columns.Count) + startX - 1;
            return !(columnIndex > endX || columnIndex < startX);
        }

        /// <summary>
        /// FillTableVS must run before DisplayValues, which returns early while the grid has no
        /// rows. setDesktopMsgbox resets the menu item states after each rebuild.
        /// </summary>
        private void paintDisplay()
        {
            FillTableVS();
            FillTableModule();
            DisplayValues();
            setDesktopMsgbox();
            groupDisplay();
        }

        /// <summary>
        /// Tabelle leeren und mit Bildern aufbauen
        /// </summary>
        private void FillTableModule()
        {
            TableMesser.Columns.Clear();
            TableMesser.Rows.Clear();
            DataGridViewImageColumn img = new DataGridViewImageColumn { Width = 29, ImageLayout = DataGridViewImageCellLayout.Normal };
            img.DefaultCellStyle.NullValue = null;
            TableMesser.Columns.Add(img);
            TableMesser.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.Transparent;
            TableMesser.DefaultCellStyle.SelectionBackColor = Color.Transparent;
            TableMesser.CellBorderStyle = DataGridViewCellBorderStyle.Single;
            TableMesser.RowCount = 1;
            Messerrichigkeit();

            if (!_viewController.AktMpp.IsFree)
                return;

            DataGridViewCell cell = TableMesser.Rows[0].Cells[0];
            cell.Value = imgListEditor.Images[0]; //grausamer Cast
            cell.ToolTipText = _viewController.AktMpp.GetHint();
        }

        /// <summary>
        /// Compares the modules the system wires for this area with the area's UsedModulAnzahl. The
        /// label is green when they match and red otherwise. Its text also shows the generator
        /// power for the wired count, rounded to one decimal, with the unit from resources.
        /// </summary>
        private void groupDisplay()
        {
            int installed = _verschaltung.VerschalteteModuleProModulfeld[_tracker.ModuleAreaID];
            lbl_geplanteModule.ForeColor = m_modulArea.UsedModulAnzahl == installed ? ColorsPV.Instance.GreenFont : ColorsPV.Instance.RedFont;

            lbl_geplanteModule.Text = string.Format(Resources.RS_geplanteGenLeistungWpAnzMod,
                                                    installed,
                                                    m_modulArea.Modul.CalcGeneratorleistung(installed).Round(1), Resources.RS_kWp);
            lbl_tatsachlicheModule.Text = m_modulArea.UsedModulAnzahl.ToString();
        }

        /// <summary>
        /// Creates one 30 px column per series value from StartX to EndX inclusive. Example: StartX
        /// 5 and EndX 14 give 10 columns. EndY sets the number of rows. A free tracker returns
        /// early without placing a marker or scrolling; DisplayValues still repaints the rulers
        /// afterwards.
        /// </summary>
        private void FillTableVS()
        {
            tableVSedit.Columns.Clear();
            tableVSedit.Rows.Clear();
            DataGridViewImageColumn img;
            for (int i = _viewController.StartX; i <= _viewController.EndX; i++)
            {
                img = new DataGridViewImageColumn { Width = 30,
                                                    ImageLayout = DataGridViewImageCellLayout.Normal };
                img.DefaultCellStyle.NullValue = null;
                tableVSedit.Columns.Add(img);
            }
            tableVSedit.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.Transparent;
            tableVSedit.DefaultCellStyle.SelectionBackColor = Color.Transparent;
            tableVSedit.CellBorderStyle = DataGridViewCellBorderStyle.Single;
            tableVSedit.RowCount = _viewController.EndY;

            if (_viewController.AktMpp.IsFree)
                return;

            DataGridViewCell cell = tableVSedit.Rows[_viewController.RowIndex].Cells[_viewController.ColumnIndex];
            cell.Value = imgListEditor.Images[0]; //grausamer Cast
            cell.ToolTipText = _viewController.AktMpp.GetHint();

            // Restores the previous scroll position through the clamping getters. If the tracker
            // would then be off-screen, it scrolls directly to the tracker's cell instead.
            tableVSedit.FirstDisplayedScrollingColumnIndex = CurrentColumn;
            tableVSedit.FirstDisplayedScrollingRowIndex = CurrentRow;
            //Falls ShowPreview außerhalb des Mapps zeigt, wird korrigiert.
            if (!inSichtbarenBereichVS(_viewController.AktMpp.NumberInSeries, _viewController.AktMpp.Strings))
            {
                tableVSedit.FirstDisplayedScrollingColumnIndex = _viewController.ColumnIndex;
                tableVSedit.FirstDisplayedScrollingRowIndex = _viewController.RowIndex;
            }
            PaintLinealHorizontal();
            PaintLinealVertikal();
        }

        /// <summary>
        /// Central action for every click, drop and delete. If _isDragOperation is set, the tracker
        /// is freed, and a refused FreeMpp returns before anything is redrawn. Otherwise the
        /// tracker is moved to the given cell. Then both grids are rebuilt, the cell is reselected,
        /// limits and validation are regenerated from the inverter, tracker and area, errors are
        /// collected and the side panel is refreshed.
        /// </summary>
        private void verschaltungsDropFeld(int rowIndex, int columnIndex)
        {
            if (_isDragOperation) // hier wird die Verschaltung erst auf Machbarkeit geprüft!
            {
                if (!_viewController.FreeMpp()) //falls Verschaltungsaenderung nicht zulässig
                    return;
            }
            else
            {
                _viewController.MoveMpp(rowIndex, columnIndex); //VS ändern

            }

            tableVSedit.SuspendLayout();
            TableMesser.SuspendLayout();
            paintDisplay();
            // GetDataGridView re-resolves the grid here, so the reselection goes to the grid under
            // the cursor or the menu's source.
            GetDataGridView().Rows[rowIndex].Cells[columnIndex].Selected = true;
            tableVSedit.ResumeLayout();
            TableMesser.ResumeLayout();

            m_Grenzen = GenerateGrenze.Mpp(_wr, _tracker, m_modulArea);
            _validationMpp = new ValidationMppTracker(_wr, _tracker, m_modulArea);
            ErrorController.Instance.CollectErrorsAndSend();
            FillWechselrichterModuleArea();
            groupDisplay();
        }

        /// <summary>
        /// Draws new bitmaps at the picture boxes' current sizes, which is why resizing calls it
        /// too. Each old image is disposed only after its replacement is assigned, so a box never
        /// holds a disposed image.
        /// </summary>
        private void FillWechselrichterModuleArea()
        {
            InverterValidation validation = new InverterValidation(_wr, m_modulAreaList);
            Image oldDimensionierung = pbDimensionierung.Image, oldStrom = pnlInverter.Image;
            pbDimensionierung.Image = validation.PaintDimensionierungsfaktor(pbDimensionierung.Width, pbDimensionierung.Height, true);
            pnlInverter.Image = validation.PaintStrom(pnlInverter.Width, pnlInverter.Height, true);
            if (oldDimensionierung != null)
                oldDimensionierung.Dispose();
            if (oldStrom != null)
                oldStrom.Dispose();
        }
        /// <summary>
        /// male die Balken für die Lineale an den Rändern der Verschaltungseditor-Tabelle
        /// </summary>
        private void PaintLinealHorizontal()
        {
            if (tableVSedit.Columns.Count == 0)
                return;

            Bitmap linealHorizontal = new Bitmap(picVSHLineal.Width, picVSHLineal.Height);
            using (Graphics graphics = Graphics.FromImage(linealHorizontal))
            {
                int colWidth = tableVSedit.Columns[0].Width;
                int hiddenCol = _viewController.GetAnzahlInReihe(tableVSedit.FirstDisplayedScrollingColumnIndex);
                if (tableVSedit.FirstDisplayedScrollingColumnHiddenWidth > colWidth / 2)
                    hiddenCol++;
                int endLineHorizontal = colWidth * (_viewController.EndX - hiddenCol) + colWidth;

                SolidBrush brush = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                Pen p = new Pen(brush) { Width = 1 };
                // Sets the width on the shared red pen that later draws the optimum ellipse.
                ColorsPV.Instance.PenRed.Width = 1;

                graphics.Clear(Color.White);
                //Zeichnung des horizontalen Strahls
                graphics.DrawLine(p, 0, 0, endLineHorizontal, 0);

                string modulesInSeries = Resources.RS_ModuleInReihe;
                int modInReiheWidth = Convert.ToInt32(graphics.MeasureString(modulesInSeries,
                                                            GuiConfig.Instance.SmallFont).Width);
                graphics.DrawString(modulesInSeries,
                                    GuiConfig.Instance.SmallFont,
                                    brush,
                                    (picVSHLineal.Width < endLineHorizontal + modInReiheWidth)
                                        ? new Point(picVSHLineal.Width - modInReiheWidth, 14)
                                        : new Point(endLineHorizontal + 4, 0));

                for (int i = hiddenCol; i <= _viewController.EndX; i++)
                {
                    int xPos = (i - hiddenCol) * colWidth + colWidth / 2;
                    graphics.DrawLine(p, new Point(xPos, 0), new Point(xPos, 3));
                    graphics.DrawString(i.ToString(), //Zeichnung der verschaltung
                                        GuiConfig.Instance.SmallFont, brush,
                                        new PointF(xPos - 6, 4));
                    //Zeichnung des optimalen Wertes am linealen
                    if (i != m_Grenzen.OptInReihe)
                        continue;

                    graphics.DrawEllipse(ColorsPV.Instance.PenRed,
                                         new Rectangle(xPos - 9, 4, 20, 10));
                    graphics.DrawString(Resources.RS_Optimum,
                                        GuiConfig.Instance.SmallFont,
                                        ColorsPV.Instance.BrushRed,
                                        new PointF(xPos - 12, 14));
                }
                p.Dispose();
                brush.Dispose();
            }

            Image oldHorizontal = picVSHLineal.Image;
            picVSHLineal.Image = linealHorizontal;
            if (oldHorizontal != null)
                oldHorizontal.Dispose();
        }

        /// <summary>
        /// Ticks are spaced from the top, but labels are mirrored so that string 1 sits at the
        /// bottom. Example: 30 px rows and 3 strings give end = 90; label 1 is drawn at y = 90 - 15
        /// - 6 = 69, and label 3 at y = 90 - 75 - 6 = 9.
        /// </summary>
        private void PaintLinealVertikal()
        {
            Bitmap linealVertikal = new Bitmap(picVSTA.Width, picVSTA.Height);
            int w = picVSTA.Width - 1;
            using (Graphics graphics = Graphics.FromImage(linealVertikal))
            {
                int rowHeight = tableVSedit.RowTemplate.Height;
                int numberStrings = _viewController.GetStrings(tableVSedit.FirstDisplayedScrollingRowIndex);
                int end = rowHeight * numberStrings;
                SolidBrush brush = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                Pen p = new Pen(brush) { Width = 1 };

                graphics.Clear(Color.White);
                graphics.DrawLine(p, w, 0, w, end);

                for (int i = 1; i <= numberStrings; i++)
                {
                    int yPos = (i - 1) * rowHeight + rowHeight / 2;
                    graphics.DrawLine(p, new Point(w, yPos), new Point(w - 3, yPos));
                    graphics.DrawString(i.ToString(),
                                        GuiConfig.Instance.SmallFont,
                                        brush,
                                        new PointF(w - 15, end - yPos - 6));
                }
                p.Dispose();
                brush.Dispose();
            }
            Image oldVertikal = picVSTA.Image;
            picVSTA.Image = linealVertikal;
            if (oldVertikal != null)
                oldVertikal.Dispose();
        }

        /// <summary>
        /// Sizes the grid's layout row to its content: rows × 30 plus 24, plus the height of the
        /// grid's first child control when it is visible, capped so the ruler row still fits.
        /// Example: 5 rows give 174 px. The rulers are repainted because their picture boxes may
        /// have changed size.
        /// </summary>
        private void DisplayValues()
        {
            if (tableVSedit.RowCount == 0)
                return;

            int maxHeight = tableLayoutVS.Height - Convert.ToInt32(tableLayoutVS.RowStyles[1].Height);
            int tableHeight = tableVSedit.RowTemplate.Height * tableVSedit.RowCount + 24;
            if (tableVSedit.Controls[0].Visible)
                tableHeight += tableVSedit.Controls[0].Height;

            tableLayoutVS.RowStyles[0].Height = Math.Min(tableHeight, maxHeight);
            PaintLinealVertikal();
            PaintLinealHorizontal();
        }

        /// <summary>
        /// Passing false cancels a pending move: the timer stops and the marker image is written
        /// back, because the timer may have left the cell blank. Passing true only raises the flag;
        /// MoveItem_Click saves the backup.
        /// </summary>
        private void setzeFarbeMesserzeile(bool setzeFarbe)
        {
            if (!setzeFarbe)
            {
                if (m_blinkTimer != null)
                {
                    m_blinkTimer.Stop();
                    m_colorHeaderCellBackup.Value = m_colorHeadreValueBackup;
                }
            }
            _colorHeaderRow = setzeFarbe;
            setDesktopMsgbox();

        }

        /// <summary>
        /// Every 500 ms the saved cell switches between null and its backed-up image, so the marker
        /// blinks. Any earlier timer is disposed so that only one timer drives the cell.
        /// </summary>
        private void setTimerMessBlinken()
        {
            if (m_blinkTimer != null)
                m_blinkTimer.Dispose();
            m_blinkTimer = new Timer { Interval = 500 };
            m_blinkTimer.Tick += (o, eventArgs) => 
                m_colorHeaderCellBackup.Value = m_colorHeaderCellBackup.Value == null ? m_colorHeadreValueBackup : null;

            m_blinkTimer.Start();
        }

        /// <summary>
        /// The timer is disposed here because it is created in code and is not added to the
        /// designer's components container.
        /// </summary>
        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (m_blinkTimer != null)
                m_blinkTimer.Dispose();
            base.OnFormClosed(e);
        }

        /// <summary>
        /// While a move is pending only Delete is enabled; otherwise only Move is.
        /// </summary>
        private void setDesktopMsgbox()
        {
            MoveItem.Enabled = !_colorHeaderRow;
            DeleteItem.Enabled = _colorHeaderRow;
        }

        /// <summary>
        /// Needs _currentCell to have been set by a selection change. It saves that cell and its
        /// image so the blinking can be undone later.
        /// </summary>
        private void MoveItem_Click(object sender, EventArgs e)
        {
            setzeFarbeMesserzeile(true);

            //Rücksicherung
            m_colorHeadreValueBackup = _currentCell.Value;
            m_colorHeaderCellBackup = _currentCell;
            setTimerMessBlinken();
        }

        /// <summary>
        /// Opens the check dialog modally with a list that holds only this system's wiring and only
        /// this module area, for this tracker's id.
        /// </summary>
        private void view_Completed(object sender, EventArgs e)
        {
            VerschaltungsListe vsList = new VerschaltungsListe {_verschaltung};
            var formVsUeberpruefung = new FormVSUeberpruefung(vsList, _tracker.MppTrackerId,
                                                             new ModuleAreaList { m_modulArea });
            formVsUeberpruefung.ShowDialog();
        }

        private void VerschaltungBearbeiten_HelpButtonClicked(object sender, EventArgs e)
        {
            var controller = new ConfigController();
            controller.ShowHelp(HelpIDs.VerschaltungBearbeiten);
        }

        private void FormVSedit_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            var controller = new ConfigController();
            controller.ShowHelp(HelpIDs.VerschaltungBearbeiten);
        }

        /// <summary>
        /// Blocks the context menu after a right-press on an empty cell, unless a move is already
        /// pending.
        /// </summary>
        private void MesserItem_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            e.Cancel = _dragHasBegun;
        }

        /// <summary>
        /// Ends the blinking, then passes the current cell to verschaltungsDropFeld. Whether that
        /// frees or moves the tracker depends on _isDragOperation as last set by GetDataGridView.
        /// </summary>
        void vmiLoeschen_Click(object sender, EventArgs e)
        {
            setzeFarbeMesserzeile(false);
            verschaltungsDropFeld(_currentCell.RowIndex, _currentCell.ColumnIndex);
        }

        /// <summary>
        /// Both grids share this handler: a click in the main grid moves the tracker to that cell,
        /// and a click in TableMesser frees it, following _isDragOperation.
        /// </summary>
        private void tableVSedit_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            verschaltungsDropFeld(e.RowIndex, e.ColumnIndex);
        }

        /// <summary>
        /// Applies the cell like a single click, then closes the dialog with OK.
        /// </summary>
        private void tableVSedit_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            verschaltungsDropFeld(e.RowIndex, e.ColumnIndex);
            DialogResult = DialogResult.OK;
            Close();
        }

        #endregion
    }
}
