/*
 * A collapsible WinForms panel for the AC line section of a cable page, hosting a
 * ucCableEigenschaften child plus two checkbox/editor pairs (Leitungsschutzschalter and FI) that
 * are shown only when the system data has a plan. GuiSchickMachen positions everything by hand
 * from a margin and column weights. It first refreshes plan visibility, then lets the child lay
 * itself out and report horizontal or stacked, then stacks the checkbox rows below it. Checkbox,
 * editor and button input is forwarded to the owning ucCable. The toggle link re-runs the layout
 * with stored values before asking the page to relayout.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.GUI.UserControls;
using QuareTix.Common.Forms;

namespace QuareTix.PV.Main.GUI
{
	public class ucCableACLeitung : System.Windows.Forms.UserControl, ICablePageItem
	{
		private ucCable cablePage;
		public ucCableEigenschaften ucKabelEigenschaften;
		private bool isExpanded;
		private int lastWidth;
		private int lastMargin;
		/// <summary>
		/// Stays null until GuiSchickMachen has run once, so RelayoutWithLastValues needs a prior
		/// layout call.
		/// </summary>
		private double[] lastWeights;
		public bool isHorizontalLayout;
		private int expandedHeight;
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.Misc.UltraGroupBox groupBox;
		private Infragistics.Win.Misc.UltraLabel labelTitle;
		private System.Windows.Forms.LinkLabel linkLabelToggle;
		public Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditorFI;
		public Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditorLeitungsschutzschalter;
		public Infragistics.Win.Misc.UltraLabel ultraLabelLSPolzahl;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
		private System.Windows.Forms.Panel panelMarker;
		public System.Windows.Forms.CheckBox checkBoxFI;
		public System.Windows.Forms.CheckBox checkBoxLeitungsschutzschalter;
		
		public ucCableACLeitung(ucCable uc)
		{
			isExpanded = true;
			lastWidth = 0;
			lastMargin = 0;
			isHorizontalLayout = true;
			components = null;
			InitializeComponent();
			// Created after InitializeComponent so groupBox exists; only Top and Height of this
			// fixed location are kept, since layout overwrites Left.
			ucKabelEigenschaften = new QuareTix.PV.Main.GUI.UserControls.ucCableEigenschaften(this);
			groupBox.Controls.Add(ucKabelEigenschaften);
			ucKabelEigenschaften.Location = new System.Drawing.Point(206, 19);
			ucKabelEigenschaften.TabIndex = 2;
			GuiConfig.Instance.ConfigureControls(this);
			cablePage = uc;
			// Sets expandedHeight before any layout call reads it.
			UpdatePlanVisibility();
		}
		
		private void UpdatePlanVisibility()
		{
			bool hasPlan = ModelClass.Instance.SystemData.HasPlan;
			checkBoxLeitungsschutzschalter.Visible = hasPlan;
			checkBoxFI.Visible = hasPlan;
			ultraTextEditorLeitungsschutzschalter.Visible = hasPlan;
			ultraTextEditorFI.Visible = hasPlan;
			ultraLabelLSPolzahl.Visible = hasPlan;
			// The two plan rows account for the larger expanded height.
			expandedHeight = hasPlan ? 129 : 68;
		}
		
		private void RelayoutWithLastValues()
		{
			GuiSchickMachen(lastWidth, lastMargin, lastWeights);
		}
		
		public void GuiSchickMachen(int breite, int m, double[] gewichte)
		{
			// Widths are taken from the group box's current width, not from breite, and stored
			// with the margin and weights for toggle relayouts.
			lastWidth = groupBox.Width;
			lastMargin = m;
			lastWeights = gewichte;
			UpdatePlanVisibility();
			int leftColumn = (int)(lastWidth * gewichte[0]);
			// Example: width 600, weights 0.3 and 0.4 give leftColumn 180 and rightColumn 180 +
			// 240 = 420.
			int rightColumn = leftColumn + (int)(lastWidth * gewichte[1]);
			int checkBoxOffset = 7;
			int editorOffset = 11;
			labelTitle.Left = 4 * m;
			isHorizontalLayout = ucKabelEigenschaften.GuiSchickMachen(lastWidth, m, gewichte);
			// A stacked child needs extra height, e.g. margin 3 on an expanded height of 129 gives
			// 129 + 44 + 6 = 179.
			this.Height = isHorizontalLayout ? expandedHeight : expandedHeight + 44 + 2 * m;
			// Editors align with the child's left column when horizontal, else with the right
			// column.
			int editorLeft = isHorizontalLayout ? leftColumn : rightColumn;
			ultraTextEditorLeitungsschutzschalter.Left = editorLeft;
			ultraLabelLSPolzahl.Left = ultraTextEditorLeitungsschutzschalter.Left + ultraTextEditorLeitungsschutzschalter.Width + m;
			ultraTextEditorFI.Left = editorLeft;
			ucKabelEigenschaften.Left = leftColumn;
			checkBoxLeitungsschutzschalter.Left = labelTitle.Left;
			checkBoxFI.Left = labelTitle.Left;
			checkBoxLeitungsschutzschalter.Top = ucKabelEigenschaften.Top + ucKabelEigenschaften.Height + 2 * m;
			// The offset difference is -4, so each editor sits 4 pixels above its checkbox.
			ultraTextEditorLeitungsschutzschalter.Top = checkBoxLeitungsschutzschalter.Top + (checkBoxOffset - editorOffset);
			ultraLabelLSPolzahl.Top = checkBoxLeitungsschutzschalter.Top;
			checkBoxFI.Top = checkBoxLeitungsschutzschalter.Top + checkBoxLeitungsschutzschalter.Height + 2 * m;
			ultraTextEditorFI.Top = checkBoxFI.Top + (checkBoxOffset - editorOffset);
			// Collapsing only shrinks the height after all positions are computed, so expanding
			// needs no extra state.
			if (!isExpanded) { this.Height = 4 * m; }
		}
		
		public void RedirectUserInput(object sender)
		{
			// A Button sender requests the AC suggestion; any other sender is treated as manual
			// input.
			if (sender is Button)
				cablePage.LoadAcVorschlag();
			else
				cablePage.SetUserInputACLeitung();
		}
		
		private void SetTabStops(bool enabled)
		{
			foreach (System.Windows.Forms.Control control in groupBox.Controls)
			{
				ucCableStrangleitungen.TabStopSetzen(control, enabled);
			}
			// Set after the loop so the toggle stays keyboard-reachable while collapsed.
			linkLabelToggle.TabStop = true;
		}
		
		private void linkLabelToggle_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			isExpanded = !isExpanded;
			linkLabelToggle.Text = isExpanded ? "\u2191\u2191" : "\u2193\u2193";
			SetTabStops(isExpanded);
			// Own height must be updated first, because the page relayout reads it.
			RelayoutWithLastValues();
			cablePage.GuiSchickMachen();
		}
		
		private void checkBoxLeitungsschutzschalter_CheckedChanged(object sender, System.EventArgs e)
		{
			// The editor is enabled only while its checkbox is ticked, then the page is notified.
			ultraTextEditorLeitungsschutzschalter.Enabled = checkBoxLeitungsschutzschalter.Checked;
			cablePage.SetUserInputLeitungsschutz();
		}
		
		private void checkBoxFI_CheckedChanged(object sender, System.EventArgs e)
		{
			ultraTextEditorFI.Enabled = checkBoxFI.Checked;
			cablePage.SetUserInputFI();
		}
		
		private void ultraTextEditorLeitungsschutzschalter_ValueChanged(object sender, System.EventArgs e)
		{
			cablePage.SetUserInputLeitungsschutz();
		}
		
		private void ultraTextEditorFI_ValueChanged(object sender, System.EventArgs e)
		{
			cablePage.SetUserInputFI();
		}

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucCableACLeitung));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			this.groupBox = new Infragistics.Win.Misc.UltraGroupBox();
			this.linkLabelToggle = new System.Windows.Forms.LinkLabel();
			this.labelTitle = new Infragistics.Win.Misc.UltraLabel();
			this.checkBoxLeitungsschutzschalter = new System.Windows.Forms.CheckBox();
			this.ultraTextEditorLeitungsschutzschalter = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.ultraLabelLSPolzahl = new Infragistics.Win.Misc.UltraLabel();
			this.checkBoxFI = new System.Windows.Forms.CheckBox();
			this.ultraTextEditorFI = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
			this.panelMarker = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.groupBox)).BeginInit();
			this.groupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorLeitungsschutzschalter)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorFI)).BeginInit();
			this.tableLayoutPanel.SuspendLayout();
			this.SuspendLayout();
			this.groupBox.Controls.Add(this.linkLabelToggle);
			this.groupBox.Controls.Add(this.labelTitle);
			this.groupBox.Controls.Add(this.checkBoxLeitungsschutzschalter);
			this.groupBox.Controls.Add(this.ultraTextEditorLeitungsschutzschalter);
			this.groupBox.Controls.Add(this.ultraLabelLSPolzahl);
			this.groupBox.Controls.Add(this.checkBoxFI);
			this.groupBox.Controls.Add(this.ultraTextEditorFI);
			resources.ApplyResources(this.groupBox, "ucGalvanische_Trennung_2");
			this.groupBox.Name = "ucGalvanische_Trennung_2";
			resources.ApplyResources(this.linkLabelToggle, "Richtmaß_bei_der_Spannungsbestimmung2");
			this.linkLabelToggle.Name = "lrDimensioning";
			this.linkLabelToggle.TabStop = true;
			this.linkLabelToggle.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelToggle_LinkClicked);
			resources.ApplyResources(this.labelTitle, "RCD__PRCD_K_1");
			this.labelTitle.Name = "RCD__ukcCGalvanischeTrennung_2";
			resources.ApplyResources(this.checkBoxLeitungsschutzschalter, "checkBoxLeitungsschutzschalter");
			this.checkBoxLeitungsschutzschalter.Name = "checkBoxLeitungsschutzschalter";
			this.checkBoxLeitungsschutzschalter.UseVisualStyleBackColor = true;
			this.checkBoxLeitungsschutzschalter.CheckedChanged += new System.EventHandler(this.checkBoxLeitungsschutzschalter_CheckedChanged);
			resources.ApplyResources(appearance1, "Appearance");
			resources.ApplyResources(appearance1.FontData, "Appearance.FontData");
			appearance1.ForceApplyResources = "Appearance.FontData";
			this.ultraTextEditorLeitungsschutzschalter.Appearance = appearance1;
			resources.ApplyResources(this.ultraTextEditorLeitungsschutzschalter, "utxtGTNennspannung");
			this.ultraTextEditorLeitungsschutzschalter.Name = "utxtGTFehlerspg";
			this.ultraTextEditorLeitungsschutzschalter.ValueChanged += new System.EventHandler(this.ultraTextEditorLeitungsschutzschalter_ValueChanged);
			resources.ApplyResources(this.ultraLabelLSPolzahl, "ukcPolzahl");
			this.ultraLabelLSPolzahl.Name = "ukcPolzahl";
			resources.ApplyResources(this.checkBoxFI, "checkBoxFI");
			this.checkBoxFI.Name = "checkBoxFI";
			this.checkBoxFI.UseVisualStyleBackColor = true; 
			this.checkBoxFI.CheckedChanged += new System.EventHandler(this.checkBoxFI_CheckedChanged);
			resources.ApplyResources(appearance2, "Appearance");
			resources.ApplyResources(appearance2.FontData, "Appearance.FontData");
			appearance2.ForceApplyResources = "Appearance.FontData";
			this.ultraTextEditorFI.Appearance = appearance2;
			resources.ApplyResources(this.ultraTextEditorFI, "utxtGTFehlerspg");
			this.ultraTextEditorFI.Name = "utxtGTFehlerspg";
			this.ultraTextEditorFI.ValueChanged += new System.EventHandler(this.ultraTextEditorFI_ValueChanged);
			resources.ApplyResources(this.tableLayoutPanel, "ucAC_Output");
			this.tableLayoutPanel.Controls.Add(this.groupBox, 1, 0);
			this.tableLayoutPanel.Controls.Add(this.panelMarker, 0, 0);
			this.tableLayoutPanel.Name = "ucAC_Output";
			this.panelMarker.BackColor = System.Drawing.Color.FromArgb(255, 128, 0);
			resources.ApplyResources(this.panelMarker, "ph_LSSelection");
			this.panelMarker.Name = "ph_LSSelection";
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tableLayoutPanel);
			this.Name = "ucACLeitung";
			((System.ComponentModel.ISupportInitialize)(this.groupBox)).EndInit();
			this.groupBox.ResumeLayout(false);
			this.groupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorLeitungsschutzschalter)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraTextEditorFI)).EndInit();
			this.tableLayoutPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
