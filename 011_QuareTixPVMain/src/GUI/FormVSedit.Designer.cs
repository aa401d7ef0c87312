namespace QuareTix.PV.Main.GUI
{
    partial class FormVSedit
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormVSedit));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
            this.tableLayoutMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelContent = new System.Windows.Forms.Panel();
            this.panelVS = new System.Windows.Forms.Panel();
            this.tableLayoutVS = new System.Windows.Forms.TableLayoutPanel();
            this.picVSTA = new System.Windows.Forms.PictureBox();
            this.picVSHLineal = new System.Windows.Forms.PictureBox();
            this.tableVSedit = new System.Windows.Forms.DataGridView();
            this.MesserItem = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.MoveItem = new System.Windows.Forms.ToolStripMenuItem();
            this.DeleteItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutModules = new System.Windows.Forms.TableLayoutPanel();
            this.lbl_geplanteModule = new System.Windows.Forms.Label();
            this.picInfo = new System.Windows.Forms.PictureBox();
            this.lbl_Ueberpruefung = new System.Windows.Forms.Label();
            this.lbl_tatsaechlich = new System.Windows.Forms.Label();
            this.lbl_geplant = new System.Windows.Forms.Label();
            this.lbl_tatsachlicheModule = new System.Windows.Forms.Label();
            this.tableLayoutInverter = new System.Windows.Forms.TableLayoutPanel();
            this.pnlInverter = new System.Windows.Forms.PictureBox();
            this.pbDimensionierung = new System.Windows.Forms.PictureBox();
            this.panelMesser = new System.Windows.Forms.Panel();
            this.lbl_Messer = new System.Windows.Forms.Label();
            this.TableMesser = new System.Windows.Forms.DataGridView();
            this.lbl_Hinweis_1 = new System.Windows.Forms.Label();
            this.lbl_Hinweis_2 = new System.Windows.Forms.Label();
            this.lbl_Wechselrichter = new System.Windows.Forms.Label();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.imgListEditor = new System.Windows.Forms.ImageList(this.components);
            this.tableLayoutMain.SuspendLayout();
            this.panelContent.SuspendLayout();
            this.panelVS.SuspendLayout();
            this.tableLayoutVS.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picVSTA)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picVSHLineal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tableVSedit)).BeginInit();
            this.MesserItem.SuspendLayout();
            this.tableLayoutModules.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picInfo)).BeginInit();
            this.tableLayoutInverter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlInverter)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbDimensionierung)).BeginInit();
            this.panelMesser.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TableMesser)).BeginInit();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutMain
            // 
            this.tableLayoutMain.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutMain, "tableLayoutMain");
            this.tableLayoutMain.Controls.Add(this.panelContent, 0, 0);
            this.tableLayoutMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutMain.Name = "tableLayoutMain";
            // 
            // panelContent
            // 
            this.panelContent.Controls.Add(this.panelVS);
            this.panelContent.Controls.Add(this.tableLayoutInverter);
            resources.ApplyResources(this.panelContent, "panelContent");
            this.panelContent.Name = "panelContent";
            // 
            // panelVS
            // 
            this.panelVS.Controls.Add(this.tableLayoutVS);
            this.panelVS.Controls.Add(this.tableLayoutModules);
            resources.ApplyResources(this.panelVS, "panelVS");
            this.panelVS.Name = "panelVS";
            // 
            // tableLayoutVS
            // 
            resources.ApplyResources(this.tableLayoutVS, "tableLayoutVS");
            this.tableLayoutVS.Controls.Add(this.picVSTA, 1, 0);
            this.tableLayoutVS.Controls.Add(this.picVSHLineal, 2, 1);
            this.tableLayoutVS.Controls.Add(this.tableVSedit, 2, 0);
            this.tableLayoutVS.Name = "tableLayoutVS";
            this.tableLayoutVS.Resize += new System.EventHandler(this.VerschaltungBearbeiten_Resize);
            // 
            // picVSTA
            // 
            resources.ApplyResources(this.picVSTA, "picVSTA");
            this.picVSTA.Name = "picVSTA";
            this.picVSTA.TabStop = false;
            // 
            // picVSHLineal
            // 
            this.tableLayoutVS.SetColumnSpan(this.picVSHLineal, 2);
            resources.ApplyResources(this.picVSHLineal, "picVSHLineal");
            this.picVSHLineal.Name = "picVSHLineal";
            this.picVSHLineal.TabStop = false;
            // 
            // tableVSedit
            // 
            this.tableVSedit.AllowDrop = true;
            this.tableVSedit.AllowUserToAddRows = false;
            this.tableVSedit.AllowUserToDeleteRows = false;
            this.tableVSedit.AllowUserToResizeColumns = false;
            this.tableVSedit.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.tableVSedit.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.tableVSedit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.tableVSedit.ColumnHeadersVisible = false;
            this.tableLayoutVS.SetColumnSpan(this.tableVSedit, 2);
            this.tableVSedit.ContextMenuStrip = this.MesserItem;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.tableVSedit.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.tableVSedit, "tableVSedit");
            this.tableVSedit.MultiSelect = false;
            this.tableVSedit.Name = "tableVSedit";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.tableVSedit.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.tableVSedit.RowHeadersVisible = false;
            this.tableVSedit.RowTemplate.Height = 30;
            this.tableVSedit.RowTemplate.ReadOnly = true;
            this.tableVSedit.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.tableVSedit_CellClick);
            this.tableVSedit.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.tableVSedit_CellDoubleClick);
            this.tableVSedit.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.tableVSedit_CellPainting);
            this.tableVSedit.Scroll += new System.Windows.Forms.ScrollEventHandler(this.tableVSedit_Scroll);
            this.tableVSedit.SelectionChanged += new System.EventHandler(this.tableVSedit_SelectionChanged);
            this.tableVSedit.DragDrop += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragDrop);
            this.tableVSedit.DragEnter += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragEnter);
            this.tableVSedit.DragOver += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragOver);
            this.tableVSedit.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tableVSedit_MouseDown);
            this.tableVSedit.MouseMove += new System.Windows.Forms.MouseEventHandler(this.tableVSedit_MouseMove);
            // 
            // MesserItem
            // 
            this.MesserItem.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.MoveItem,
            this.DeleteItem});
            this.MesserItem.Name = "MesserItem";
            resources.ApplyResources(this.MesserItem, "MesserItem");
            this.MesserItem.Opening += new System.ComponentModel.CancelEventHandler(this.MesserItem_Opening);
            // 
            // MoveItem
            // 
            this.MoveItem.Name = "MoveItem";
            resources.ApplyResources(this.MoveItem, "MoveItem");
            this.MoveItem.Click += new System.EventHandler(this.MoveItem_Click);
            // 
            // DeleteItem
            // 
            this.DeleteItem.Name = "DeleteItem";
            resources.ApplyResources(this.DeleteItem, "DeleteItem");
            this.DeleteItem.Click += new System.EventHandler(this.vmiLoeschen_Click);
            // 
            // tableLayoutModules
            // 
            resources.ApplyResources(this.tableLayoutModules, "tableLayoutModules");
            this.tableLayoutModules.Controls.Add(this.lbl_geplanteModule, 2, 2);
            this.tableLayoutModules.Controls.Add(this.picInfo, 2, 0);
            this.tableLayoutModules.Controls.Add(this.lbl_Ueberpruefung, 1, 0);
            this.tableLayoutModules.Controls.Add(this.lbl_tatsaechlich, 1, 1);
            this.tableLayoutModules.Controls.Add(this.lbl_geplant, 1, 2);
            this.tableLayoutModules.Controls.Add(this.lbl_tatsachlicheModule, 2, 1);
            this.tableLayoutModules.Name = "tableLayoutModules";
            // 
            // lbl_geplanteModule
            // 
            resources.ApplyResources(this.lbl_geplanteModule, "lbl_geplanteModule");
            this.lbl_geplanteModule.Name = "lbl_geplanteModule";
            // 
            // picInfo
            // 
            this.picInfo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picInfo.Image = Images.meldungen_info;
            resources.ApplyResources(this.picInfo, "picInfo");
            this.picInfo.Name = "picInfo";
            this.picInfo.TabStop = false;
            this.picInfo.Click += new System.EventHandler(this.view_Completed);
            // 
            // lbl_Ueberpruefung
            // 
            resources.ApplyResources(this.lbl_Ueberpruefung, "lbl_Ueberpruefung");
            this.lbl_Ueberpruefung.Name = "lbl_Ueberpruefung";
            // 
            // lbl_tatsaechlich
            // 
            resources.ApplyResources(this.lbl_tatsaechlich, "lbl_tatsaechlich");
            this.lbl_tatsaechlich.Name = "lbl_tatsaechlich";
            // 
            // lbl_geplant
            // 
            resources.ApplyResources(this.lbl_geplant, "lbl_geplant");
            this.lbl_geplant.Name = "lbl_geplant";
            // 
            // lbl_tatsachlicheModule
            // 
            resources.ApplyResources(this.lbl_tatsachlicheModule, "lbl_tatsachlicheModule");
            this.lbl_tatsachlicheModule.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lbl_tatsachlicheModule.Name = "lbl_tatsachlicheModule";
            // 
            // tableLayoutInverter
            // 
            resources.ApplyResources(this.tableLayoutInverter, "tableLayoutInverter");
            this.tableLayoutInverter.Controls.Add(this.pnlInverter, 1, 3);
            this.tableLayoutInverter.Controls.Add(this.pbDimensionierung, 1, 2);
            this.tableLayoutInverter.Controls.Add(this.panelMesser, 1, 4);
            this.tableLayoutInverter.Controls.Add(this.lbl_Wechselrichter, 1, 0);
            this.tableLayoutInverter.Name = "tableLayoutInverter";
            // 
            // pnlInverter
            // 
            this.tableLayoutInverter.SetColumnSpan(this.pnlInverter, 2);
            resources.ApplyResources(this.pnlInverter, "pnlInverter");
            this.pnlInverter.Name = "pnlInverter";
            this.pnlInverter.TabStop = false;
            // 
            // pbDimensionierung
            // 
            this.tableLayoutInverter.SetColumnSpan(this.pbDimensionierung, 2);
            resources.ApplyResources(this.pbDimensionierung, "pbDimensionierung");
            this.pbDimensionierung.Name = "pbDimensionierung";
            this.pbDimensionierung.TabStop = false;
            // 
            // panelMesser
            // 
            this.tableLayoutInverter.SetColumnSpan(this.panelMesser, 2);
            this.panelMesser.Controls.Add(this.lbl_Messer);
            this.panelMesser.Controls.Add(this.TableMesser);
            this.panelMesser.Controls.Add(this.lbl_Hinweis_1);
            this.panelMesser.Controls.Add(this.lbl_Hinweis_2);
            resources.ApplyResources(this.panelMesser, "panelMesser");
            this.panelMesser.Name = "panelMesser";
            // 
            // lbl_Messer
            // 
            resources.ApplyResources(this.lbl_Messer, "lbl_Messer");
            this.lbl_Messer.Name = "lbl_Messer";
            // 
            // TableMesser
            // 
            this.TableMesser.AllowDrop = true;
            this.TableMesser.AllowUserToAddRows = false;
            this.TableMesser.AllowUserToDeleteRows = false;
            this.TableMesser.AllowUserToResizeColumns = false;
            this.TableMesser.AllowUserToResizeRows = false;
            resources.ApplyResources(this.TableMesser, "TableMesser");
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle4.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.TableMesser.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.TableMesser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.TableMesser.ColumnHeadersVisible = false;
            this.TableMesser.ContextMenuStrip = this.MesserItem;
            dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle5.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.TableMesser.DefaultCellStyle = dataGridViewCellStyle5;
            this.TableMesser.MultiSelect = false;
            this.TableMesser.Name = "TableMesser";
            dataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle6.Font = new System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.TableMesser.RowHeadersDefaultCellStyle = dataGridViewCellStyle6;
            this.TableMesser.RowHeadersVisible = false;
            this.TableMesser.RowTemplate.Height = 30;
            this.TableMesser.RowTemplate.ReadOnly = true;
            this.TableMesser.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.tableVSedit_CellClick);
            this.TableMesser.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.TableMesser_CellPainting);
            this.TableMesser.SelectionChanged += new System.EventHandler(this.tableVSedit_SelectionChanged);
            this.TableMesser.DragDrop += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragDrop);
            this.TableMesser.DragEnter += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragEnter);
            this.TableMesser.DragOver += new System.Windows.Forms.DragEventHandler(this.tableVSedit_DragOver);
            this.TableMesser.MouseDown += new System.Windows.Forms.MouseEventHandler(this.tableVSedit_MouseDown);
            this.TableMesser.MouseMove += new System.Windows.Forms.MouseEventHandler(this.tableVSedit_MouseMove);
            // 
            // lbl_Hinweis_1
            // 
            resources.ApplyResources(this.lbl_Hinweis_1, "lbl_Hinweis_1");
            this.lbl_Hinweis_1.Name = "lbl_Hinweis_1";
            // 
            // lbl_Hinweis_2
            // 
            resources.ApplyResources(this.lbl_Hinweis_2, "lbl_Hinweis_2");
            this.lbl_Hinweis_2.Name = "lbl_Hinweis_2";
            // 
            // lbl_Wechselrichter
            // 
            resources.ApplyResources(this.lbl_Wechselrichter, "lbl_Wechselrichter");
            this.tableLayoutInverter.SetColumnSpan(this.lbl_Wechselrichter, 2);
            this.lbl_Wechselrichter.Name = "lbl_Wechselrichter";
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.btnHelp);
            this.panelButtons.Controls.Add(this.btnOK);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Image = Images.help;
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.VerschaltungBearbeiten_HelpButtonClicked);
            this.btnHelp.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormVSedit_HelpRequested);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            // 
            // imgListEditor
            // 
            this.imgListEditor.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListEditor.ImageStream")));
            this.imgListEditor.TransparentColor = System.Drawing.Color.White;
            this.imgListEditor.Images.SetKeyName(0, "Image0");
            this.imgListEditor.Images.SetKeyName(1, "Image1");
            this.imgListEditor.Images.SetKeyName(2, "Image2");
            this.imgListEditor.Images.SetKeyName(3, "Image3");
            // 
            // FormVSedit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormVSedit";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormVSedit_HelpRequested);
            this.tableLayoutMain.ResumeLayout(false);
            this.panelContent.ResumeLayout(false);
            this.panelContent.PerformLayout();
            this.panelVS.ResumeLayout(false);
            this.panelVS.PerformLayout();
            this.tableLayoutVS.ResumeLayout(false);
            this.tableLayoutVS.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picVSTA)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picVSHLineal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tableVSedit)).EndInit();
            this.MesserItem.ResumeLayout(false);
            this.tableLayoutModules.ResumeLayout(false);
            this.tableLayoutModules.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picInfo)).EndInit();
            this.tableLayoutInverter.ResumeLayout(false);
            this.tableLayoutInverter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pnlInverter)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbDimensionierung)).EndInit();
            this.panelMesser.ResumeLayout(false);
            this.panelMesser.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TableMesser)).EndInit();
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutMain;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TableLayoutPanel tableLayoutInverter;
        private System.Windows.Forms.Label lbl_Wechselrichter;
        private System.Windows.Forms.Panel panelMesser;
        private System.Windows.Forms.Label lbl_Messer;
        private System.Windows.Forms.DataGridView TableMesser;
        private System.Windows.Forms.Label lbl_Hinweis_2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutVS;
        private System.Windows.Forms.PictureBox picVSTA;
        private System.Windows.Forms.PictureBox picVSHLineal;
        private System.Windows.Forms.DataGridView tableVSedit;
        private System.Windows.Forms.ImageList imgListEditor;
        private System.Windows.Forms.ContextMenuStrip MesserItem;
        private System.Windows.Forms.ToolStripMenuItem MoveItem;
        private System.Windows.Forms.ToolStripMenuItem DeleteItem;
        private System.Windows.Forms.Label lbl_Hinweis_1;
        private System.Windows.Forms.Label lbl_Ueberpruefung;
        private System.Windows.Forms.Label lbl_geplanteModule;
        private System.Windows.Forms.Label lbl_tatsachlicheModule;
        private System.Windows.Forms.Panel panelContent;
        private System.Windows.Forms.Panel panelVS;
        private System.Windows.Forms.TableLayoutPanel tableLayoutModules;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.PictureBox picInfo;
        private System.Windows.Forms.PictureBox pnlInverter;
        private System.Windows.Forms.PictureBox pbDimensionierung;
        private System.Windows.Forms.Label lbl_tatsaechlich;
        private System.Windows.Forms.Label lbl_geplant;
    }
}
