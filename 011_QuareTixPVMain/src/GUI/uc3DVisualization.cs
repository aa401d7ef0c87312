/*
 * Shows the results of the 3D planning step: a tree on the left and, on the right, one of three
 * panels chosen by the level of the selected node. LoadPage runs InitializePage, which sets
 * colours, draws the placeholder picture and sets captions, and then RefreshPage, which rebuilds
 * the tree and fills the summary labels from ModelClass.Instance and its Visual3DModel. The edit
 * button and the project picture start the external 3D editor, import its result and refresh the
 * page. Handlers of the area panel and the compass read SelectedModulareaOrDirectInput, so they
 * need a selected node below the root.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.WorkflowManager;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;

namespace QuareTix.PV.Main.GUI
{
    public partial class uc3DVisualization : Page
    {
        #region visual 3D
        /// <summary>
        /// Created in InitializePage and used by btnEdit_Click to reload or import the 3D data, so
        /// it is null until LoadPage has run.
        /// </summary>
        Visual3DXmlReader _visual3Dreader;
        /// <summary>
        /// Becomes true only when SetTextBoxesProm gets past its early return; while false,
        /// RefreshPage calls SetTextBoxesProm again.
        /// </summary>
        private bool _hasImageChanged;

        #endregion

        #region Konstruktoren
        public uc3DVisualization(string caption)
            : base(caption)
        {
            InitializeComponent();
        }

        #endregion

        #region Methoden

        /// <summary>
        /// Read from the singleton on every access, so it always reflects the model instance the
        /// application currently holds.
        /// </summary>
        private Visual3DModel Visual3DModel
        {
            get { return ModelClass.Instance.Visual3DModel; }
        }

        #region Methoden bezogen auf Page

        /// <summary>
        /// Must run before RefreshPage, because it creates the reader that the edit handler relies
        /// on.
        /// </summary>
        private void InitializePage()
        {
            base.LoadPage();
            _visual3Dreader = new Visual3DXmlReader();
            
            _leftPanelButtonsBottom.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            _tree3DLeftSplitContainer.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            _tree3DLeftSplitContainer.Panel1.BackColor = ColorsPV.Instance.BackGround;
            _tree3DLeftSplitContainer.Panel2.BackColor = ColorsPV.Instance.BackGround;
            picProject.BorderStyle = UIElementBorderStyle.None;
            picDegradation.BorderStyle = UIElementBorderStyle.None;

            AddNoProjecttext();
            _hasImageChanged = false;
            SetTextBoxesProm();
        }

        /// <summary>
        /// Draws the no-image text, horizontally centred at y = 300, on a copy of DefaultImage,
        /// then disposes the old default image and installs the copy in its place.
        /// </summary>
        private void AddNoProjecttext()
        {
            var bitmap = new Bitmap(picProject.DefaultImage);
            using (var graphics = Graphics.FromImage(bitmap))
            {
                graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                graphics.TextContrast = 0;
                graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
                // Alpha 180 of 255 draws the text slightly transparent over the image.
                var brushh = new SolidBrush(Color.FromArgb(180, SystemColors.ControlDarkDark));

                Font stringFont = GetAdjustedFont(graphics, bitmap.Width);
                SizeF labelSize = graphics.MeasureString(Properties.Resources.RS_Kein_Bild_vorhanden, stringFont);
                // Centres the text; for example, a bitmap 800 wide and text 500 wide give x = (800
                // - 500) / 2 = 150.
                float x = (bitmap.Width - labelSize.Width) / 2;
                graphics.DrawString(Properties.Resources.RS_Kein_Bild_vorhanden, stringFont, brushh, x, 300);
                brushh.Dispose();
                stringFont.Dispose();
            }
            // The old image can be disposed here because the Bitmap constructor has already copied
            // it into bitmap.
            if (picProject.DefaultImage != null)
            {
                picProject.DefaultImage.Dispose();
                picProject.DefaultImage = null;
            }
            picProject.DefaultImage = bitmap;
        }

        /// <summary>
        /// Grows the bold font in steps of 10, starting at 20, until the text is at least
        /// imageWidth - 100 wide, then returns one step smaller. For example, with width 600 the
        /// limit is 500; if sizes 20, 30 and 40 measure 300, 450 and 600, the loop stops at 40 and
        /// 30 is returned. The caller must dispose the returned font.
        /// </summary>
        private static Font GetAdjustedFont(Graphics graphics, int imageWidth)
        {
            int fontSize = 10;     
            SizeF textsize = new SizeF();
            do
            {
                fontSize += 10;
               Font font = new Font(TagReplacerPV.Instance.NoConvert, fontSize, FontStyle.Bold);
                textsize = graphics.MeasureString(Properties.Resources.RS_Kein_Bild_vorhanden, font);
                font.Dispose();
            } while (textsize.Width < imageWidth - 100);
            fontSize -= 10;
            return new Font(TagReplacerPV.Instance.NoConvert, fontSize, FontStyle.Bold);
        }

        /// <summary>
        /// Adds the degradation control once, wires the click on the module picture, and copies the
        /// field captions from the first module area, so at least one area must exist past the
        /// early return.
        /// </summary>
        private void SetTextBoxesProm()
        {
            if (Visual3DController.EmptyProjectAnd3D)
            return;
            if (rightPanelDegradation.Controls.Count == 0)
                rightPanelDegradation.Controls.Add(new ucDegradation { Dock = DockStyle.Fill });
            ModuleArea modulArea = ModelClass.Instance.PVModule.Modulfelder[0];
            // Removing before adding keeps a single handler, even though this runs on every
            // LoadPage.
            PicModulfeld.MouseClick -= PictureBox_MouseClick;
            PicModulfeld.MouseClick += PictureBox_MouseClick;
            labelModulflAnz.Text = modulArea.ModulanzahlDirekteEingabe.Caption;
            labelCaptorTilt.Text = modulArea.ModulneigungDirekteEingabe.Caption;
            labelOrientation.Text = modulArea.ModulausrichtungDirekteEingabe.Caption;
            label10.Text = modulArea.EinbausituationDirekteEingabe.Caption;
            _hasImageChanged = true;
        }

        /// <summary>
        /// Opens the module edit view for the area of the selected node; the picture sits in the
        /// area panel, which is shown for level-one nodes.
        /// </summary>
        void PictureBox_MouseClick(object sender, EventArgs e)
        {
            var viewLoader = new PVDBViewLoader();
            viewLoader.LoadPVModuleEditViewInfo(SelectedModulareaOrDirectInput.Modul);

        }

        public override void LoadPage()
        {
            InitializePage();
            
            RefreshPage();
        }


        /// <summary>
        /// Page nach dem erzeugen der 3D-Datenaktualisieren
        /// </summary>
        private void RefreshPage()
        {
            // InitializePage has already called SetTextBoxesProm, so this repeats it only when
            // that call returned early.
            if (!_hasImageChanged) SetTextBoxesProm();
            UpdateTreeAfter3D();
            SetTxtBoxes();
        }

        private void ShowHideFLGen(bool IsVisioible)
        {
            // Row 9 holds the cable-loss labels; a height of 20 shows the row and 0 collapses it.
            tableLayoutPanel3.RowStyles[9].Height = IsVisioible ? 20 : 0;
            lbAnzversch.Visible = IsVisioible;
            tbFLGen.Visible = IsVisioible;
        }
        private void SetTxtBoxes()
        {

            // The as cast leaves the picture empty when the screenshot is not an Image.
            picProject.Image = (Visual3DModel.ProjScreenShot as Image);

            string anzModGe = Visual3DModel.AnzPVModuleGes.Value.ToString();
            {
                string anzModUnverschaltet = Visual3DModel.AnzPVModuleUnverschaltet.Value.ToString();
                // With 120 modules in total and 8 unconnected, the text reads "120/8 (…)" followed
                // by the resource label; otherwise only "120".
                lbAnzMod.Text = Visual3DModel.HasUnverschalteteModule
                                 ? String.Format("{0}/{1} ({2})",
                                                anzModGe, anzModUnverschaltet,
                                                Properties.Resources.RS_UnverschaltModule)
                                 : anzModGe;
            }
            lbAnzMod2.Text = Visual3DModel.AnzBelegterFL.Value.ToString();
            lbGenLeistg.Text = ModelClass.Instance.PVModule.GeneratorleistungText;
            lbAnzWR.Text = ModelClass.Instance.InverterData.AnzahlWR.ToString();
            // RelativeKabelVerluste is a fraction, so 0.03456 becomes 3.46 after multiplying by
            // 100 and rounding to 2 places.
            lbAnzversch.Text = String.Format(Properties.Resources.RS_Leitungsverluste0 + "{0}" + Properties.Resources.RS_Unit_Percent, (Visual3DModel.RelativeKabelVerluste * 100).Round(2));

            bool isverschaltet = ModelClass.Instance.InverterData.Verschaltungen.Count != 0;
            // The grid panel is visible only when at least one connection exists.
            panelPowerGrid.Visible = isverschaltet;
            ShowHideFLGen(Visual3DController.HasKabel);
        }

        #region Methoden bezogen auf das Tree
        private void UpdateTreeAfter3D()
        {
            // The tree is rebuilt from scratch, so nodes from an earlier import disappear.
            tree.Nodes.Clear();
            tree.Override.SelectionType = SelectType.Default;

            //Änderung: Root-Knoten ist das 3D-flgelement. Darunter hängen erst die Modulflchen.
            var rootNode = tree.Nodes.Add(@"0");
            // The column set keys must match the ones declared in InitializeComponent,
            // "Modulfelder" and "Simulationsparameter".
            rootNode.Override.ColumnSet = tree.ColumnSettings.ColumnSets["Modulfelder"];
            rootNode.Cells[0].Appearance.Image = Images._3d;
            rootNode.Cells[0].Value = Properties.Resources.RS_3D_Visualisierung;
            rootNode.Tag = rootNode.Cells[0].Value;

            rootNode.Override.NodeStyle = NodeStyle.Default;
            rootNode.Expanded = true;
            rootNode.Selected = true;

            // One counter numbers both area nodes and their loss nodes, so sibling keys stay
            // unique. Counting starts at 1 because the root already uses key "0".
            int key = 1;
            foreach (var modulArea in ModelClass.Instance.PVModule.Modulfelder)
            {
                var caption = modulArea.ModulflaechenName;
                var nodeLvl2 = rootNode.Nodes.Add(key.ToString(), caption);
                nodeLvl2.Override.ColumnSet = tree.ColumnSettings.ColumnSets["Modulfelder"];
                nodeLvl2.Cells[0].Appearance.Image = Images.modulflaeche;
                nodeLvl2.Cells[0].Value = caption;
                nodeLvl2.Expanded = true;
                // The Tag carries the ModuleArea, which ShowValues and
                // SelectedModulareaOrDirectInput read back later.
                nodeLvl2.Tag = modulArea;
                key++;

                // Loss nodes exist only with the economy option, and their Tag stays unset, so
                // code for level-two nodes reads the parent's Tag.
                if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
                {
                    UltraTreeNode nodeLvl3 = nodeLvl2.Nodes.Add(key.ToString(), Properties.Resources.RS_Verluste);
                    nodeLvl3.Override.ColumnSet = tree.ColumnSettings.ColumnSets["Simulationsparameter"];
                    nodeLvl3.Cells[0].Value = Properties.Resources.rs_Moduldegradation;
                    key++;
                }
            }
            tree.Nodes[0].Selected = true;

            // Selecting in code does not refresh the panels, because tree_AfterSelect ignores
            // selections made while the tree lacks focus; the root panel is therefore shown
            // directly.
            ShowVisualisierung(0);

            GuiConfig.SizeUltraTree(tree);
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            // Disabling the button for the whole import guards against a second click starting the
            // editor again.
            if (!btnConvertInTree.Enabled) return;//ausgegraut

            btnConvertInTree.Enabled = false;
           
            // A negative result reloads the 3D data, and the method stops unless the 3D view
            // reports a saved state; otherwise it goes straight on to the import.
            if ((Visual3DViewLoader.Start3D(false, FormMain.StaticHandle3D)) < 0)
            {
              
                _visual3Dreader.ReloadVisual3D();
                if (!Visual3DViewLoader.IsSaved)
                { btnConvertInTree.Enabled = true;
                return;
                }
            }

            Cursor = ColorsPV.Instance.GardazoWaitCursor;

            _visual3Dreader.Read3DAndImportToPVSOL();
            // Copied after the import, so that module areas created by the import also get the
            // degradation parameters.
            ModelClass.Instance.PVModule.CopyDegradationSimulationParam();

            RefreshPage();

            FormMain.StaticPresenter.SetMainFormText();
            UpdateStatus();
            ErrorController.Instance.CollectErrorsAndSend();
            btnConvertInTree.Enabled = true;
           
            Cursor = Cursors.Default;
        }

        private void tree_AfterSelect(object sender, SelectEventArgs e)
        {
            // Skips selections made while the tree is unfocused, such as the one made in
            // UpdateTreeAfter3D.
            if (!tree.Focused)
                return;
            if (e.NewSelections.Count == 0)
                return;
            UltraTreeNode node = tree.SelectedNodes[0];
            ShowVisualisierung(node.Level);
            ShowValues(node);
        }

        /// <summary>
        /// For levels 0 to 2 exactly one panel is visible; any other level hides all three.
        /// </summary>
        private void ShowVisualisierung(int level)
        {
            ptbVisualisierung.Visible = level == 0;
            ptb3DView.Visible = level == 1;
            rightPanelDegradation.Visible = level == 2;
        }

        private void ShowValues(UltraTreeNode node)
        {
            if (node.Level == 0)
            { 
                SetTxtBoxes();
            }
            else if (node.Level == 1)
            {
                    Show3DViewValues(node.Tag as ModuleArea);
            }

            if(node.Level == 2)
            {
                // Passes the parent node, because loss nodes carry no ModuleArea in their Tag.
                UcDegradationvalues(node.Parent);
            }
        }

        /// <summary>
        /// Zeigt die Modulparameter
        /// </summary>
        private void Show3DViewValues(ModuleArea modulFL)
        {
            tbFLName.Text = modulFL.Modul.TypenText();
            FLInfo.SetToolTip(tbFLName, modulFL.Modul.TypenText());
            tbModulLeistung.Text = modulFL.Modul.LeistungsText();
            tbAnzMod1FL.Text = modulFL.UsedModulAnzahl.ToString();
            tbInstallSituation.Text = modulFL.GetEinbausituation();
            tbAusrichtung.Text = modulFL.UsedModulausrichtungAndUnit;
            // The hemisphere flag from the meteo data is passed along with the orientation to
            // AusrichtungToAzimut.
            int azimut = modulFL.AusrichtungToAzimut(modulFL.UsedModulausrichtung, ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
            tbAzimut.Text = Properties.Resources.RS_Azimut + ": " + azimut + Properties.Resources.RS_Degree;
            tbNeigung.Text = modulFL.UsedModulneigungAndUnit;
            tbGenerator.Text = Properties.Resources.RS_Leistung + ":  " + modulFL.GeneratorleistungText;
            // Refresh triggers ptb3DView_Paint, which redraws the compass for the newly selected
            // area.
            panelCompass.Refresh();

            if (Visual3DModel.ScrShotsProModulFL != null && Visual3DModel.ScrShotsProModulFL.Length > 0)
            {
                // Screenshots are indexed by the area's position in the module list; -1 leaves the
                // previous image in place.
                var modulFlIndex = ModelClass.Instance.PVModule.GetModulFeldIndexInList(modulFL.ModulfeldId);
                if (modulFlIndex == -1)
                    return;
                var modulFLImage = Visual3DModel.ScrShotsProModulFL[modulFlIndex];
                // The old image is disposed first, so a missing or locked file below leaves the
                // picture empty.
                if (picDegradation.Image != null)
                {
                    (picDegradation.Image as Bitmap).Dispose();
                    picDegradation.Image = null;
                }

                if (!File.Exists(modulFLImage)) return;
                if (FileFunctions.FileInUse(modulFLImage)) return;
                // Copying into a new Bitmap lets the using block release the file, which a Bitmap
                // loaded from a path keeps open.
                using (var bitmap = new Bitmap(modulFLImage))
                {
                    var image = new Bitmap(bitmap);
                    picDegradation.Image = image;
                }

            }
        }

        void UcDegradationvalues(UltraTreeNode node)
        {

            // Creates the degradation control lazily, in case SetTextBoxesProm returned early
            // before adding it.
            if (rightPanelDegradation.Controls.Count == 0)
            {
                rightPanelDegradation.Controls.Add(new ucDegradation{ Dock = DockStyle.Fill});

            }

            var matchingControl = rightPanelDegradation.Controls[0] as ucDegradation;
            matchingControl.Load(node.Tag as ModuleArea);

        }

        private ModuleArea SelectedModulareaOrDirectInput
        {
            get
            {
                // Requires a selected node. A level-one node supplies its own Tag and any other
                // node its parent's Tag; the result is null when that Tag is not a ModuleArea.
                UltraTreeNode node = tree.SelectedNodes[0];
                object parentValue = node.Level == 1 ? node.Tag : node.Parent.Tag as object;
                return parentValue as ModuleArea;
            }

        }

        private void ptb3DView_Paint(object sender, PaintEventArgs e)
        {
            // The orientation is stored in degrees and converted to radians before
            // Compass.DrawCompass receives it as a float.
            double deg = MathHelpMeth.DegToRad(SelectedModulareaOrDirectInput.UsedModulausrichtung);
            Compass.DrawCompass(deg.ToFloat(), sender as Panel, e, ColorsPV.Instance);
        }


        #region Events

        private void lbVerlustefaktoren_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Opens a modal loss dialog with the selected area's simulation parameters and the
            // area's name.
            var fmrVerluste = new FormVerlustePV(SelectedModulareaOrDirectInput.Simulationsparameter, SelectedModulareaOrDirectInput.ModulflaechenName);
            fmrVerluste.ShowDialog();

        }

        #endregion
        #endregion

        #endregion

        private void picVseller_Click(object sender, EventArgs e)
        {
            Visual3DViewLoader.ShowSystemCheck();
        }
        #endregion


    }
}
