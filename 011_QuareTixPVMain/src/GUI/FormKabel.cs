/*
 * Shows a read-only dialog with two tabs, each holding a two-column grid filled from a list of
 * string rows. The constructor builds the controls, applies the shared GUI configuration and
 * stores both row lists. It then calls fillControls, which copies the rows into the grids.
 * fillControls also shows or hides the second tab depending on whether the model's system data has
 * a plan.
 */
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
	public class FormKabel : System.Windows.Forms.Form
	{
		/// <summary>
		/// Each inner list needs at least two entries; fillControls shows only index 0 and index 1,
		/// in grid columns 0 and 1.
		/// </summary>
		private readonly List<List<string>> tcKabel;
		private readonly List<List<string>> tcKomp;
		private IContainer components = null;
		private TableLayoutPanel tableLayoutPanel1;
		private Panel panel1;
		private Button buttonCancel;
		private Panel panel2;
		private TableLayoutPanel tableLayoutPanel2;
		private Label label3;
		private PictureBox pictureBox1;
		private Label label2;
		private Label label1;
		private DataGridView dataGridViewKabel;
		private DataGridViewTextBoxColumn namePV;
		private DataGridViewTextBoxColumn lossPercent;
		private TabControl tabControlMainSwitch;
		private TabPage tabPageWiring;
		private TabPage tabPageEquipment;
		private DataGridView dataGridViewKomponenten;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;

		public FormKabel(List<List<string>> tableContentKabel, List<List<string>> tableContentKomponenten)
		{
			this.InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);
			// These override the SizableToolWindow border set in InitializeComponent, so the
			// dialog opens as a normal resizable window.
			base.FormBorderStyle = FormBorderStyle.Sizable;
			base.SizeGripStyle = SizeGripStyle.Show;
			this.tcKabel = tableContentKabel;
			this.tcKomp = tableContentKomponenten;
			// Selected cells are painted in the configured background color instead of the default
			// highlight.
			this.dataGridViewKabel.DefaultCellStyle.SelectionBackColor = GuiConfig.Instance.BackGround;
			this.dataGridViewKabel.AlternatingRowsDefaultCellStyle.SelectionBackColor = GuiConfig.Instance.BackGround;
			this.fillControls();
		}

		private void fillControls()
		{
			// Setting RowCount first creates exactly one row per entry, so Rows[num] exists in the
			// loop; an empty list gives zero rows.
			this.dataGridViewKabel.RowCount = this.tcKabel.Count;
			int num = 0;
			foreach (List<string> current in this.tcKabel)
			{
				this.dataGridViewKabel.Rows[num].Cells[0].Value = current[0];
				this.dataGridViewKabel.Rows[num].Cells[1].Value = current[1];
				num++;
			}
			if (this.tcKomp.Count > 0)
			{
				this.dataGridViewKomponenten.RowCount = this.tcKomp.Count;
				num = 0;
				foreach (List<string> current2 in this.tcKomp)
				{
					this.dataGridViewKomponenten.Rows[num].Cells[0].Value = current2[0];
					this.dataGridViewKomponenten.Rows[num].Cells[1].Value = current2[1];
					num++;
				}
			}
			else
			{
				// With no component entries, the grid still shows one blank row.
				this.dataGridViewKomponenten.RowCount = 1;
				this.dataGridViewKomponenten.Rows[0].Cells[0].Value = "";
				this.dataGridViewKomponenten.Rows[0].Cells[1].Value = "";
			}
			// Together with the next check, this makes the equipment tab present exactly when
			// HasPlan is true. Contains keeps the page from being removed when absent or added
			// twice.
			if (!ModelClass.Instance.SystemData.HasPlan && this.tabControlMainSwitch.TabPages.Contains(this.tabPageEquipment))
			{
				this.tabControlMainSwitch.TabPages.Remove(this.tabPageEquipment);
			}
			if (ModelClass.Instance.SystemData.HasPlan && !this.tabControlMainSwitch.TabPages.Contains(this.tabPageEquipment))
			{
				this.tabControlMainSwitch.TabPages.Add(this.tabPageEquipment);
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(FormKabel));
			DataGridViewCellStyle dataGridViewCellStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.panel1 = new Panel();
			this.buttonCancel = new Button();
			this.panel2 = new Panel();
			this.tabControlMainSwitch = new TabControl();
			this.tabPageWiring = new TabPage();
			this.dataGridViewKabel = new DataGridView();
			this.namePV = new DataGridViewTextBoxColumn();
			this.lossPercent = new DataGridViewTextBoxColumn();
			this.tabPageEquipment = new TabPage();
			this.dataGridViewKomponenten = new DataGridView();
			this.dataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
			this.tableLayoutPanel2 = new TableLayoutPanel();
			this.label3 = new Label();
			this.pictureBox1 = new PictureBox();
			this.label2 = new Label();
			this.label1 = new Label();
			this.tableLayoutPanel1.SuspendLayout();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.tabControlMainSwitch.SuspendLayout();
			this.tabPageWiring.SuspendLayout();
			((ISupportInitialize)this.dataGridViewKabel).BeginInit();
			this.tabPageEquipment.SuspendLayout();
			((ISupportInitialize)this.dataGridViewKomponenten).BeginInit();
			this.tableLayoutPanel2.SuspendLayout();
			((ISupportInitialize)this.pictureBox1).BeginInit();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.BackColor = Color.Transparent;
			this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.panel2, 0, 0);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.panel1.Controls.Add(this.buttonCancel);
			componentResourceManager.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			componentResourceManager.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.DialogResult = DialogResult.OK;
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.panel2.Controls.Add(this.tabControlMainSwitch);
			componentResourceManager.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			this.tabControlMainSwitch.Controls.Add(this.tabPageWiring);
			this.tabControlMainSwitch.Controls.Add(this.tabPageEquipment);
			componentResourceManager.ApplyResources(this.tabControlMainSwitch, "tabControlMainSwitch");
			this.tabControlMainSwitch.Name = "tabControlMainSwitch";
			this.tabControlMainSwitch.SelectedIndex = 0;
			this.tabPageWiring.Controls.Add(this.dataGridViewKabel);
			componentResourceManager.ApplyResources(this.tabPageWiring, "tabPageWiring");
			this.tabPageWiring.Name = "tabPageWiring";
			this.tabPageWiring.UseVisualStyleBackColor = true;
			this.dataGridViewKabel.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewKabel.Columns.AddRange(new DataGridViewColumn[]
			{
				this.namePV,
				this.lossPercent
			});
			componentResourceManager.ApplyResources(this.dataGridViewKabel, "dataGridViewKabel");
			this.dataGridViewKabel.Name = "dataGridViewKabel";
			this.dataGridViewKabel.ReadOnly = true;
			this.dataGridViewKabel.RowHeadersVisible = false;
			this.namePV.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			this.namePV.DividerWidth = 1;
			componentResourceManager.ApplyResources(this.namePV, "namePV");
			this.namePV.Name = "namePV";
			this.namePV.ReadOnly = true;
			this.lossPercent.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			dataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
			this.lossPercent.DefaultCellStyle = dataGridViewCellStyle;
			componentResourceManager.ApplyResources(this.lossPercent, "lossPercent");
			this.lossPercent.Name = "lossPercent";
			this.lossPercent.ReadOnly = true;
			this.tabPageEquipment.Controls.Add(this.dataGridViewKomponenten);
			componentResourceManager.ApplyResources(this.tabPageEquipment, "tabPageEquipment");
			this.tabPageEquipment.Name = "tabPageEquipment";
			this.tabPageEquipment.UseVisualStyleBackColor = true;
			this.dataGridViewKomponenten.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
			this.dataGridViewKomponenten.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewKomponenten.Columns.AddRange(new DataGridViewColumn[]
			{
				this.dataGridViewTextBoxColumn1,
				this.dataGridViewTextBoxColumn2
			});
			componentResourceManager.ApplyResources(this.dataGridViewKomponenten, "dataGridViewKomponenten");
			this.dataGridViewKomponenten.Name = "dataGridViewKomponenten";
			this.dataGridViewKomponenten.ReadOnly = true;
			this.dataGridViewKomponenten.RowHeadersVisible = false;
			this.dataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			this.dataGridViewTextBoxColumn1.DividerWidth = 1;
			this.dataGridViewTextBoxColumn1.FillWeight = 80f;
			componentResourceManager.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
			this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
			this.dataGridViewTextBoxColumn1.ReadOnly = true;
			this.dataGridViewTextBoxColumn1.SortMode = DataGridViewColumnSortMode.Programmatic;
			this.dataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
			dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleRight;
			this.dataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle2;
			this.dataGridViewTextBoxColumn2.FillWeight = 20f;
			componentResourceManager.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
			this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
			this.dataGridViewTextBoxColumn2.ReadOnly = true;
			this.dataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.Programmatic;
			componentResourceManager.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
			this.tableLayoutPanel2.Controls.Add(this.label3, 1, 0);
			this.tableLayoutPanel2.Controls.Add(this.pictureBox1, 2, 0);
			this.tableLayoutPanel2.Controls.Add(this.label2, 1, 1);
			this.tableLayoutPanel2.Controls.Add(this.label1, 1, 2);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			componentResourceManager.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			componentResourceManager.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
			componentResourceManager.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			componentResourceManager.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Dpi;
			base.Controls.Add(this.tableLayoutPanel1);
			base.FormBorderStyle = FormBorderStyle.SizableToolWindow;
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "FormKabel";
			base.ShowIcon = false;
			base.ShowInTaskbar = false;
			base.SizeGripStyle = SizeGripStyle.Show;
			this.tableLayoutPanel1.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.tabControlMainSwitch.ResumeLayout(false);
			this.tabPageWiring.ResumeLayout(false);
			((ISupportInitialize)this.dataGridViewKabel).EndInit();
			this.tabPageEquipment.ResumeLayout(false);
			((ISupportInitialize)this.dataGridViewKomponenten).EndInit();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.tableLayoutPanel2.PerformLayout();
			((ISupportInitialize)this.pictureBox1).EndInit();
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}
