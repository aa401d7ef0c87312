/*
 * Shows error and status messages in a two-column grid, with an icon beside each text, and can
 * briefly flash the error rows. Callers pass a new list to SetErrorMessages, which rebuilds the
 * grid only when that list differs from the one already held. SetBlink starts a 500 ms timer: its
 * first tick highlights the error rows, and its second restores them and stops the timer. Each
 * entry's Typ picks its icon, and the text cell's Tag holds the type label the timer matches on.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.GUI;
using ProgramConfiguration = QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.ErrorHandling {
  public class UcErrorBar : UserControl, IErrorBar {
    /// <summary>
    /// Holds the list currently shown; it is sorted in place before each rebuild.
    /// </summary>
    private readonly ErrorList _fehlerList;
    private readonly Timer _blinkTimer;
    /// <summary>
    /// True when the next tick should highlight the rows, false when it should restore them.
    /// </summary>
    private bool _blinkup;

    public Panel PanelToResize;
    public int NumberOfMeldungenBefore;
    private IContainer _components;
    private ImageList _imageList;
    private DataGridViewTextBoxColumn MeldungsColumn;
    public DataGridView DgvFehler;

    public UcErrorBar() {
      _blinkup = true;
      _components = null;
      _fehlerList = new ErrorList();
      InitializeComponent();
      GuiConfig.Instance.ConfigureControls(this);

      DgvFehler.BackgroundColor = ProgramConfiguration.ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
      DgvFehler.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.Transparent;
      DgvFehler.DefaultCellStyle.SelectionBackColor = Color.Transparent;
      DgvFehler.AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Transparent;
      DgvFehler.DefaultCellStyle.SelectionForeColor = Color.Transparent;
      DgvFehler.AlternatingRowsDefaultCellStyle.BackColor = DgvFehler.BackgroundColor;
      DgvFehler.DefaultCellStyle.BackColor = DgvFehler.BackgroundColor;

      // This image column is inserted at index 0, which pushes the message column to index 1, the
      // index RenewErrorTable and the timer rely on. Setting NullValue to null stops empty cells,
      // such as the spacer row's, from drawing a placeholder image.
      var imageCol = new DataGridViewImageColumn {
                                                   Width = 30,
                                                   DefaultCellStyle = {
                                                                        BackColor = DgvFehler.BackgroundColor,
                                                                        NullValue = null,
                                                                        Alignment = DataGridViewContentAlignment.MiddleRight
                                                                      }
                                                 };
      DgvFehler.Columns.Insert(0, imageCol);

      // The timer is created after InitializeComponent, so it joins _components and is disposed
      // with it.
      _blinkTimer = new Timer(_components) {Interval = 500};
      _blinkTimer.Tick += Timer1_Tick;
      // The order of these six images must follow the numbering of the error type, because
      // RenewErrorTable casts Typ directly to an index into this list.
      _imageList.Images.Clear();
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageFehlerPath));
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageKeineSimulationPath));
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageKeineSimulationPath));
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageKeineSimulationPath));
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageWarnungPath));
      _imageList.Images.Add(LoadBitmap(ProgramConfiguration.ConfigInfo.ImageInfoPath));

      DgvFehler.Columns[0].MinimumWidth = 30;
      DgvFehler.Columns[0].Width = 30;
      DgvFehler.Columns[0].AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
      DgvFehler.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
      RenewErrorTable();
    }

    /// <summary>
    /// Copies the loaded image and disposes the original, so the file on disk is not kept open.
    /// </summary>
    private static Bitmap LoadBitmap(string path) {
      using(var file = new Bitmap(path))
        return new Bitmap(file);
    }

    public void SetBlink() {
      if(_blinkTimer.Enabled)
        return;
      _blinkTimer.Start();
    }

    /// <summary>
    /// When the held list equals the new one the rebuild is skipped, so repeated calls with the
    /// same messages leave the grid untouched.
    /// </summary>
    public void SetErrorMessages(List<Error> fehlerCode) {
      if(_fehlerList.Equals(fehlerCode))
        return;

      _fehlerList.Clear();
      _fehlerList.AddRange(fehlerCode);
      RenewErrorTable();
    }

    private void DgvFehler_SelectionChanged(object sender, EventArgs e) {
      DgvFehler.ClearSelection();
    }

    private void RenewErrorTable() {
      DgvFehler.Rows.Clear();
      _fehlerList.Sort();

      // Row 0 is a 10-pixel spacer with empty cells, and entry i goes to row i+1. With 3 entries,
      // RowCount becomes 4 and rows 1 to 3 hold them.
      DgvFehler.RowCount = _fehlerList.Count + 1;
      DgvFehler.Rows[0].Height = 10;
      for(var i = 0; i < _fehlerList.Count; i++) {
        DgvFehler.Rows[i+1].Cells[0].Value = _imageList.Images[(int) _fehlerList[i].Typ];
        DgvFehler.Rows[i+1].Cells[1].Value = _fehlerList[i].ErrorText;
        DgvFehler.Rows[i+1].Cells[1].ToolTipText = _fehlerList[i].ErrorText;
        // The Tag is compared by reference in Timer1_Tick, so a match depends on TypAusgabe
        // returning the same object there as here.
        DgvFehler.Rows[i+1].Cells[1].Tag = _fehlerList[i].Typ.TypAusgabe();
      }
      DgvFehler.Refresh();
    }

    /// <summary>
    /// Each SetBlink call gives one flash. The first tick sets matching rows to bold red; the
    /// second resets them to the normal font in black, stops the timer and leaves _blinkup true for
    /// the next start.
    /// </summary>
    private void Timer1_Tick(object sender, EventArgs e) {
      if(_blinkup) {
        _blinkup = false;
        for(var i = 0; i < DgvFehler.RowCount; i++) {
          var row = DgvFehler.Rows[i];
          // Only these four types are highlighted. Rows of any other type, and the spacer row with
          // its null Tag, keep their style.
          if(ReferenceEquals(row.Cells[1].Tag, ErrorType.DateiFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.SimulationsFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.FormularFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.DatenbankFehler.TypAusgabe())) {
            row.DefaultCellStyle.Font = GuiConfig.Instance.BoldFont;
            row.DefaultCellStyle.ForeColor = ProgramConfiguration.ColorsPV.Instance.RedFont;
          }
        }
      } else {
        _blinkup = true;
        _blinkTimer.Stop();
        for(var i = 0; i < DgvFehler.RowCount; i++) {
          var row = DgvFehler.Rows[i];
          if(ReferenceEquals(row.Cells[1].Tag, ErrorType.DateiFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.SimulationsFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.FormularFehler.TypAusgabe()) 
            || ReferenceEquals(row.Cells[1].Tag, ErrorType.DatenbankFehler.TypAusgabe())) {
            row.DefaultCellStyle.Font = GuiConfig.Instance.AlsavexFont;
            row.DefaultCellStyle.ForeColor = Color.Black;
          }
        }
      }
      DgvFehler.Refresh();
    }

    /// <summary>
    /// This handler also fires for rows added by setting RowCount, so the panel is resized after
    /// each rebuild.
    /// </summary>
    private void DgvFehler_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e) {
      FormMain.SetMeldungenHeight(PanelToResize);
    }

    protected override void Dispose(bool disposing) {
      if(disposing && (_components != null))
        _components.Dispose();
      base.Dispose(disposing);
    }

    private void InitializeComponent() {
      _components = new Container();
      var resources = new ComponentResourceManager(typeof(UcErrorBar));
      var dataGridViewCellStyle2 = new DataGridViewCellStyle();
      _imageList = new ImageList(_components);
      DgvFehler = new DataGridView();
      MeldungsColumn = new DataGridViewTextBoxColumn();
      ((ISupportInitialize) (DgvFehler)).BeginInit();
      SuspendLayout();
      // 
      // _imageList
      // 
      _imageList.ImageStream = ((ImageListStreamer) (resources.GetObject("_imageList.ImageStream")));
      _imageList.TransparentColor = Color.Transparent;
      _imageList.Images.SetKeyName(0, "");
      _imageList.Images.SetKeyName(1, "");
      _imageList.Images.SetKeyName(2, "");
      _imageList.Images.SetKeyName(3, "stop2-16x16.ico");
      // 
      // DgvFehler
      // 
      DgvFehler.AllowUserToAddRows = false;
      DgvFehler.AllowUserToDeleteRows = false;
      DgvFehler.AllowUserToResizeColumns = false;
      DgvFehler.AllowUserToResizeRows = false;
      DgvFehler.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      DgvFehler.ColumnHeadersVisible = false;
      DgvFehler.Columns.AddRange(new DataGridViewColumn[] {
                                                            MeldungsColumn});
      DgvFehler.Dock = DockStyle.Fill;
      DgvFehler.EnableHeadersVisualStyles = false;
      DgvFehler.Location = new Point(0, 0);
      DgvFehler.MultiSelect = false;
      DgvFehler.Name = "DgvFehler";
      DgvFehler.ReadOnly = true;
      DgvFehler.RowHeadersVisible = false;
      DgvFehler.RowTemplate.ReadOnly = true;
      DgvFehler.RowTemplate.Resizable = DataGridViewTriState.False;
      DgvFehler.SelectionMode = DataGridViewSelectionMode.CellSelect;
      DgvFehler.Size = new Size(952, 73);
      DgvFehler.TabIndex = 0;
      DgvFehler.TabStop = false;
      DgvFehler.RowsAdded += DgvFehler_RowsAdded;
      DgvFehler.SelectionChanged += DgvFehler_SelectionChanged;
      // 
      // MeldungsColumn
      // 
      dataGridViewCellStyle2.Padding = new Padding(10, 0, 0, 0);
      MeldungsColumn.DefaultCellStyle = dataGridViewCellStyle2;
      MeldungsColumn.HeaderText = "";
      MeldungsColumn.Name = "MeldungsColumn";
      MeldungsColumn.ReadOnly = true;
      MeldungsColumn.Resizable = DataGridViewTriState.False;
      MeldungsColumn.SortMode = DataGridViewColumnSortMode.NotSortable;
      MeldungsColumn.Width = 700;
      // 
      // UcErrorBar
      // 
      AutoScaleDimensions = new SizeF(96F, 96F);
      AutoScaleMode = AutoScaleMode.Dpi;
      Controls.Add(DgvFehler);
      Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
      Name = "UcErrorBar";
      Size = new Size(952, 73);
      ((ISupportInitialize) (DgvFehler)).EndInit();
      ResumeLayout(false);
    }
  }
}
