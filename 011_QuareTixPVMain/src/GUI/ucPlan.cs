/*
 * A workflow page that shows the rendered plan in a scrollable picture box and exports it as DXF,
 * bitmap or PDF. LoadPage creates the presenter before LoadPlanSettings runs, because the settings
 * and the first ShowPlan both go through it. The frame, legend and paper-size choices are read
 * from IniObj.Instance.Schaltplan and written back to it whenever they change. ShowPlan renders at
 * the panel's size, while PDF export re-renders at paper scale and leaves the presenter sized for
 * the page until the next redraw.
 */
using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using QuareTix.Common;
using QuareTix.PV.Main.Plan;
using Infragistics.Win.UltraWinEditors;
using QuareTix.PV.Main.ProgramConfiguration;
using PdfSharp.Pdf;
using PdfSharp.Drawing;
using PdfSharp;
using System.ComponentModel;

namespace QuareTix.PV.Main.GUI {
    public partial class ucPlan : WorkflowManager.Page {
        /// <summary>
        /// Last panel size that was drawn, so that a Resize event only redraws when the width or
        /// height really changed.
        /// </summary>
        private int oldWidth;
        private int oldHeight;
        /// <summary>
        /// Stays null until LoadPage runs, so no handler that uses it may fire before then.
        /// </summary>
        private IPlanPresenter planPresenter;

        public ucPlan(string caption)
            : base(caption) {
            InitializeComponent();
        }

        public override void LoadPage() {

            base.LoadPage();

            pictbxSchaltplan.BorderStyle = UIElementBorderStyle.None;
            drawingPanel.Appearance.BorderColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            planPresenter = new PlanPresenter();
            LoadPlanSettings();
        }

        #region Oberflaeche ansteuern

        private void LoadPlanSettings() {
            // Taken before the checkboxes are set, so that a Resize raised during loading sees no
            // change in size.
            oldWidth = drawingPanel.Width;
            oldHeight = drawingPanel.Height;
            //Oberfläche aller Elemente anpassen: Setzt die Checkboxen auf den gespeicherten Stand

            checkBoxMitZR.Checked = SchaltplanConfig.MitZeichungsRahmen;
            planPresenter.MitZeichungsrahmen = SchaltplanConfig.MitZeichungsRahmen;

            // Setting Checked raises CheckedChanged, so MitLegendeAnzeigen may already redraw
            // here. The frame checkbox listens to Click, which a programmatic change does not
            // raise.
            checkBoxMitBezeichnung.Checked = SchaltplanConfig.MitLegende;
            planPresenter.MitLegende = SchaltplanConfig.MitLegende;

            // Raises SelectedIndexChanged, which writes the same value back. The combo box has
            // five items, so a stored value above 4 throws ArgumentOutOfRangeException.
            cmbPaperFormat.SelectedIndex = SchaltplanConfig.PaperSize;
            ShowPlan(); //entspricht: Refresh
        }

        /// <summary>
        /// Every read goes to the shared settings object, so a write here is seen by every other
        /// user of it.
        /// </summary>
        private IniObj.SchaltplanConfig SchaltplanConfig {
            get { return IniObj.Instance.Schaltplan; }
        }

        private void ShowPlan() {
            // Leaves 24 pixels of the panel width free, and 38 pixels of height below, for border
            // and scrollbar. For example, a panel 600 pixels high with 400 pixels of content gives
            // a bitmap height of 562, so the image always fills the visible area.
            planPresenter.PaintElements(drawingPanel.Width - 24);
            planPresenter.HeightBitmap = Math.Max(planPresenter.HeightBitmap, drawingPanel.Height - 38);
            // The old image is captured first and disposed only after the new one is assigned, so
            // the box never shows a disposed bitmap.
            var oldImage = pictbxSchaltplan.Image as IDisposable;
            pictbxSchaltplan.Image = planPresenter.PaintSchaltplan();
            if (oldImage != null) {
                oldImage.Dispose();
            }
        }

        private void btnCreateDXF_Click(object sender, EventArgs e) {
            // Uses the model's file name, or else the adjusted project title, and puts .dxf on it.
            // For example, "Anlage.qtx" becomes "Anlage.dxf".
            string fname = Path.ChangeExtension(ModelClass.Instance.FileName != null
                                                    ? Path.GetFileNameWithoutExtension(ModelClass.Instance.FileName)
                                                    : FileFunctions.AdjustPath(
                                                        ModelClass.Instance.ProjectData.Projekttitel.Value), "dxf");
            SaveFileDialog dlg = FileDialogFactory.GetSaveFileDialog(Properties.Resources.RS_DialogDxfFile, fname);
            if (dlg.ShowDialog() != DialogResult.OK) {
                return;
            }

            try {
                // The finally block restores the cursor even when an export throws.
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                // FilterIndex starts at 1: the first filter exports DXF, the second exports a
                // bitmap, and any other index exports nothing.
                if (dlg.FilterIndex == 1) {
                    planPresenter.ExportToDxf(dlg.FileName);
                }
                if (dlg.FilterIndex == 2) {
                    planPresenter.ExportToBitmap(dlg.FileName);
                }
            }
            finally {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Behandelt das Event, wenn das Formular skaliert wird.
        /// Dabei wird die Skalierung der PictureBox angepasst.
        /// </summary>
        private void SchaltplanGroesseAendern(object sender, System.EventArgs e) {
            // Returns without updating oldWidth and oldHeight, so the next allowed resize still
            // sees the change.
            if (!this.CanResize) return;
            if ((oldWidth != drawingPanel.Width) || (oldHeight != drawingPanel.Height)) {
                oldWidth = drawingPanel.Width;
                oldHeight = drawingPanel.Height;
                ShowPlan();
            }
        }

        /// <summary>
        /// Behandelt das Event, wenn die Checkbox "Mit Zeichnungsrahmen" gecheckt wird.
        /// Der Schaltplan kann jetzt auch mit Zeichnungsrahmen im Template angezeigt werden. 
        /// </summary>
        private void MitZeichnungsrahmenAnzeigen(object sender, System.EventArgs e) {
            // Writes to the shared settings first, so the choice survives when the page is loaded
            // again.
            this.SchaltplanConfig.MitZeichungsRahmen = checkBoxMitZR.Checked;
            planPresenter.MitZeichungsrahmen = checkBoxMitZR.Checked;
            ShowPlan();
        }

        /// <summary>
        /// Behandelt das Event, wenn die Checkbox "Mit Legende" gecheckt wird.
        /// Der Schaltplan kann jetzt auch mit Legende im Template angezeigt werden. 
        /// </summary>
        private void MitLegendeAnzeigen(object sender, System.EventArgs e) {
            this.SchaltplanConfig.MitLegende = checkBoxMitBezeichnung.Checked;
            planPresenter.MitLegende = checkBoxMitBezeichnung.Checked;
            ShowPlan();
        }

        /// <summary>
        /// Handles contextmenu event
        /// Puts contents of picturebox in clipboard
        /// </summary>
        private void contextMenuStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e) {
            // This copies the image currently shown, so it has the on-screen size and not the
            // export size. The clipboard gets its own copy, since a redraw disposes the one shown.
            Clipboard.SetDataObject(new Bitmap((Image)pictbxSchaltplan.Image));
        }

        /// <summary>
        /// Only stores the index and does not redraw, since the paper size is used only by the PDF
        /// export.
        /// </summary>
        private void cmbPaperFormat_SelectedIndexChanged(object sender, EventArgs e) {
            this.SchaltplanConfig.PaperSize = cmbPaperFormat.SelectedIndex;
        }

        /// <summary>
        /// Maps 0 to A4 and so on up to 4 for A0. Any other value, including a negative one, also
        /// gives A0.
        /// </summary>
        private PageSize Format() {
            return SchaltplanConfig.PaperSize == 0 ? PageSize.A4
                : SchaltplanConfig.PaperSize == 1 ? PageSize.A3
                : SchaltplanConfig.PaperSize == 2 ? PageSize.A2
                : SchaltplanConfig.PaperSize == 3 ? PageSize.A1
                : PageSize.A0;
        }

        /// <summary>
        /// Scales the A4 base size of 3508 by 2481 pixels. Index 1 (A3) multiplies by 1.41, giving
        /// a width of 4946.28. Indices 2 to 4 double it, giving 7016. Index 0 and all other values
        /// keep the base size.
        /// </summary>
        private float ScaleFactor(float size) {
            if (SchaltplanConfig.PaperSize == 1) {
                return Convert.ToSingle(size * 1.41);
            }
            if (SchaltplanConfig.PaperSize == 2 || SchaltplanConfig.PaperSize == 3 || SchaltplanConfig.PaperSize == 4) {
                return size * 2f;
            }
            return size;
        }

        /// <summary>
        /// Behandelt das Event, wenn der PDF Button geklickt wird.
        /// </summary>
        private void pdfButton_Click(object sender, EventArgs e) {
            
            string fname = Path.ChangeExtension(ModelClass.Instance.FileName != null
                                                    ? Path.GetFileNameWithoutExtension(ModelClass.Instance.FileName)
                                                    : FileFunctions.AdjustPath(ModelClass.Instance.ProjectData.Projekttitel.Value), "pdf");
            var dlg = FileDialogFactory.GetSaveFileDialog(Properties.Resources.RS_Dialog_PDF, fname);
            // Keeps the dialog open while the chosen file is locked, so the user can pick another
            // name instead of failing on save.
            dlg.FileOk += delegate(Object sndr, CancelEventArgs ev) {
                string path = ((SaveFileDialog)sndr).FileName;
                if (FileFunctions.IsFileLocked(path)) {
                    ev.Cancel = true;
                    MessageBox.Show(Properties.Resources.RS_DateiGeoeffnet);
                }
            };
            if (dlg.ShowDialog() != DialogResult.OK) {
                return;
            }

            try {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

                var document = new PdfDocument();
                PdfPage page = document.AddPage();
                // The size is set before the orientation, so landscape swaps the chosen format's
                // width and height.
                page.Size = Format();
                page.Orientation = PdfSharp.PageOrientation.Landscape;
                XGraphics xgfx = XGraphics.FromPdfPage(page);

                // Re-renders at paper scale, which replaces the on-screen sizing until ShowPlan
                // runs again.
                planPresenter.PaintElements(ScaleFactor(3508f));
                planPresenter.HeightBitmap = ScaleFactor(2481f);

                using(Bitmap b = planPresenter.PaintSchaltplan()) {

                    // Because DrawImage is given no size, the resolution sets the drawn size. For
                    // A1, 7016 pixels at 212 dpi is about 33.1 inches, which is 2383 points, close
                    // to the A1 landscape width. For A0, 7016 pixels at 150 dpi is about 3368
                    // points.
                    if (SchaltplanConfig.PaperSize == 3) {
                        b.SetResolution(212, 212);
                    }
                    if (SchaltplanConfig.PaperSize == 4) {
                        b.SetResolution(150, 150);
                    }
                    // Speichert die Bitmap im Memorystream
                    var ms = new MemoryStream();
                    // Re-encodes the bitmap as JPEG. The stream is rewound before PDFsharp reads
                    // it, because Image.FromStream leaves the position moved.
                    b.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);
                    // Laedt den Memorystream in ein neues Bild
                    Image img = Image.FromStream(ms);
                    // Weist dem Dokument das neue Bild zu (PDFsharp liest es aus dem Stream)
                    ms.Position = 0;
                    xgfx.DrawImage(XImage.FromStream(ms), 0, 0);
                    // Nun kann das "alte" Bild und der Memorystream entsorgt werden.
                    img.Dispose();
                    ms.Dispose();
                }

                // Set after the only drawing call.
                xgfx.SmoothingMode = XSmoothingMode.AntiAlias;

                // ... schlussendlich das Dokument speichern.
                document.Save(dlg.FileName);
                try {
                    // Opens the saved PDF with the associated program. If that fails, the error is
                    // ignored, because the file has already been written.
                    System.Diagnostics.Process.Start(dlg.FileName);
                }
                catch { };

            }
            finally {
                Cursor.Current = Cursors.Default;
            }
        }

        #endregion
    }
}
