/*
 * Shows status content from an IStatusReporter as a grid of icon, label and value cells, split
 * into sections with a bold heading and groups that can be expanded or collapsed. updateContent
 * snapshots the current content, takes fresh content from the reporter, carries each group's
 * IsExpanded over by Id, and rebuilds the grid through setContent. setContent, loadToGrid and
 * setGroup share the currentRowIndex cursor to fill rows in order. Headings are painted across the
 * whole row by the CellPainting handler. The minimize and restore buttons flip a visibility flag
 * in IniObj and notify the host through ToggleStatusPannel.
 */
namespace QuareTix.PV.Main.WorkflowManager
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using QuareTix.Common;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Main.ProgramConfiguration;
    using Infragistics.Win.Misc;
    
    public class StatusPanel : UserControl, IUpdateStatus
    {
        #region private fields
        
        private const int ImageColumnIndex = 0;
        
        private const int TextColumnIndex = 1;
        
        private const int ValueColumnIndex = 2;
        
        /// <summary>
        /// Used both as the width of the icon column and as the height of the spacer row 0 that
        /// setContent sets.
        /// </summary>
        private const int ImageColumnWidth = 20;
        
        private readonly IStatusReporter reporter;
        
        /// <summary>
        /// Row cursor shared by setContent, loadToGrid and setGroup; each one increments it before
        /// writing, so it always points at the last row written.
        /// </summary>
        private int currentRowIndex;
        
        /// <summary>
        /// Top visible row, recorded by the Scroll handler and reset to 0 by setContent;
        /// CellPainting uses it to place heading text, and the click handler uses it to restore the
        /// scroll position.
        /// </summary>
        private int firstDisplayedRowIndex;

        private IContainer components = null;

        private DataGridView dataGridViewStatus;

        private ImageList imageListButtons;

        private UltraButton ultraButtonMinimize;

        private UltraButton ultraButtonRestore;

        private Font headerFont;

        private Font regularFont;
        #endregion

        /// <summary>
        /// Passing false and true to toggleStatusPannel applies the stored visibility flag without
        /// flipping it and without loading content, so the grid stays empty until UpdateStatus or a
        /// toggle runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public StatusPanel(IStatusReporter aReporterContent)
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);

            BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
            this.dataGridViewStatus.BackgroundColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
            // A transparent selection colour, together with the SelectionChanged handler, keeps
            // rows from looking selected.
            this.dataGridViewStatus.DefaultCellStyle.SelectionBackColor = Color.Transparent;
            this.dataGridViewStatus.AlternatingRowsDefaultCellStyle.SelectionBackColor = Color.Transparent;
            this.dataGridViewStatus.DefaultCellStyle.BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
            this.dataGridViewStatus.AlternatingRowsDefaultCellStyle.BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;

            // Loads the base image plus its _Over and _Press variants where those files exist;
            // missing files leave the designer images in place.
            SetButtonImage(this.ultraButtonMinimize, ConfigInfo.ImagePfeilAufPath);
            SetButtonImage(this.ultraButtonRestore, ConfigInfo.ImagePfeilZuPath);

            this.reporter = aReporterContent;

            toggleStatusPannel(false, true);
        }
        
        public IUpdateStatus StatusInterface
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this;
            }
        }
        
        /// <summary>
        /// Called from toggleStatusPannel on every toggle, before the buttons and grid change
        /// visibility; it is still null during the constructor's call.
        /// </summary>
        public Action ToggleStatusPannel
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get;

            [MethodImpl(MethodImplOptions.NoInlining)]
            set;
        }

        protected override CreateParams CreateParams
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                CreateParams createParams = base.CreateParams;
                // Sets WS_EX_COMPOSITED so Windows paints the control and its children
                // double-buffered, which reduces flicker while the grid is rebuilt.
                createParams.ExStyle |= 0x02000000;
                return createParams;
            }
        }

        /// <summary>
        /// Keyed by section; in each list, setContent takes entry 0's Text1 as the heading, and
        /// loadToGrid renders the entries after it.
        /// </summary>
        private Dictionary<string, List<IRow>> Content
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get;
            
            [MethodImpl(MethodImplOptions.NoInlining)]
            set;
        }

        /// <summary>
        /// Snapshot of the previous Content, used only to carry each group's IsExpanded flag into
        /// new content.
        /// </summary>
        private Dictionary<string, List<IRow>> OldContent
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get;
            
            [MethodImpl(MethodImplOptions.NoInlining)]
            set;
        }
        
        /// <summary>
        /// Rebuilds the grid whether or not the panel is currently shown.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void UpdateStatus()
        {
            updateContent();
        }

        /// <summary>
        /// Also disposes the fonts that setHeaderText and setRegularRow create lazily.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }

            if (disposing && this.headerFont != null)
            {
                this.headerFont.Dispose();
            }

            if (disposing && this.regularFont != null)
            {
                this.regularFont.Dispose();
            }

            base.Dispose(disposing);
        }

        #region private methods

        /// <summary>
        /// For each key found in both dictionaries, every Group in the new list takes IsExpanded
        /// from the old Group with the same Id; plain rows are ignored. Example: if old group 3 was
        /// collapsed and the reporter returns group 3 expanded, it is shown collapsed.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void updateStatusFromOldContent()
        {
            if (OldContent == null)
            {
                return;
            }

            foreach (var rowElement in Content)
            {
                foreach (var oldRowElement in OldContent)
                {
                    if (rowElement.Key != oldRowElement.Key)
                    {
                        continue;
                    }

                    foreach (var newRow in rowElement.Value)
                    {
                        foreach (var oldRow in oldRowElement.Value)
                        {
                            if (!(oldRow is Group) || !(newRow is Group))
                            {
                                continue;
                            }

                            var oldGroup = oldRow as Group;

                            if (oldGroup.Id == (newRow as Group).Id)
                            {
                                (newRow as Group).IsExpanded = oldGroup.IsExpanded;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the snapshot from new Group and Row objects, so toggling IsExpanded on the live
        /// content does not change it; group child lists are shared, not copied. On the first
        /// update newContent is null and the snapshot stays empty.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void copyContentFromOld(IDictionary<string, List<IRow>> copyContent, Dictionary<string, List<IRow>> newContent)
        {
            if (newContent == null)
            {
                return;
            }

            foreach (var groupedContent in newContent)
            {
                var newList = new List<IRow>();

                foreach (var row in groupedContent.Value)
                {
                    if (row is Group)
                    {
                        var group = row as Group;
                        var newGroup = new Group(group.Text1, group.Text2, group.IsExpanded, group.Id)
                        {
                            Content = group.Content
                        };

                        newList.Add(newGroup);
                    }
                    else
                    {
                        newList.Add(new Row(row.Text1, row.Text2));
                    }
                }

                copyContent.Add(groupedContent.Key, newList);
            }
        }

        /// <summary>
        /// Gives an upper bound on the rows setContent writes, which RowCount must meet before rows
        /// are indexed. Each section takes one more row than its list count: heading, its entries,
        /// then a spacer. Children of every group are counted even when collapsed, plus 4 extra.
        /// Example: a heading, a row and a group with 3 children gives 1 + 3 + 3 + 4 = 11 rows.
        /// Expanded, the data reaches index 7; collapsed, it reaches index 4, and the remaining
        /// rows stay blank.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private int sumRows(ICollection<KeyValuePair<string, List<IRow>>> aContent)
        {
            int result = aContent.Count;

            foreach (var keyValuePair in aContent)
            {
                result += keyValuePair.Value.Count;
                result = keyValuePair.Value.OfType<Group>().Aggregate(result, (current, group) => current + group.Content.Count);
            }

            result += 4;

            return result;
        }
        
        /// <summary>
        /// toggled flips the stored flag, and init skips loading content. Hiding only changes
        /// visibility and leaves the grid rows in place.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void toggleStatusPannel(bool toggled, bool init)
        {
            if (toggled)
            {
                IniObj.Instance.ProgramGUIConfig.StatusAnzeigen = !IniObj.Instance.ProgramGUIConfig.StatusAnzeigen;
            }

            var status = IniObj.Instance.ProgramGUIConfig.StatusAnzeigen;

            if (ToggleStatusPannel != null)
            {
                ToggleStatusPannel();
            }

            this.ultraButtonRestore.Visible = !status;
            this.ultraButtonMinimize.Visible = status;
            this.dataGridViewStatus.Visible = status;

            if (status && !init)
            {
                updateContent();                
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void setColumnWidth()
        {
            if (this.dataGridViewStatus == null)
            {
                return;
            }

            // Returns until setContent has created the columns, because the designer grid starts
            // with none.
            if (this.dataGridViewStatus.Columns.Count <= 2)
            {
                return;
            }

            // Uses the control's width. Example: Width 220 leaves 200, so column 1 gets 80 and
            // column 2 gets 120.
            int gesamtWidth = this.Width - ImageColumnWidth;
            this.dataGridViewStatus.Columns[0].Width = ImageColumnWidth;
            this.dataGridViewStatus.Columns[1].Width = Convert.ToInt32(gesamtWidth * 0.4);
            this.dataGridViewStatus.Columns[2].Width = Convert.ToInt32(gesamtWidth * 0.6);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void setContent()
        {
            // Every rebuild clears the grid and scrolls it to the top, so firstDisplayedRowIndex
            // goes back to 0.
            this.dataGridViewStatus.Columns.Clear();
            this.dataGridViewStatus.Rows.Clear();
            firstDisplayedRowIndex = 0;
            
            this.dataGridViewStatus.ColumnCount = 3;
            this.dataGridViewStatus.RowCount = sumRows(Content);

            var column = new DataGridViewImageColumn { DefaultCellStyle = { NullValue = null } };
            // Inserting the image column at index 0 moves the three text columns to 1–3; label and
            // value go into cells 1 and 2.
            this.dataGridViewStatus.Columns.Insert(0, column);
            this.dataGridViewStatus.Columns[2].DefaultCellStyle.ForeColor = SystemColors.ControlDarkDark;
            
            currentRowIndex = 0;

            setColumnWidth();

            this.dataGridViewStatus.Rows[currentRowIndex].Height = ImageColumnWidth;
            foreach (var element in Content)
            {
                currentRowIndex++;

                // The heading goes into ErrorText rather than Value, so only CellPainting draws
                // it, across the full row.
                this.dataGridViewStatus.Rows[currentRowIndex].Cells[1].ErrorText = element.Value[0].Text1;
                setHeaderText(this.dataGridViewStatus.Rows[currentRowIndex]);
                loadToGrid(element.Value);
                // Leaves the row after each section blank as a spacer.
                currentRowIndex++;
            }
        }

        /// <summary>
        /// The group's own text is already written by loadToGrid. The Group in the icon cell's Tag
        /// is what the click and mouse-move handlers check, and children take rows only when the
        /// group is expanded.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void setGroup(Group toBeloadedGroup)
        {
            setRegularRow(this.dataGridViewStatus.Rows[currentRowIndex]);
            this.dataGridViewStatus.Rows[currentRowIndex].Cells[0].Value = toBeloadedGroup.IsExpanded ? QuareTix.PV.Main.Images.collapse : QuareTix.PV.Main.Images.expand;
            this.dataGridViewStatus.Rows[currentRowIndex].Cells[0].Tag = toBeloadedGroup;
            if (!toBeloadedGroup.IsExpanded)
            {
                return;
            }
                    
            foreach (Row row in toBeloadedGroup.Content)
            {
                currentRowIndex++;

                this.dataGridViewStatus.Rows[currentRowIndex].Cells[1].Value = row.Text1;
                this.dataGridViewStatus.Rows[currentRowIndex].Cells[2].Value = row.Text2;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void loadToGrid(IList<IRow> toBeLoaded)
        {
            // Skips the heading entry by IndexOf, so any later entry that Equals the first one is
            // skipped as well.
            foreach (var element in toBeLoaded.Where(kvp => toBeLoaded.IndexOf(kvp) != 0))
            {
                currentRowIndex++;

                this.dataGridViewStatus.Rows[currentRowIndex].Cells[1].Value = element.Text1;
                this.dataGridViewStatus.Rows[currentRowIndex].Cells[2].Value = element.Text2;

                if (element is Group)
                {
                    setGroup(element as Group);
                }
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]        
        private void SetButtonImage(UltraButtonBase button, string aImagePath)
        {
            var fileInfo = new FileInfo(aImagePath);
            string fileExtension = fileInfo.Extension;
            if (File.Exists(aImagePath))
            {
                button.Appearance.Image = new Bitmap(aImagePath);
            }
            // Example: arrow.png becomes arrow_Over.png and then arrow_Press.png.
            string buttonImagePath = aImagePath.Replace(fileExtension, "_Over" + fileExtension);
            if (File.Exists(buttonImagePath))
            {
                button.HotTrackAppearance.Image = new Bitmap(buttonImagePath);
            }
            buttonImagePath = aImagePath.Replace(fileExtension, "_Press" + fileExtension);
            if (File.Exists(buttonImagePath))
            {
                button.PressedAppearance.Image = new Bitmap(buttonImagePath);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]        
        private void setHeaderText(DataGridViewBand aRowtoFormat)
        {
            // Created once from the grid's font at first use and reused for every heading row.
            if (this.headerFont == null)
            {
                this.headerFont = new Font(this.dataGridViewStatus.Font, FontStyle.Bold);
            }

            aRowtoFormat.DefaultCellStyle.Font = this.headerFont;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]        
        private void setRegularRow(DataGridViewBand aRowtoFormat)
        {
            if (this.regularFont == null)
            {
                this.regularFont = new Font(this.dataGridViewStatus.Font, FontStyle.Regular);
            }

            aRowtoFormat.DefaultCellStyle.Font = this.regularFont;
            aRowtoFormat.DefaultCellStyle.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void updateContent()
        {
            // Order matters: the snapshot must be taken before Content is replaced, and the flags
            // must be restored before setContent draws; otherwise groups would show the reporter's
            // expansion state.
            OldContent = new Dictionary<string, List<IRow>>();

            copyContentFromOld(OldContent, Content);

            Content = this.reporter.StatusContent;

            updateStatusFromOldContent();

            setContent();
        }

        /// <summary>
        /// Both buttons use this handler; only one is visible at a time, so each click flips the
        /// flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]        
        private void ultraButton1_Click(object aSender, EventArgs aE)
        {
            this.toggleStatusPannel(true, false);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void dataGridViewStatus_CellContentClick(object aSender, DataGridViewCellEventArgs aE)
        {
            // Only clicks on the icon column count, and only rows whose icon cell holds a Group in
            // Tag.
            if (aE.ColumnIndex != 0)
            {
                return;
            }

            var toBeExpanded = dataGridViewStatus.Rows[aE.RowIndex].Cells[aE.ColumnIndex].Tag;
            if (toBeExpanded == null)
            {
                return;
            }

            var group = toBeExpanded as Group;
            // Changes the Group inside Content, so the next updateContent snapshot keeps the new
            // state.
            group.IsExpanded = !group.IsExpanded;
            currentRowIndex = 0;

            // Saved first because setContent resets firstDisplayedRowIndex to 0.
            var firstRow = firstDisplayedRowIndex;
            setContent();
            this.dataGridViewStatus.FirstDisplayedScrollingRowIndex = firstRow;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void dataGridViewStatus_CellMouseMove(object aSender, DataGridViewCellMouseEventArgs aE)
        {
            // Shows a hand only over group icons.
            Cursor = Cursors.Default;
            if (aE.ColumnIndex != 0)
            {
                return;
            }

            var toBeStyled = dataGridViewStatus.Rows[aE.RowIndex].Cells[aE.ColumnIndex].Tag;
            if (toBeStyled == null)
            {
                return;
            }

            Cursor = Cursors.Hand;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void dataGridViewStatus_CellPainting(object aSender, DataGridViewCellPaintingEventArgs aE)
        {
            DataGridViewRow row = dataGridViewStatus.Rows[aE.RowIndex];
            DataGridViewCell cell = row.Cells[1];
            // Each cell of a heading row is checked through cell 1's ErrorText; other rows paint
            // normally.
            if (cell.ErrorText.IsEmpty())
            {
                return;
            }

            if (aE.RowIndex < firstDisplayedRowIndex)
            {
                return;
            }

            // Fills the full-width band of the row, then draws the text after the icon column.
            Rectangle r = aE.CellBounds;
            r.X = 0;
            r.Width = dataGridViewStatus.Width;

            int regionWidth = dataGridViewStatus.Columns[0].Width;
            // Y position is counted in 16-pixel template rows from the top visible row; at the
            // top, the spacer row 0 is 20 high. Example: heading row 1 with no scroll gives 16 -
            // 16 + 20 = 20, and heading row 5 with top row 2 gives 48.
            int regionHeigth = dataGridViewStatus.RowTemplate.Height * (aE.RowIndex - firstDisplayedRowIndex);

            if (firstDisplayedRowIndex == 0)
            {
                regionHeigth -= dataGridViewStatus.RowTemplate.Height;
                regionHeigth += dataGridViewStatus.Rows[0].Height;
            }

            using (var backBrush = new SolidBrush(dataGridViewStatus.DefaultCellStyle.BackColor))
            using (var textBrush = new SolidBrush(ColorsPV.Instance.HeadersAndDiagram))
            {
                aE.Graphics.FillRectangle(backBrush, r);
                aE.Graphics.DrawString(cell.ErrorText, row.DefaultCellStyle.Font, textBrush, new PointF(regionWidth, regionHeigth));
            }
            // Stops default painting, including the error glyph that ErrorText would otherwise
            // show.
            aE.Handled = true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void dataGridViewStatus_Resize(object aSender, EventArgs aE)
        {
            setColumnWidth();
        }
        
        private void dataGridViewStatus_Scroll(object aSender, ScrollEventArgs aE)
        {
            // Kept for CellPainting and for restoring the scroll position after an expand or
            // collapse.
            firstDisplayedRowIndex = dataGridViewStatus.FirstDisplayedScrollingRowIndex;
        }

        private void dataGridViewStatus_SelectionChanged(object aSender, EventArgs aE)
        {
            dataGridViewStatus.ClearSelection();
        }

        /// <summary>
        /// The 16-pixel RowTemplate height set here is what CellPainting uses to place heading
        /// text. Images set here for the buttons are overwritten by SetButtonImage when its files
        /// exist.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void InitializeComponent()
        {
            this.components = new Container();
            var resources = new ComponentResourceManager(typeof(StatusPanel));
            var appearance1 = new Infragistics.Win.Appearance();
            var appearance2 = new Infragistics.Win.Appearance();
            var appearance3 = new Infragistics.Win.Appearance();
            var appearance4 = new Infragistics.Win.Appearance();
            var appearance5 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            this.dataGridViewStatus = new DataGridView();
            this.imageListButtons = new ImageList(this.components);
            this.ultraButtonMinimize = new UltraButton();
            this.ultraButtonRestore = new UltraButton();
            ((ISupportInitialize)this.dataGridViewStatus).BeginInit();
            this.SuspendLayout();

            this.dataGridViewStatus.AllowUserToAddRows = false;
            this.dataGridViewStatus.AllowUserToDeleteRows = false;
            this.dataGridViewStatus.AllowUserToResizeColumns = false;
            this.dataGridViewStatus.AllowUserToResizeRows = false;
            this.dataGridViewStatus.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dataGridViewStatus.BackgroundColor = Color.White;
            this.dataGridViewStatus.BorderStyle = BorderStyle.None;
            resources.ApplyResources(this.dataGridViewStatus, "dataGridViewStatus");
            this.dataGridViewStatus.ColumnHeadersVisible = false;
            this.dataGridViewStatus.MultiSelect = false;
            this.dataGridViewStatus.Name = "dataGridViewStatus";
            this.dataGridViewStatus.ReadOnly = true;
            this.dataGridViewStatus.RowHeadersVisible = false;
            this.dataGridViewStatus.RowTemplate.Height = 16;
            this.dataGridViewStatus.RowTemplate.ReadOnly = true;
            this.dataGridViewStatus.RowTemplate.Resizable = DataGridViewTriState.False;
            this.dataGridViewStatus.TabStop = false;
            this.dataGridViewStatus.CellContentClick += new DataGridViewCellEventHandler(this.dataGridViewStatus_CellContentClick);
            this.dataGridViewStatus.CellMouseMove += new DataGridViewCellMouseEventHandler(this.dataGridViewStatus_CellMouseMove);
            this.dataGridViewStatus.CellPainting += new DataGridViewCellPaintingEventHandler(this.dataGridViewStatus_CellPainting);
            this.dataGridViewStatus.Scroll += new ScrollEventHandler(this.dataGridViewStatus_Scroll);
            this.dataGridViewStatus.SelectionChanged += new EventHandler(this.dataGridViewStatus_SelectionChanged);
            this.dataGridViewStatus.Resize += new EventHandler(this.dataGridViewStatus_Resize);

            this.imageListButtons.ImageStream = (ImageListStreamer)resources.GetObject("imageListButtons.ImageStream");
            this.imageListButtons.TransparentColor = Color.Transparent;
            this.imageListButtons.Images.SetKeyName(0, "arrow_up.png");
            this.imageListButtons.Images.SetKeyName(1, "arrow_down.png");

            appearance1.BackColor = Color.Transparent;
            appearance1.Image = resources.GetObject("appearance1.Image");
            appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            appearance1.ImageHAlign = Infragistics.Win.HAlign.Left;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.ultraButtonMinimize.Appearance = appearance1;
            this.ultraButtonMinimize.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
            this.ultraButtonMinimize.Cursor = Cursors.Hand;
            appearance2.BorderColor = Color.Transparent;
            appearance2.Image = resources.GetObject("appearance2.Image");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.ultraButtonMinimize.HotTrackAppearance = appearance2;
            this.ultraButtonMinimize.ImageList = this.imageListButtons;
            resources.ApplyResources(this.ultraButtonMinimize, "ultraButtonMinimize");
            this.ultraButtonMinimize.Name = "ultraButtonMinimize";
            appearance3.BorderColor = Color.Transparent;
            appearance3.Image = resources.GetObject("appearance3.Image");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            this.ultraButtonMinimize.PressedAppearance = appearance3;
            this.ultraButtonMinimize.ShowFocusRect = false;
            this.ultraButtonMinimize.ShowOutline = false;
            this.ultraButtonMinimize.TabStop = false;
            this.ultraButtonMinimize.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ultraButtonMinimize.Click += new EventHandler(this.ultraButton1_Click);

            appearance4.BackColor = Color.Transparent;
            appearance4.Image = resources.GetObject("appearance4.Image");
            appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            appearance4.ImageHAlign = Infragistics.Win.HAlign.Left;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            this.ultraButtonRestore.Appearance = appearance4;
            this.ultraButtonRestore.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
            this.ultraButtonRestore.Cursor = Cursors.Hand;
            appearance5.BorderColor = Color.Transparent;
            appearance5.Image = resources.GetObject("appearance5.Image");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            this.ultraButtonRestore.HotTrackAppearance = appearance5;
            this.ultraButtonRestore.ImageList = this.imageListButtons;
            resources.ApplyResources(this.ultraButtonRestore, "ultraButtonRestore");
            this.ultraButtonRestore.Name = "ultraButtonRestore";
            appearance6.BorderColor = Color.Transparent;
            appearance6.Image = resources.GetObject("appearance6.Image");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            this.ultraButtonRestore.PressedAppearance = appearance6;
            this.ultraButtonRestore.ShowFocusRect = false;
            this.ultraButtonRestore.ShowOutline = false;
            this.ultraButtonRestore.TabStop = false;
            this.ultraButtonRestore.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ultraButtonRestore.Click += new EventHandler(this.ultraButton1_Click);

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.ultraButtonMinimize);
            this.Controls.Add(this.ultraButtonRestore);
            this.Controls.Add(this.dataGridViewStatus);
            this.Name = "StatusPanel";
            ((ISupportInitialize)this.dataGridViewStatus).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
