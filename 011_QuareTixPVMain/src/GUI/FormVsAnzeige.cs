/*
 * Shows a dialog for two display options: the number of entries per page and whether results in
 * the tolerance range are shown. The caller sets the properties before showing the dialog, and
 * their setters copy each value into its control. OK copies the controls back into the fields.
 * Cancel leaves the fields as they were set.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;

namespace QuareTix.PV.Main.GUI
{
	public class FormVsAnzeige : Form
	{
		public FormVsAnzeige()
		{
			InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);
		}

		/// <summary>
		/// Anzahl der Felder die pro Seite ausgegeben wird.
		/// </summary>
		public int AnzahlProSeite
		{
			get { return m_verschiebung; }
			set
			{
				m_verschiebung = value;
				// The items are strings, so the value is converted to a string before it is
				// matched, e.g. 20 selects "20".
				ucbAnzahl.SelectedItem = value.ToString();
			}
		}

		/// <summary>
		/// Ergebnisse im Toleranzbereich anzeigen?
		/// </summary>
		public bool ImToleranzbereich
		{
			get { return m_toleranzbereich; }
			set
			{
				m_toleranzbereich = value;
				ucbToleranzbereich.Checked = value;
			}
		}

		private void OkButton_Click(object sender, EventArgs e)
		{
			// If nothing is selected, Convert.ToInt32(null) gives 0.
			m_verschiebung = Convert.ToInt32(ucbAnzahl.SelectedItem);
			m_toleranzbereich = ucbToleranzbereich.Checked;
		}

		/// <summary>
		/// Backing field for AnzahlProSeite.
		/// </summary>
		private int m_verschiebung;

		private bool m_toleranzbereich;

		private IContainer components = null;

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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FormVsAnzeige));
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.panelButtons = new Panel();
			this.buttonCancel = new Button();
			this.OkButton = new Button();
			this.panelContent = new Panel();
			this.ucbToleranzbereich = new CheckBox();
			this.ucbAnzahl = new ComboBox();
			this.labelAnzahl = new Label();
			this.tableLayoutPanel1.SuspendLayout();
			this.panelButtons.SuspendLayout();
			this.panelContent.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanel1
			// 
			this.tableLayoutPanel1.BackColor = Color.Transparent;
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.panelButtons, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.panelContent, 0, 0);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			// 
			// panelButtons
			// 
			this.panelButtons.Controls.Add(this.buttonCancel);
			this.panelButtons.Controls.Add(this.OkButton);
			resources.ApplyResources(this.panelButtons, "panelButtons");
			this.panelButtons.Name = "panelButtons";
			// 
			// buttonCancel
			// 
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			// 
			// OkButton
			// 
			resources.ApplyResources(this.OkButton, "OkButton");
			this.OkButton.DialogResult = DialogResult.OK;
			this.OkButton.Name = "OkButton";
			this.OkButton.UseVisualStyleBackColor = true;
			this.OkButton.Click += new EventHandler(this.OkButton_Click);
			// 
			// panelContent
			// 
			this.panelContent.Controls.Add(this.ucbToleranzbereich);
			this.panelContent.Controls.Add(this.ucbAnzahl);
			this.panelContent.Controls.Add(this.labelAnzahl);
			resources.ApplyResources(this.panelContent, "panelContent");
			this.panelContent.Name = "panelContent";
			// 
			// ucbToleranzbereich
			// 
			resources.ApplyResources(this.ucbToleranzbereich, "ucbToleranzbereich");
			this.ucbToleranzbereich.Name = "ucbToleranzbereich";
			this.ucbToleranzbereich.UseVisualStyleBackColor = true;
			// 
			// ucbAnzahl
			// 
			this.ucbAnzahl.FormattingEnabled = true;
			this.ucbAnzahl.Items.AddRange(new object[] {
				resources.GetString("ucbAnzahl.Items"),
				resources.GetString("ucbAnzahl.Items1"),
				resources.GetString("ucbAnzahl.Items2"),
				resources.GetString("ucbAnzahl.Items3")});
			resources.ApplyResources(this.ucbAnzahl, "ucbAnzahl");
			this.ucbAnzahl.Name = "ucbAnzahl";
			// 
			// labelAnzahl
			// 
			resources.ApplyResources(this.labelAnzahl, "labelAnzahl");
			this.labelAnzahl.Name = "labelAnzahl";
			// 
			// FormVsAnzeige
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.tableLayoutPanel1);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormVsAnzeige";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.tableLayoutPanel1.ResumeLayout(false);
			this.panelButtons.ResumeLayout(false);
			this.panelContent.ResumeLayout(false);
			this.panelContent.PerformLayout();
			this.ResumeLayout(false);
		}

		private TableLayoutPanel tableLayoutPanel1;
		private Panel panelButtons;
		private Button buttonCancel;
		private Button OkButton;
		private Panel panelContent;
		private Label labelAnzahl;
		private ComboBox ucbAnzahl;
		private CheckBox ucbToleranzbereich;
	}
}
