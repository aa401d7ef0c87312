using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.Common.Forms;

namespace QuareTix.PV.Main.GUI
{
	public class FormSetRegionalSettings : System.Windows.Forms.Form
	{
		private readonly ucRegionalSettings ucRegionalSettings1;
		private IContainer components = null;
		private Panel panel1;
		private Button buttonCancel;
		private Button buttonHelp;
		private TableLayoutPanel tableLayoutPanel1;
		private UltraTabControl ultraTabControlMain;
		private UltraTabSharedControlsPage ultraTabSharedControlsPage1;
		private UltraTabPageControl tabPageMain;

		public FormSetRegionalSettings()
		{
			this.InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);
			this.ucRegionalSettings1 = new ucRegionalSettings();
			this.tabPageMain.Controls.Add(this.ucRegionalSettings1);
			this.Text = ProgramInfo.ProgramNameLong;
			ucRegionalSettings1.LoadData();
		}

		private void buttonCancel_Click(object sender, EventArgs e)
		{
			Close();
		}

		private void buttonHelp_Click(object sender, EventArgs e)
		{
			ConfigController cc = new ConfigController();
			cc.ShowHelp(HelpIDs.Optionen);
		}

		private void FormSetRegionalSettings_HelpRequested(object sender, HelpEventArgs hlpev)
		{
			ConfigController cc = new ConfigController();
			cc.ShowHelp(HelpIDs.Optionen);
		}

		private void FormSetRegionalSettings_Load(object sender, EventArgs e)
		{
			TopMost = false;
		}

		private void FormSetRegionalSettings_FormClosing(object sender, FormClosingEventArgs e)
		{
			ucRegionalSettings1.SaveData();
			IniObj.Instance.ProjectNew.IsInitialised = true;
			IniObj.Instance.Save();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(FormSetRegionalSettings));
			UltraTab ultraTab1 = new UltraTab();
			this.tabPageMain = new UltraTabPageControl();
			this.panel1 = new Panel();
			this.buttonHelp = new Button();
			this.buttonCancel = new Button();
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.ultraTabControlMain = new UltraTabControl();
			this.ultraTabSharedControlsPage1 = new UltraTabSharedControlsPage();
			this.panel1.SuspendLayout();
			((ISupportInitialize)this.ultraTabControlMain).BeginInit();
			this.ultraTabControlMain.SuspendLayout();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.tabPageMain, "tabPageMain");
			this.tabPageMain.Name = "tabPageMain";
			this.panel1.Controls.Add(this.buttonHelp);
			this.panel1.Controls.Add(this.buttonCancel);
			componentResourceManager.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			componentResourceManager.ApplyResources(this.buttonHelp, "buttonHelp");
			this.buttonHelp.Image = Images.help;
			this.buttonHelp.Name = "buttonHelp";
			this.buttonHelp.UseVisualStyleBackColor = true;
			this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
			componentResourceManager.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.DialogResult = DialogResult.OK;
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			componentResourceManager.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			this.ultraTabControlMain.Controls.Add(this.ultraTabSharedControlsPage1);
			this.ultraTabControlMain.Controls.Add(this.tabPageMain);
			componentResourceManager.ApplyResources(this.ultraTabControlMain, "ultraTabControlMain");
			this.ultraTabControlMain.Name = "ultraTabControlMain";
			this.ultraTabControlMain.SharedControlsPage = this.ultraTabSharedControlsPage1;
			this.ultraTabControlMain.TabButtonStyle = UIElementButtonStyle.FlatBorderless;
			ultraTab1.TabPage = this.tabPageMain;
			componentResourceManager.ApplyResources(ultraTab1, "UltraTab1");
			ultraTab1.ForceApplyResources = "";
			this.ultraTabControlMain.Tabs.AddRange(new UltraTab[] { ultraTab1 });
			this.ultraTabControlMain.ViewStyle = ViewStyle.Office2007;
			componentResourceManager.ApplyResources(this.ultraTabSharedControlsPage1, "ultraTabSharedControlsPage1");
			this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			base.Controls.Add(this.ultraTabControlMain);
			base.Controls.Add(this.panel1);
			base.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.HelpRequested += new HelpEventHandler(FormSetRegionalSettings_HelpRequested);
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "FormSetRegionalSettings";
			base.FormClosing += new FormClosingEventHandler(FormSetRegionalSettings_FormClosing);
			base.Load += new System.EventHandler(FormSetRegionalSettings_Load);
			this.panel1.ResumeLayout(false);
			((ISupportInitialize)this.ultraTabControlMain).EndInit();
			this.ultraTabControlMain.ResumeLayout(false);
			base.ResumeLayout(false);
		}
	}
}
