/*
 * Shows a dialog for editing the Verschaltungskriterien held by the model singleton. The
 * constructor copies the model's current object into the controls.
 * SetVerschaltungskriterienControls and GetVerschaltungskriterienFromControls copy values between
 * a VerschaltungsKriterien object and the controls. OK writes the controls into the model's
 * existing object. buttonXP2 loads defaults into the controls only, and buttonXP4 builds a new
 * object from the controls and assigns it to the model.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;
using Infragistics.Win.Misc;

namespace QuareTix.PV.Main.GUI
{
	public class FormVKedit : Form
	{
		public FormVKedit()
		{
			// Controls must exist before GuiConfig configures them and before values are loaded
			// into them.
			InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);

			// Sets the settings that are presently active in the control.
			SetVerschaltungskriterienControls(ModelClass.Instance.InverterData.Verschaltungskriterien);
		}

		/// <summary>
		/// Setzt die Verschaltungskriterienanzeige auf den uebergebenen Wert
		/// </summary>
		/// <param name="vk">Einstellungen</param>
		private void SetVerschaltungskriterienControls(VerschaltungsKriterien vk)
		{
			chkFreeMpps.Checked = vk.IsFreeMPP;
			rbMaxBelegen.Checked = vk.IsMaxBelegen;
			rbMinBelegen.Checked = !vk.IsMaxBelegen;

			// Uses a local copy so that mapping 3 to 2 only changes what is shown. If no item
			// matches, the previous selection stays.
			var anzahlWRTypen = vk.AnzahlWRTypen.Value;
			foreach (object nWRTypeItem in nudSameTypesCount.Items)
			{
				// A count of 3 is shown as 2; the passed object is not changed. In the
				// constructor this is the model's own object.
				if (anzahlWRTypen == 3)
				{
					anzahlWRTypen = 2;
				}

				// The items are resource strings, so each one is parsed as an integer before it is
				// compared with the count.
				if (Convert.ToInt32(nWRTypeItem) == anzahlWRTypen)
				{
					nudSameTypesCount.SelectedItem = nWRTypeItem;
					break;
				}
			}
		}

		/// <summary>
		/// Füllt das übergebene VK-Objekt mit Werten aus der Anzeige
		/// </summary>
		/// <param name="vk">Einstellungen</param>
		private void GetVerschaltungskriterienFromControls(VerschaltungsKriterien vk)
		{
			vk.IsFreeMPP = chkFreeMpps.Checked;
			vk.IsMaxBelegen = rbMaxBelegen.Checked;
			// If no item is selected, Convert.ToInt32(null) returns 0, and 0 is stored.
			vk.AnzahlWRTypen.Value = Convert.ToInt32(nudSameTypesCount.SelectedItem);
		}

		/// <summary>
		/// The button's DialogResult is OK, so the form closes after this handler has changed the
		/// model's object in place.
		/// </summary>
		private void OkButton_Click(object sender, EventArgs e)
		{
			//Übernehmen der Einstellungen aus der Anzeige in die Verschaltungskriterien
			GetVerschaltungskriterienFromControls(ModelClass.Instance.InverterData.Verschaltungskriterien);
		}

		/// <summary>
		/// The defaults reach the model only after the user presses OK or buttonXP4.
		/// </summary>
		private void buttonXP2_Click(object sender, EventArgs e)
		{
			//Neuen (Default-)Wert in die Anzeige laden

			// Auf Default-Verschaltungskriterien zuruecksetzen.
			VerschaltungsKriterien verschaltungskriterien = new VerschaltungsKriterien();
			VkInitializer.Initialize(verschaltungskriterien);

			// Sets the settings in the control.
			SetVerschaltungskriterienControls(verschaltungskriterien);
		}

		/// <summary>
		/// Assigns a new object to the model instead of changing the existing one in place. The
		/// dialog stays open because this button sets no DialogResult.
		/// </summary>
		private void buttonXP4_Click(object sender, EventArgs e)
		{
			// Auf Default-Verschaltungskriterien zuruecksetzen.
			VerschaltungsKriterien verschaltungskriterien = new VerschaltungsKriterien();

			// aktive VK werden übernommen
			GetVerschaltungskriterienFromControls(verschaltungskriterien);

			// Aktive VK im Modell-Objekt aktualisieren.
			ModelClass.Instance.InverterData.Verschaltungskriterien = verschaltungskriterien;
		}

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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FormVKedit));
			this.tableLayoutPanel1 = new TableLayoutPanel();
			this.panelButtons = new Panel();
			this.buttonXP4 = new Button();
			this.buttonXP2 = new Button();
			this.buttonCancel = new Button();
			this.OkButton = new Button();
			this.panelContent = new Panel();
			this.nudSameTypesCount = new ComboBox();
			this.labelSameTypesCount = new Label();
			this.ultraGroupBox1 = new UltraGroupBox();
			this.rbMinBelegen = new RadioButton();
			this.rbMaxBelegen = new RadioButton();
			this.chkFreeMpps = new CheckBox();
			this.tableLayoutPanel1.SuspendLayout();
			this.panelButtons.SuspendLayout();
			this.panelContent.SuspendLayout();
			((ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
			this.ultraGroupBox1.SuspendLayout();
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
			this.panelButtons.Controls.Add(this.buttonXP4);
			this.panelButtons.Controls.Add(this.buttonXP2);
			this.panelButtons.Controls.Add(this.buttonCancel);
			this.panelButtons.Controls.Add(this.OkButton);
			resources.ApplyResources(this.panelButtons, "panelButtons");
			this.panelButtons.Name = "panelButtons";
			// 
			// buttonXP4
			// 
			resources.ApplyResources(this.buttonXP4, "buttonXP4");
			this.buttonXP4.Name = "buttonXP4";
			this.buttonXP4.UseVisualStyleBackColor = true;
			this.buttonXP4.Click += new EventHandler(this.buttonXP4_Click);
			// 
			// buttonXP2
			// 
			resources.ApplyResources(this.buttonXP2, "buttonXP2");
			this.buttonXP2.Name = "buttonXP2";
			this.buttonXP2.UseVisualStyleBackColor = true;
			this.buttonXP2.Click += new EventHandler(this.buttonXP2_Click);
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
			this.panelContent.Controls.Add(this.nudSameTypesCount);
			this.panelContent.Controls.Add(this.labelSameTypesCount);
			this.panelContent.Controls.Add(this.ultraGroupBox1);
			resources.ApplyResources(this.panelContent, "panelContent");
			this.panelContent.Name = "panelContent";
			// 
			// nudSameTypesCount
			// 
			this.nudSameTypesCount.FormattingEnabled = true;
			this.nudSameTypesCount.Items.AddRange(new object[] {
				resources.GetString("nudSameTypesCount.Items"),
				resources.GetString("nudSameTypesCount.Items1")});
			resources.ApplyResources(this.nudSameTypesCount, "nudSameTypesCount");
			this.nudSameTypesCount.Name = "nudSameTypesCount";
			// 
			// labelSameTypesCount
			// 
			resources.ApplyResources(this.labelSameTypesCount, "labelSameTypesCount");
			this.labelSameTypesCount.Name = "labelSameTypesCount";
			// 
			// ultraGroupBox1
			// 
			this.ultraGroupBox1.Controls.Add(this.rbMinBelegen);
			this.ultraGroupBox1.Controls.Add(this.rbMaxBelegen);
			this.ultraGroupBox1.Controls.Add(this.chkFreeMpps);
			resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
			this.ultraGroupBox1.Name = "ultraGroupBox1";
			// 
			// rbMinBelegen
			// 
			resources.ApplyResources(this.rbMinBelegen, "rbMinBelegen");
			this.rbMinBelegen.Name = "rbMinBelegen";
			this.rbMinBelegen.TabStop = true;
			this.rbMinBelegen.UseVisualStyleBackColor = true;
			// 
			// rbMaxBelegen
			// 
			resources.ApplyResources(this.rbMaxBelegen, "rbMaxBelegen");
			this.rbMaxBelegen.Name = "rbMaxBelegen";
			this.rbMaxBelegen.TabStop = true;
			this.rbMaxBelegen.UseVisualStyleBackColor = true;
			// 
			// chkFreeMpps
			// 
			resources.ApplyResources(this.chkFreeMpps, "chkFreeMpps");
			this.chkFreeMpps.Name = "chkFreeMpps";
			this.chkFreeMpps.UseVisualStyleBackColor = true;
			// 
			// FormVKedit
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.tableLayoutPanel1);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormVKedit";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.tableLayoutPanel1.ResumeLayout(false);
			this.panelButtons.ResumeLayout(false);
			this.panelContent.ResumeLayout(false);
			this.panelContent.PerformLayout();
			((ISupportInitialize)(this.ultraGroupBox1)).EndInit();
			this.ultraGroupBox1.ResumeLayout(false);
			this.ultraGroupBox1.PerformLayout();
			this.ResumeLayout(false);
		}

		private TableLayoutPanel tableLayoutPanel1;
		private Panel panelButtons;
		private Button buttonCancel;
		private Button OkButton;
		private Panel panelContent;
		private UltraGroupBox ultraGroupBox1;
		private CheckBox chkFreeMpps;
		private ComboBox nudSameTypesCount;
		private Label labelSameTypesCount;
		private RadioButton rbMinBelegen;
		private RadioButton rbMaxBelegen;
		private Button buttonXP4;
		private Button buttonXP2;
	}
}
