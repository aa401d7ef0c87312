/*
 * Builds the page that edits the module areas of the PV system. A tree on the left lists each area
 * with a shading sub page and, when the economy option is on, a degradation sub page, and the
 * right side shows the panel for the selected node. Input handlers write straight into
 * ModelClass.Instance.PVModule.ModulfeldSelected, cached in moduleAreaSelected, then recalculate,
 * collect errors and call UpdateStatus, while new, copy, delete, rename, roof and fast-selection
 * actions go through an IPvFieldPresenter. LoadPage must run first: it raises IsLoading so
 * handlers ignore values pushed into the editors, creates the presenter, fills the tree and
 * refreshes the panels.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.WorkflowManager;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;

namespace QuareTix.PV.Main.GUI
{
	/// <summary>
	/// S-1099. Page where all module layer parameter can be set.
	/// </summary>
	public class ucPvField : Page, IPvFieldView
	{
		#region private Konstanten	

		/// <summary>
		/// Positions in ctxMenuPvfTree, whose items are new (0), copy (1), delete (2), a separator
		/// (3), save losses (4) and paste losses (5), in the order the designer adds them.
		/// </summary>
		private const int IDX_MENU_PASTE = 5;
		private const int IDX_MENU_SAVE = 4;
		private const int IDX_OBERFLAECHE_SUBMENU_VERSCHATTUNG = 1;
		private const int IDX_OBERFLAECHE_SUBMENU_DEGRADATION = 2;
		/// <summary>
		/// Child index of the shading sub page under an area node, because LoadTreeData always adds
		/// shading as the first child and degradation, when present, as the second.
		/// </summary>
		private const int IDX_OBERFLAECHE_MODULFLAECHE = 0;

		#endregion
		#region private Member

		/// <summary>
		/// Temporarily saved module layer data to copy.
		/// </summary>
		private ModuleArea m_ModuleAreaSaved;
		/// <summary>
		/// Cached copy of the model's selected area; it is re-read from ModelClass after every
		/// presenter call that can change the selection, and every handler edits this object.
		/// </summary>
		private ModuleArea moduleAreaSelected;
		/// <summary>
		/// Changed value of the area name to check on leaving the edit mode.
		/// </summary>
		private object m_strOldModulflaeche;
		/// <summary>
		/// Should be set to true for the period of deleting a module area to avoid multiple deletion
		/// because of event handling.
		/// </summary>
		private bool m_blnDoDeleteModArea;		
		/// <summary>
		/// Kind of losses held in m_ModuleAreaSaved, taken from the child index in OnClickSaveItem:
		/// 0 for shading, 1 for degradation. Paste, its tooltip and the context menu all compare
		/// against it.
		/// </summary>
		private int m_intVerschaDegrIdx;
		/// <summary>
		/// Keeps the original text of the tooltip for paste button.
		/// </summary>
		private string m_strTooltipCopyText;

		/// <summary>
		/// Designer container for non-visual components such as the tooltip and context menu; it is
		/// disposed in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.TableLayoutPanel tableMain;
		private System.Windows.Forms.TableLayoutPanel tableModulflaeche;
		private System.Windows.Forms.Label lblNeigung;
		private System.Windows.Forms.Label lblModuleinheitenAusrichtungEinheit;
		private System.Windows.Forms.Label lblAusrichtung;
		private System.Windows.Forms.Label lblEinbausituation;
		private System.Windows.Forms.Label lblGeneratorleistungWert;
		private System.Windows.Forms.Panel pnlPvfModulausrichtung;
		private System.Windows.Forms.Panel pnlFastSelection;
		private System.Windows.Forms.ComboBox rfdPvfEingabeEinbausituation;
		private Infragistics.Win.UltraWinEditors.UltraPictureBox pbModulflaeche;
		private System.Windows.Forms.SplitContainer splitContainer;
		private System.Windows.Forms.ToolStrip tsModulflaechen;
		private System.Windows.Forms.ToolStripButton btnNewModulArea;
		private System.Windows.Forms.ToolStripButton btnCopyModulArea;
		private System.Windows.Forms.ToolStripButton btnDeleteModulArea;
		private Infragistics.Win.Misc.UltraGroupBox guiModulflaechen;
		private Infragistics.Win.UltraWinTree.UltraTree utModulflaechen;
		private System.Windows.Forms.Panel pnlModulflaeche;
		private System.Windows.Forms.Panel pnlNeigung;
		private System.Windows.Forms.Panel pnlAusrichtung;
		private System.Windows.Forms.Label lblModuleinheitenNeigungEinheit;
		private System.Windows.Forms.Label lblAzimut;
		private Infragistics.Win.UltraWinEditors.UltraNumericEditor udnPvfEingabeNeigung;
		private Infragistics.Win.UltraWinEditors.UltraNumericEditor udnPvfEingabeAusrichtung;
		private System.Windows.Forms.Label lblEingabeart;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet rbPvfEingabeDirektGrafisch;
		private System.Windows.Forms.Label labAnlagenanzahl;
		private System.Windows.Forms.Panel pnlPhotoPlan;
		private Infragistics.Win.Misc.UltraButton btnPhotoPlanLoeschen;
		private System.Windows.Forms.ToolTip toolTip;
		private Infragistics.Win.Misc.UltraButton btnPhotoPlanStarten;
		private System.Windows.Forms.LinkLabel linkLabelDimensionierungsfaktor;
		private System.Windows.Forms.Panel pnlModulanzahl;
		private System.Windows.Forms.Panel pnlModulanzahlLinks;
		private Infragistics.Win.Misc.UltraButton btnEditRoof;
		private Infragistics.Win.UltraWinEditors.UltraPictureBox picbxImagePhotoplanPicture;
		private System.Windows.Forms.ToolStripSeparator tsSeparator;
		private System.Windows.Forms.ToolStripButton btnPvfSaveModulArea;
		private System.Windows.Forms.ToolStripButton btnPvfPasteModulArea;
		private System.Windows.Forms.ContextMenuStrip ctxMenuPvfTree;
		private System.Windows.Forms.ToolStripMenuItem mnuNeu;
		private System.Windows.Forms.ToolStripMenuItem mnuKopieren;
		private System.Windows.Forms.ToolStripMenuItem mnuLoeschen;
		private System.Windows.Forms.ToolStripSeparator mnuSeparator;
		private System.Windows.Forms.ToolStripMenuItem mnuVerlusteKopieren;
		private System.Windows.Forms.ToolStripMenuItem mnuVerlusteEinfuegen;
		private Infragistics.Win.UltraWinEditors.UltraNumericEditor udnPvfEingabeAnzahlModule;
		private System.Windows.Forms.Label uhTxtAufstDachAusrichtung;
		private System.Windows.Forms.Label uhTxtAufstAufstaenderAngle;
		private System.Windows.Forms.Label uhTxtModulanzahlBerechnet;
		private System.Windows.Forms.Label uhTxtModulflaechenlage;
		private System.Windows.Forms.Label uhTxtModulausrichtungBerechnet;
		private System.Windows.Forms.Label uhTxtModulneigungBerechnet;
		private System.Windows.Forms.Label uhTxtAufstDachAusrichtungWert;
		private System.Windows.Forms.Label uhTxtAufstAufstaenderAngleValue;
		private System.Windows.Forms.Panel pnlModulfeldeingabeGrafisch;
		private System.Windows.Forms.LinkLabel lbPhotoPlanResultsTitle;
		private System.Windows.Forms.LinkLabel linkLabelModulnumCreator;
		private System.Windows.Forms.Panel pnlVerschattung;
		private System.Windows.Forms.TableLayoutPanel tableVerschattung;
		private System.Windows.Forms.Panel pnlVerschattungsDarstellung;
		private System.Windows.Forms.LinkLabel linkLabelWeitereParameter;
		private System.Windows.Forms.Panel pnlVerschattungEingabe;
		private System.Windows.Forms.Label lblVerschattungsmethode;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet fxdVerschattungAuswahlVerschattungsmethode;
		private System.Windows.Forms.Label labVerschattungProzent;
		private Infragistics.Win.UltraWinEditors.UltraNumericEditor uhd_VerschattungProzent;
		private Infragistics.Win.Misc.UltraGroupBox guiModulfeldeingabeGrafisch;
		private Infragistics.Win.Misc.UltraGroupBox guiPhotoPlan;
		private System.Windows.Forms.Panel pnlEinbausituation;
		private System.Windows.Forms.Panel pnlKompass;
		private System.Windows.Forms.TableLayoutPanel tableCulculationRoof;
		private System.Windows.Forms.LinkLabel linkLblDimension;
		private System.Windows.Forms.Panel panelDegradation;
		private System.Windows.Forms.Panel pnlFooter;
		private System.Windows.Forms.Label lblGeneratorleistungWertFooter;
		private System.Windows.Forms.Label lblGeneratorleistungFooter;
		private System.Windows.Forms.Label lblGeneratorflaecheWertFooter;
		private System.Windows.Forms.Label lblGeneratorflaecheFooter;
		#endregion
		#region Initialisierung und Dispose

		/// <summary>
		/// Only builds the designer controls; nothing is bound to the model until LoadPage runs.
		/// </summary>
		public ucPvField(string caption) 
			: base(caption)
		{
			InitializeComponent();
		}

		/// <summary>
		/// Runs the base page load, applies theme colours, reads feature flags, caches the selected
		/// area and then calls Initialize, which needs moduleAreaSelected to set the editor ranges.
		/// </summary>
		private void PageLoad()
		{
			base.LoadPage();
			pnlFooter.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
			// Column 1 of the first column set is the editable area name column created in
			// InitializeComponent.
			utModulflaechen.ColumnSettings.ColumnSets[0].Columns[1]
				.CellAppearance.BorderColor = ColorsPV.Instance.BorderColor;
			OutputFeatureAvailability();

			moduleAreaSelected = ModelClass.Instance.PVModule.ModulfeldSelected;
			Initialize();
		}

		/// <summary>
		/// Creates the presenter, sets the ranges of the input fields and adds the degradation control.
		/// </summary>
		private void Initialize()
		{
			// A new presenter is created on each load, so state held by an earlier presenter is
			// not carried over.
			Presenter = new PvFieldPresenter(this);
			FastSelctionHost = pnlFastSelection;
			Presenter.InitDbFastSelection();
			// Editor ranges come from the selected area's limits, except the module count maximum,
			// which the presenter supplies; TestResultsForErrors later checks PhotoPlan results
			// against these same bounds.
			udnPvfEingabeNeigung.MinValue = moduleAreaSelected.ModulneigungDirekteEingabe.Min.ToFloat();
			udnPvfEingabeNeigung.MaxValue = moduleAreaSelected.ModulneigungDirekteEingabe.Max.ToFloat();
			udnPvfEingabeAusrichtung.MinValue = moduleAreaSelected.ModulausrichtungDirekteEingabe.Min.ToFloat();
			udnPvfEingabeAusrichtung.MaxValue = moduleAreaSelected.ModulausrichtungDirekteEingabe.Max.ToFloat();
			udnPvfEingabeAnzahlModule.MinValue = moduleAreaSelected.ModulanzahlDirekteEingabe.Min.ToDouble();
			udnPvfEingabeAnzahlModule.MaxValue = Presenter.MaxAnzahlModule;
			uhd_VerschattungProzent.MinValue = moduleAreaSelected.Verschattung.ProzentualeVerschattung.Min.ToFloat();
			uhd_VerschattungProzent.MaxValue = moduleAreaSelected.Verschattung.ProzentualeVerschattung.Max.ToFloat();
			// The base tooltip text is captured only the first time, because
			// MenuItemsToolbarsPaste later appends the saved kind to the button's tooltip and a
			// later reload must not capture that suffix as the base.
			m_strTooltipCopyText = m_strTooltipCopyText ?? btnPvfPasteModulArea.ToolTipText;
			// Any degradation control from an earlier load is disposed and removed so exactly one
			// ucDegradation sits in the panel; RefreshDegradation relies on it being Controls[0].
			if (panelDegradation.Controls.Count > 0)
			{
				panelDegradation.Controls[0].Dispose();
				panelDegradation.Controls.Clear();
			}
			ucDegradation uc = new ucDegradation {
				Dock = DockStyle.Fill
			};
			panelDegradation.Controls.Add(uc);
		}

		/// <summary>
		/// Set in Initialize; every method that calls it assumes LoadPage has already run.
		/// </summary>
		private IPvFieldPresenter Presenter { get; set; }

		/// <summary>
		/// True while the page is loading, so the event handlers do nothing.
		/// </summary>
		private bool IsLoading { get; set; }

		#endregion
		#region Interface implementation PVField
		/// <summary>
		/// If selected area is a roof, draws its picture and shows the roof values.
		/// </summary>
		public void CheckIfRoofAndLoad()
		{
			// A roof area shows read-only values calculated from the roof layout instead of the
			// direct-input editors, and the mounted rows appear only when the area is mounted.
			if (moduleAreaSelected.IsRoof)
			{
				pbModulflaeche.Image = Presenter.GeneratePicture();
				pbModulflaeche.BorderStyle = UIElementBorderStyle.None;
				uhTxtModulanzahlBerechnet.Text = moduleAreaSelected.UsedModulAnzahl.ToString();
				uhTxtModulflaechenlage.Text = moduleAreaSelected.GetEinbausituation();
				uhTxtModulausrichtungBerechnet.Text = moduleAreaSelected.UsedModulausrichtungAndUnit;
				lblAzimut.Text = Presenter.AzimutHint();
				uhTxtModulneigungBerechnet.Text = moduleAreaSelected.UsedModulneigungAndUnit;
				uhTxtAufstDachAusrichtung.Visible = moduleAreaSelected.IsAufgestaendert;
				uhTxtAufstDachAusrichtungWert.Visible = moduleAreaSelected.IsAufgestaendert;
				uhTxtAufstAufstaenderAngle.Visible = moduleAreaSelected.IsAufgestaendert;
				uhTxtAufstAufstaenderAngleValue.Visible = moduleAreaSelected.IsAufgestaendert;
				if (moduleAreaSelected.IsAufgestaendert)
				{
					uhTxtAufstDachAusrichtung.Text = moduleAreaSelected.OrientierungZumDach.Caption;
					uhTxtAufstDachAusrichtungWert.Text = moduleAreaSelected.OrientierungZumDach.ValueAndUnit;
					uhTxtAufstAufstaenderAngle.Text = moduleAreaSelected.Aufstaenderungswinkel.Caption;
					uhTxtAufstAufstaenderAngleValue.Text = moduleAreaSelected.Aufstaenderungswinkel.ValueAndUnit;
				}
			}
			else
			{
				// For a directly entered area only the power and area labels and the azimuth hint
				// need refreshing.
				SetInformationText();
				lblAzimut.Text = Presenter.AzimutHint();				
			}
		}
		/// <summary>
		/// Method to load this control.
		/// </summary>
		public override void LoadPage()
		{
			// IsLoading stays true through PageLoad and InitPage so value-changed handlers do not
			// write the values being loaded back into the model.
			IsLoading = true;
			PageLoad();
			InitPage();
			IsLoading = false;
		}
		/// <summary>
		/// Initalizes the control.
		/// </summary>
		private void InitPage()
		{
			// Captions and units come from the selected area's parameter objects.
			labAnlagenanzahl.Text = moduleAreaSelected.ModulanzahlDirekteEingabe.Caption;
			lblNeigung.Text = moduleAreaSelected.ModulneigungDirekteEingabe.Caption;
			lblAusrichtung.Text = moduleAreaSelected.ModulausrichtungDirekteEingabe.Caption;
			lblEinbausituation.Text = moduleAreaSelected.EinbausituationDirekteEingabe.Caption;
			lblModuleinheitenNeigungEinheit.Text = moduleAreaSelected.ModulneigungDirekteEingabe.UnitText;
			lblModuleinheitenAusrichtungEinheit.Text = moduleAreaSelected.ModulausrichtungDirekteEingabe.UnitText;
			labVerschattungProzent.Text = moduleAreaSelected.Verschattung.ProzentualeVerschattung.UnitText;
			// Menu and toolbar state is first set as if an area node were selected, matching the
			// area panel shown below.
			LoadAreasToTreeView(ModelClass.Instance.PVModule.Modulfelder.Count, true);	
			// The combobox items must exist before RefreshData, which sets SelectedIndex only when
			// Items.Count is above zero.
			rfdPvfEingabeEinbausituation.DataSource = moduleAreaSelected.GetEinbausituationen();			
			RefreshData();
			LoadTreeData();
			// The area panel is shown and the shading and degradation panels hidden, because the
			// tree starts with an area node selected.
			pnlModulflaeche.Visible = true;
			pnlVerschattung.Visible = false;
			panelDegradation.Visible = false;

			CheckIfRoofAndLoad();
			RefreshCompassVisual();
		}
		/// <summary>
		/// Refreshes all values which hast to be calculated again after a loaded project.
		/// </summary>
		public void RefreshData()
		{
			// If the stored input mode differs from the option set, setting CheckedIndex raises
			// radioButtonModuleMethod_CheckedChanged, which calls RefreshData again; that second
			// call finds the indexes equal, takes the else branch and clears IsLoading. Otherwise
			// the editors are filled directly.
			IsLoading = true;
			moduleAreaSelected = ModelClass.Instance.PVModule.ModulfeldSelected;

			if (rbPvfEingabeDirektGrafisch.CheckedIndex != (int)moduleAreaSelected.IdxEingabeDirektGrafisch)
			{
				rbPvfEingabeDirektGrafisch.CheckedIndex = (int)moduleAreaSelected.IdxEingabeDirektGrafisch;				
			}
			else
			{
				// These assignments raise the editors' ValueChanged handlers, which return early
				// or skip the write while IsLoading is true.
				udnPvfEingabeNeigung.Value = moduleAreaSelected.ModulneigungDirekteEingabe.Value;
				udnPvfEingabeAusrichtung.Value = moduleAreaSelected.ModulausrichtungDirekteEingabe.Value;
				if (rfdPvfEingabeEinbausituation.Items.Count > 0)
				{
					rfdPvfEingabeEinbausituation.SelectedIndex = moduleAreaSelected.EinbausituationDirekteEingabe.Value;
				}
				udnPvfEingabeAnzahlModule.Value = moduleAreaSelected.ModulanzahlDirekteEingabe.Value;
				SetInformationText();
				RefreshModulAnzahlBerechneteLeistungAndPhotoPlan();
				UpdateStatus();

				// IsLoading is cleared before collecting errors so later user edits are handled
				// normally again.
				IsLoading = false;
				ErrorController.Instance.CollectErrorsAndSend();
			}
		}
		/// <summary>
		/// Refresh the data for normal shading. 
		/// </summary>
		private void RefreshDataVerschattungNormal()
		{
			// The hemisphere flag is passed to AddZeroPoint before the horizon control is built
			// from the horizon points.
			moduleAreaSelected.Verschattung.AddZeroPoint(ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
			LoadPanelVerschattungHorizon();
			// Index 1 of the method option set is horizon shading, index 0 the percentage input.
			fxdVerschattungAuswahlVerschattungsmethode.CheckedIndex = 
				moduleAreaSelected.Verschattung.IsHorizontVerschattung ? 1 : 0;
			// The percentage is rounded to one decimal to fit the editor mask of {double:3.1}; for
			// example 12.345 is shown as 12.3.
			uhd_VerschattungProzent.Value = moduleAreaSelected.Verschattung.ProzentualeVerschattung.Value.Round(1);
		}
		/// <summary>
		/// Refreshes the data for the special temperature to power degradation.
		/// </summary>
		private void RefreshDegradation()
		{			
			// Does nothing if Initialize has not yet added the degradation control.
			if (panelDegradation.Controls.Count > 0)
			{
				(panelDegradation.Controls[0] as ucDegradation).Load(moduleAreaSelected);
			}
		}
		#endregion

		#region private Methoden

		/// <summary>
		/// Loads the panel for normal shading.
		/// </summary>
		private void LoadPanelVerschattungHorizon()
        {            
			// A new Horizon control is built on each refresh over the area's horizon points and
			// the site's geometric data.
			HorizonPresenter presenter = new HorizonPresenter(moduleAreaSelected.Verschattung.HorizonPoints, ModelClass.Instance.Meteo.GeometricData);
			UserControls.Horizon uc = new UserControls.Horizon(presenter) {
				Dock = DockStyle.Fill, 
				Margin = new Padding(3, 10, 3, 3)
			};

			// Disposing a child control removes it from its parent, so the loop ends once every
			// old horizon control has been released.
			while (pnlVerschattungsDarstellung.Controls.Count > 0)
			{
				pnlVerschattungsDarstellung.Controls[0].Dispose();
			}
			pnlVerschattungsDarstellung.Controls.Clear();
			pnlVerschattungsDarstellung.Controls.Add(uc);
        }

		/// <summary>
		/// Sets the generator power and area labels.
		/// </summary>
		public void SetInformationText()
        {
			// The first label shows the selected area's generator power; the footer labels show
			// totals for the whole PV module.
			lblGeneratorleistungWert.Text = moduleAreaSelected.GeneratorleistungText;
			lblGeneratorleistungWertFooter.Text = ModelClass.Instance.PVModule.GeneratorleistungText;
			lblGeneratorflaecheWertFooter.Text = ModelClass.Instance.PVModule.GeneratorflaecheText;
			// During loading, error collection is left to the end of RefreshData.
			if (!IsLoading) ErrorController.Instance.CollectErrorsAndSend();
        }

		/// <summary>
		/// Refreshs all data.
		/// </summary>
		public void RefreshPage()
		{
			// The tree is rebuilt before RefreshData so the selection marks the area RefreshData
			// shows.
			LoadTreeData();
			RefreshData();
		}

		/// <summary>
		/// Sets menu and toolbar entries for saving the losses of an area.
		/// </summary>
		/// <param name="blnAvailable">if true available</param>
		private void MenuItemsToolbarsSave(bool blnAvailable)
		{
			// Save losses is enabled only while a shading or degradation sub page is selected.
			btnPvfSaveModulArea.Enabled = blnAvailable;
			ctxMenuPvfTree.Items[IDX_MENU_SAVE].Enabled = blnAvailable;
		}

		/// <summary>
		/// Sets menu and toolbar entries only available if something was copied.
		/// </summary>
		/// <param name="blnIsAvailable">if true available</param>
		private void MenuItemsToolbarsPaste(bool blnIsAvailable)
		{
			// When paste is enabled the text is the base tooltip plus the quoted name of the saved
			// kind, for example the base text followed by the shading name when
			// m_intVerschaDegrIdx is 0; the same text goes to the toolbar tooltip and the menu
			// entry.
			btnPvfPasteModulArea.Enabled = blnIsAvailable;
			ctxMenuPvfTree.Items[IDX_MENU_PASTE].Enabled = blnIsAvailable;
			string text = m_strTooltipCopyText;
			if (blnIsAvailable)
			{
				text = text + " \"" + (m_intVerschaDegrIdx == 0 ? Properties.Resources.RS_Verschattung : Properties.Resources.rs_Moduldegradation) + "\"";
			}
			btnPvfPasteModulArea.ToolTipText = text;
			ctxMenuPvfTree.Items[IDX_MENU_PASTE].Text = text;
		}

		/// <summary>
		/// Sets menu and toolbar entries to copy an area.
		/// </summary>
		/// <param name="blnIsAvailable">if true available</param>
		private void MenuItemsToolbarsCopy(bool blnIsAvailable)
		{
			// Context menu item 1 is the copy entry.
			btnCopyModulArea.Enabled = blnIsAvailable;
			ctxMenuPvfTree.Items[1].Enabled = blnIsAvailable;
		}

		/// <summary>
		/// Sets menu and toolbar entries to delete an area.
		/// </summary>
		/// <param name="blnIsAvailable">if true available</param>
		private void MenuItemsToolbarsDelete(bool blnIsAvailable)
		{
			// Context menu item 2 is the delete entry.
			btnDeleteModulArea.Enabled = blnIsAvailable;
			ctxMenuPvfTree.Items[2].Enabled = blnIsAvailable;
		}

		/// <summary>
		/// Sets menu and toolbar entries to add a new area.
		/// </summary>
		/// <param name="blnIsAvailable">if true available</param>
		private void MenuItemsToolbarsNew(bool blnIsAvailable)
		{
			// Context menu item 0 is the new entry.
			btnNewModulArea.Enabled = blnIsAvailable;
			ctxMenuPvfTree.Items[0].Enabled = blnIsAvailable;
		}

		/// <summary>
		/// Eventhandling for data Modulausrichtung
		/// </summary>
		private void udnPvfEingabeAusrichtung_ValueChanged(object sender, EventArgs e)
		{
			// The new azimuth is stored as an int, the compass is redrawn and the dimensioning
			// factor is recalculated.
			if (!IsLoading)
			{
				moduleAreaSelected.ModulausrichtungDirekteEingabe.Value = Convert.ToInt32(udnPvfEingabeAusrichtung.Value);
				RefreshCompassVisual();
				DimensionierungsfaktorBerechnen.Recalculate();
				UpdateStatus();
			}
		}

		/// <summary>
		/// Opens the roof layout.
		/// </summary>
		private void OnClickNewAufstaen(object sender, EventArgs e)
		{
			// The button is disabled while the roof editor runs so a second click cannot start it
			// again, and the finally block re-enables it even when StartRoof throws.
			btnEditRoof.Enabled = false;
			try
			{
				Presenter.StartRoof();
			}
			finally
			{
				btnEditRoof.Enabled = true;
			}
		}

		/// <summary>
		/// Opens PhotoPlan.
		/// </summary>
		private void OnClickPanel(object sender, EventArgs e)
		{
			// When PhotoPlan is missing the user may open the download link, and PhotoPlan is
			// not started.
			if (!PhotoPlan.IsInstalled)
			{
				if (ShowQuestionBox(Properties.Resources.RS_PhotPlanNichtInstalliert) == DialogResult.Yes)
				{
					System.Diagnostics.Process.Start(Properties.Resources.RS_LinkPhotoPlan);
				}
				return;
			}

			// PhotoPlan files are looked up by the area id; the page refreshes only when PhotoPlan
			// produced a valid result file.
			PhotoPlan photoPlan = new PhotoPlan(moduleAreaSelected.ModulfeldId);
			photoPlan.StartPhotoplan();
			if (!photoPlan.HasValidResultFile) return;
			RefreshModulAnzahlBerechneteLeistungAndPhotoPlan();
			// Only a notice is shown when PhotoPlan reports several module areas; nothing here
			// changes which result is used.
			if (photoPlan.Results.HasMehrereModulflaechen)
			{
				MessageBox.Show(Properties.Resources.RS_SieHabenMehrereModulflaEchenInPhotoPlan);
			}
		}

		/// <summary>
		/// Eventhandling for Modulflaecheneingabe
		/// </summary>
		private void rfdPvfEingabeEinbausituation_SelectedIndexChanged(
			object sender, EventArgs e)
		{
			// The mounting situation changes the NEC temperatures, so they are recalculated before
			// errors are collected.
			if (IsLoading) return;
			moduleAreaSelected.EinbausituationDirekteEingabe.Value = rfdPvfEingabeEinbausituation.SelectedIndex;
			NECTemperaturesReader.CalculateNecTemperatures();
			ErrorController.Instance.CollectErrorsAndSend();
			UpdateStatus();
		}

		/// <summary>
		/// Copies the current module area.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickCopy(object sender, EventArgs e)
		{
			// The presenter adds the copy to the model, so only the footer totals are refreshed
			// here.
			Presenter.CopyModulArea();

			lblGeneratorleistungWertFooter.Text = ModelClass.Instance.PVModule.GeneratorleistungText;
			lblGeneratorflaecheWertFooter.Text = ModelClass.Instance.PVModule.GeneratorflaecheText;
			UpdateStatus();
		}

		/// <summary>
		/// Deletes the current module area.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickDelete(object sender, EventArgs e)
		{			
			// The flag blocks re-entry, because deleting changes the tree selection and raises
			// events that could call this handler again before the first delete finishes.
			if (m_blnDoDeleteModArea == false)
			{
				m_blnDoDeleteModArea = true;
				Presenter.DeleteModulArea();

				lblGeneratorleistungWertFooter.Text = ModelClass.Instance.PVModule.GeneratorleistungText;
				lblGeneratorflaecheWertFooter.Text = ModelClass.Instance.PVModule.GeneratorflaecheText;
				// Menu state is set from the node still selected after the delete; with one area
				// left, delete stays disabled.
				LoadAreasToTreeView(ModelClass.Instance.PVModule.Modulfelder.Count, utModulflaechen.SelectedNodes[0].Level == 0);
				m_blnDoDeleteModArea = false;
				UpdateStatus();
			}
		}

		/// <summary>
		/// Sets visibility of controls depending on the available features.
		/// </summary>
		private void OutputFeatureAvailability()
		{
			// Without multiple areas the toolbar and context menu are hidden, so the single area
			// cannot be added to or removed.
			tsModulflaechen.Visible = FeatureSettings.Inst.WithMultipleAreas;
			if (!FeatureSettings.Inst.WithHorizon)
			{
				// Without the horizon feature the method choice and horizon panel are removed from
				// the layout and the percentage input moves up to row 1.
				this.tableVerschattung.Controls.Remove(this.fxdVerschattungAuswahlVerschattungsmethode);
				this.tableVerschattung.Controls.Remove(this.lblVerschattungsmethode);
				this.tableVerschattung.Controls.Remove(this.pnlVerschattungsDarstellung);
				this.fxdVerschattungAuswahlVerschattungsmethode.Visible = false;
				this.tableVerschattung.SetRow(this.pnlVerschattungEingabe, 1);
			}

			utModulflaechen.ContextMenuStrip = FeatureSettings.Inst.WithMultipleAreas ? ctxMenuPvfTree : null;
			linkLabelModulnumCreator.Visible = FeatureSettings.Inst.CoverageRatio;
			if(!FeatureSettings.Inst.WithPhotoPlan)
			{
				// Without PhotoPlan the graphical input group takes over the freed cells, starting
				// at column 1 and spanning six columns.
				this.guiPhotoPlan.Visible = false;
				this.tableModulflaeche.SetColumn(this.guiModulfeldeingabeGrafisch, 1);
				this.tableModulflaeche.SetColumnSpan(this.guiModulfeldeingabeGrafisch, 6);
			}
			linkLabelWeitereParameter.Visible = FeatureSettings.Inst.WithWeitereParameter;
		}

		/// <summary>
		/// Sets menu items and toolbar items.
		/// </summary>
		/// <param name="count">the amount of module layers. One is minimum.</param>
		/// <param name="isArea">true, if an area and not a sub page is selected</param>
		private void LoadAreasToTreeView(int count, bool isArea)
		{
			// Delete needs an area node and more than one area, so the last area can never be
			// deleted. Paste needs a sub page and saved losses; save needs a sub page; copy and
			// new need an area node.
			MenuItemsToolbarsDelete(isArea && count != 1);
			MenuItemsToolbarsPaste(!isArea && m_ModuleAreaSaved != null);
			MenuItemsToolbarsSave(!isArea);
			MenuItemsToolbarsCopy(isArea);
			MenuItemsToolbarsNew(isArea);
        }

		/// <summary>
		/// Checks if range of value is ok
		/// </summary>
		/// <param name="results"></param>
		/// <returns>true, if a value is out of range</returns>
		private bool TestResultsForErrors(PhotoPlan.PhotoPlanResults results)
		{
			// Checks run in order: count above maximum, count below minimum, tilt above maximum,
			// tilt below minimum. The first failure shows an error and returns true, so with a
			// maximum of 500 a result of 600 modules is reported without the tilt being checked.
			if (results.NumberOfModules > udnPvfEingabeAnzahlModule.MaxValue.ToInt())
			{
				ShowErrorBox(string.Format(Properties.Resources.RS_WertSollZwischenUndLiegen,
					Properties.Resources.RS_ModulanzahlZuGross, udnPvfEingabeAnzahlModule.MaxValue));
				return true;
			}
			if (results.NumberOfModules < udnPvfEingabeAnzahlModule.MinValue.ToInt())
			{
				ShowErrorBox(string.Format(Properties.Resources.RS_WertSollZwischenUndLiegen,
					Properties.Resources.RS_ModulanzahlZuKlein, udnPvfEingabeAnzahlModule.MinValue));
				return true;
			}

			if (results.ModulesTilt > udnPvfEingabeNeigung.MaxValue.ToInt())
			{
				ShowErrorBox(string.Format(Properties.Resources.RS_WertSollZwischenUndLiegen,
					Properties.Resources.RS_NeigungDerModuleZuGross, udnPvfEingabeNeigung.MaxValue));
				return true;
			}
			if (results.ModulesTilt < udnPvfEingabeNeigung.MinValue.ToInt())
			{
				ShowErrorBox(string.Format(Properties.Resources.RS_WertSollZwischenUndLiegen,
					Properties.Resources.RS_NeigungDerModuleZuKlein, udnPvfEingabeNeigung.MinValue));
				return true;
			}
		    return false;
		}

        /// <summary>
        /// Opens the dimensioning factor form.
        /// </summary>
		private void linkLabelDimensionierungsfaktor_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
            // The presenter opens the dimensioning factor form.
            Presenter.ShowDimensionerungsfaktor();
        }

		/// <summary>
		/// Fills the treeview with the module areas and their sub pages.
		/// </summary>
		private void LoadTreeData()
		{
			// The tree is rebuilt from scratch from the model's area list on every call.
			utModulflaechen.Nodes.Clear();
			// n is a running key shared by areas and sub pages so every node key is unique; with
			// the economy option on, two areas get keys 0, 1, 2 and 3, 4, 5.
			int n = 0;
			foreach (ModuleArea area in ModelClass.Instance.PVModule.Modulfelder)
			{				
				string moduleAreaName = area.ModulflaechenName;
				UltraTreeNode root = utModulflaechen.Nodes.Add(n.ToString(), moduleAreaName);
				// Area nodes use column set 0, with an image and an editable name, and sub page
				// nodes use column set 1, with a single text column; both sets are defined in
				// InitializeComponent.
				root.Override.ColumnSet = utModulflaechen.ColumnSettings.ColumnSets[0];
				root.Override.CellClickAction = CellClickAction.ActivateCell;
				root.Cells[0].Appearance.Image = Images.modulflaeche;
				root.Cells[1].Value = moduleAreaName;
			    root.Expanded = true;
			    // The area node carries its ModuleArea, while sub pages carry a PVFieldSubpages
			    // value that utModulflaechen_SelectionChanged converts to an int to pick the
			    // panel.
			    root.Tag = area;
				n++;
				UltraTreeNode shading = root.Nodes.Add(n.ToString(), Properties.Resources.RS_Verschattung);
				shading.Tag = PVFieldSubpages.Verschattung;
				shading.Override.ColumnSet = utModulflaechen.ColumnSettings.ColumnSets[1];
				shading.Cells[0].Value = Properties.Resources.RS_Verschattung;
				n++;
				// The degradation sub page exists only with the economy option, so an area then
				// has one child instead of two.
				if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
				{
					UltraTreeNode pvfTreeLoss = root.Nodes.Add(n.ToString(), Properties.Resources.RS_Verluste);
					pvfTreeLoss.Tag = PVFieldSubpages.Degradation;
					pvfTreeLoss.Override.ColumnSet = utModulflaechen.ColumnSettings.ColumnSets[1];
					pvfTreeLoss.Cells[0].Value = Properties.Resources.rs_Moduldegradation;
					n++;
				}
			}
			// Only top-level nodes are iterated, so j counts areas, and the area at the model's
			// SelectedIdx is selected. The tree is not focused here, so the selection handler
			// ignores this change.
			int j = 0;
			foreach (UltraTreeNode node in utModulflaechen.Nodes)
			{
				if (node.Level == 0)
				{
					if (j == ModelClass.Instance.PVModule.SelectedIdx)
					{
						node.Selected = true;
						break;
					}
					j++;
				}
			}
			GuiConfig.SizeUltraTree(utModulflaechen);
		}

		/// <summary>
		/// eventhandling for data Modulneigung
		/// </summary>
		private void udnPvfEingabeNeigung_ValueChanged(object sender, EventArgs e)
		{
			// Tilt changes feed the dimensioning factor and error checks the same way azimuth
			// changes do.
			if (!IsLoading)
			{
				moduleAreaSelected.ModulneigungDirekteEingabe.Value = Convert.ToInt32(udnPvfEingabeNeigung.Value);
				DimensionierungsfaktorBerechnen.Recalculate();
				ErrorController.Instance.CollectErrorsAndSend();
				UpdateStatus();
			}
		}

		/// <summary>
		/// Click event to add a new module area.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickNew(object sender, EventArgs e)
		{
			// The presenter adds the area to the model; only the footer totals and status are
			// refreshed here.
			Presenter.NewModulArea();

			lblGeneratorleistungWertFooter.Text = ModelClass.Instance.PVModule.GeneratorleistungText;
			lblGeneratorflaecheWertFooter.Text = ModelClass.Instance.PVModule.GeneratorflaecheText;
			UpdateStatus();
		}

		/// <summary>
		/// Refreshes the compass picture box after the modulazimuth has changed.
		/// </summary>
		private void RefreshCompassVisual()
		{
			// Refresh forces a repaint of the compass panel, which runs OnPaintPvfEingabeDirekt
			// with the current azimuth.
			pnlPvfModulausrichtung.Refresh();
			lblAzimut.Text = Presenter.AzimutHint();
		}

		/// <summary>
		/// Paints the compass images.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnPaintPvfEingabeDirekt(object sender, PaintEventArgs e)
		{
			// The azimuth editor value in degrees is turned into radians for drawing; 180 becomes
			// about 3.1416.
			double dblWinkel = MathHelpMeth.DegToRad(udnPvfEingabeAusrichtung.Value.ToDouble());
			Compass.DrawCompass(Convert.ToSingle(dblWinkel), (Panel)sender, e, ColorsPV.Instance);
		}

		private DialogResult ShowQuestionBox(string strMessage)
		{
			// Yes/No question box titled with the page name; callers act only on DialogResult.Yes.
			return MessageBox.Show(strMessage, Properties.Resources.RS_PvFelderName, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
		}

		/// <summary>
		/// Click event for menu item to paste the saved losses.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickCopyItem(object sender, EventArgs e)
		{
			// Pasting needs saved losses and a selected sub page; on an area node nothing happens.
			if (m_ModuleAreaSaved == null) return;

			if (utModulflaechen.SelectedNodes[0].Level == 0) return;

			// Losses are pasted only when the selected sub page matches the saved kind: shading
			// onto the shading page (child index 0), degradation onto the degradation page. A
			// mismatch leaves the area unchanged, and RefreshData still runs.
			if (utModulflaechen.SelectedNodes[0].Index == IDX_OBERFLAECHE_MODULFLAECHE)
			{
				if (m_intVerschaDegrIdx == 0)
				{					
					moduleAreaSelected.CopyVerschattung(m_ModuleAreaSaved);
					RefreshDataVerschattungNormal();
				}
			}
			else
			{
				if (m_intVerschaDegrIdx == 1)
				{
					moduleAreaSelected.CopyDegradation(m_ModuleAreaSaved);
					RefreshDegradation();
				}
			}
			RefreshData();
		}

		/// <summary>
		/// Click event for menu item to save the losses.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickSaveItem(object sender, EventArgs e)
		{
			// The kind is taken from the selected child index, so saving from the shading page
			// sets 0 and from the degradation page sets 1.
			if (utModulflaechen.SelectedNodes[0].Level != 0)
			{
				m_intVerschaDegrIdx = utModulflaechen.SelectedNodes[0].Index;
			}			
			// The losses are copied into a separate ModuleArea rather than kept as a reference to
			// the selected area, so later edits to that area do not change what is pasted.
			m_ModuleAreaSaved = new ModuleArea(Guid.Empty, Properties.Resources.RS_ModuleAreaSaved);
			m_ModuleAreaSaved.CopyVerluste(moduleAreaSelected);
			MenuItemsToolbarsPaste(true);
		}

		/// <summary>
		/// test results of photoplan and write it to text
		/// </summary>
		/// <param name="photoPlan"></param>
	    private void RefreshPhotoplanFields(PhotoPlan photoPlan)
	    {
	        // The results link is shown only with a valid result file, and its tooltip lists the
	        // module count and tilt read from it.
	        lbPhotoPlanResultsTitle.Visible = photoPlan.HasValidResultFile;
	        if (lbPhotoPlanResultsTitle.Visible)
	        {
				PhotoPlan.PhotoPlanResults results = photoPlan.Results;
				this.toolTip.SetToolTip(this.lbPhotoPlanResultsTitle, 
	                Properties.Resources.RS_Modulanzahl + ": " + results.NumberOfModules
	                + "  " + Properties.Resources.RS_Neigung + ": " + results.ModulesTilt + Properties.Resources.RS_Grad);
	        }
	        else
	        {
				this.toolTip.SetToolTip(this.lbPhotoPlanResultsTitle, "");
	        }
	    }

		/// <summary>
		/// Shows the PhotoPlan picture and results if there are any.
		/// </summary>
		private void RefreshModulAnzahlBerechneteLeistungAndPhotoPlan()
		{
			// Each call builds a PhotoPlan for the selected area id and shows its image and delete
			// button only when a picture file exists.
			PhotoPlan photoPlan = new PhotoPlan(moduleAreaSelected.ModulfeldId);
            RefreshPhotoplanFields(photoPlan);
            btnPhotoPlanLoeschen.Visible = photoPlan.PhotoPlanPictureExists();

			if (photoPlan.PhotoPlanPictureExists())
			{
				// The file bitmap is copied into a second Bitmap and then disposed, so the control
				// holds an in-memory image and the file stays free for OnClickModulanzahlLoeschen
				// to delete.
				Bitmap image1 = new Bitmap(photoPlan.ImgResultPath);				
			    Bitmap image = new Bitmap(image1);
				
				picbxImagePhotoplanPicture.BorderStyle = UIElementBorderStyle.None;
				picbxImagePhotoplanPicture.Cursor = Cursors.Hand;
				// The previous image is disposed only after the new one is assigned, so the
				// control never shows a disposed bitmap.
				Image oldImage = picbxImagePhotoplanPicture.Image as Image;
				picbxImagePhotoplanPicture.Image = image;
				if (oldImage != null) oldImage.Dispose();
				// Removing the handler before adding it keeps exactly one OnClickPanel
				// subscription however often the page refreshes.
				this.picbxImagePhotoplanPicture.Click -= new System.EventHandler(this.OnClickPanel);
				this.picbxImagePhotoplanPicture.Click += new System.EventHandler(this.OnClickPanel);
				
				image1.Dispose();
			}
			else
			{
				// Without a picture the click handler is removed, so clicking the empty box does
				// not start PhotoPlan.
				picbxImagePhotoplanPicture.Image = null;
				picbxImagePhotoplanPicture.BorderStyle = UIElementBorderStyle.None;
				picbxImagePhotoplanPicture.Cursor = Cursors.Default;
				this.picbxImagePhotoplanPicture.Click -= new System.EventHandler(this.OnClickPanel);
			}
		}

		/// <summary>
		/// Error box titled with the error resource and a hand icon, used for out-of-range
		/// PhotoPlan results.
		/// </summary>
		private void ShowErrorBox(string strMessage)
		{
			MessageBox.Show(strMessage, Properties.Resources.RS_Fehler, MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}

		private void uedPvfEingabeAnzahlModule_ValueChanged(object sender, EventArgs e)
		{
			// There is no IsLoading check here; the write is skipped when the model already holds
			// the editor value, which is the case when RefreshData pushes the model value into the
			// editor.
			if (moduleAreaSelected.ModulanzahlDirekteEingabe.Value == Convert.ToInt32(udnPvfEingabeAnzahlModule.Value)) return;

			moduleAreaSelected.ModulanzahlDirekteEingabe.Value = Convert.ToInt32(udnPvfEingabeAnzahlModule.Value);
			SetInformationText();
			UpdateStatus();
		}

		private void uhd_VerschattungProzent_ValueChanged(object sender, EventArgs e)
		{
			// Writes straight to the model with no loading guard; RefreshDataVerschattungNormal
			// sets the editor from the same value, so that write does not change it.
			moduleAreaSelected.Verschattung.ProzentualeVerschattung.Value = uhd_VerschattungProzent.Value.ToDouble();
		}

		private void radioButtonModuleMethod_CheckedChanged(object sender, EventArgs e)
		{			
			// Raised both by the user and by RefreshData setting CheckedIndex; the checked index
			// is stored as the area's input mode.
			moduleAreaSelected.IdxEingabeDirektGrafisch = 
				(ModuleArea.Generatorauslegung) rbPvfEingabeDirektGrafisch.CheckedIndex;
			CheckIfRoofAndLoad();
			
			// Roof mode hides the editors, the compass and the count links and shows the
			// calculated labels and roof group instead; direct mode does the reverse.
			guiModulfeldeingabeGrafisch.Visible = moduleAreaSelected.IsRoof;
			pnlModulanzahlLinks.Visible = !moduleAreaSelected.IsRoof;
			pnlPvfModulausrichtung.Visible = !moduleAreaSelected.IsRoof;
			lblModuleinheitenNeigungEinheit.Visible = !moduleAreaSelected.IsRoof;
			lblModuleinheitenAusrichtungEinheit.Visible = !moduleAreaSelected.IsRoof;

			udnPvfEingabeAnzahlModule.Visible = !moduleAreaSelected.IsRoof;
			uhTxtModulanzahlBerechnet.Visible = moduleAreaSelected.IsRoof;
			udnPvfEingabeAusrichtung.Visible = !moduleAreaSelected.IsRoof;
			uhTxtModulausrichtungBerechnet.Visible = moduleAreaSelected.IsRoof;
			udnPvfEingabeNeigung.Visible = !moduleAreaSelected.IsRoof;
			uhTxtModulneigungBerechnet.Visible = moduleAreaSelected.IsRoof;
			rfdPvfEingabeEinbausituation.Visible = !moduleAreaSelected.IsRoof;
			uhTxtModulflaechenlage.Visible = moduleAreaSelected.IsRoof;
			// The mounting table appears only for a roof area that is also mounted.
			bool isRoofAufgestaendert = moduleAreaSelected.IsRoof && moduleAreaSelected.IsAufgestaendert;
			tableCulculationRoof.Visible = isRoofAufgestaendert;
			// RefreshData now finds the option set matching the model, fills the values and clears
			// IsLoading.
			RefreshData();
			Presenter.ActivateWarning(moduleAreaSelected.ModulId);
		}

		/// <summary>
		/// Clicking the delete button to delete a model of a photo.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void OnClickModulanzahlLoeschen(object sender, EventArgs e)
		{
			// Without the PhotoPlan ini file there is nothing to delete and the display is left as
			// is; otherwise the display is refreshed whether or not the user confirms.
			PhotoPlan photoPlanToDelete = new PhotoPlan(moduleAreaSelected.ModulfeldId);
			if (!File.Exists(photoPlanToDelete.IniPath)) return;
			if (ShowQuestionBox(Properties.Resources.RS_PhotoPlanLoeschen) == DialogResult.Yes)
			{
				photoPlanToDelete.DeleteFolder();
			}
			RefreshModulAnzahlBerechneteLeistungAndPhotoPlan();
		}

		/// <summary>
		/// Activates the PvField to another module area after treeview node selection an shows the 
		/// actual component, eg. module area or verschattung or degradation.
		/// </summary>
		/// <param name="sender">UltraTree</param>
		/// <param name="e"></param>
		private void utModulflaechen_SelectionChanged(object sender, SelectEventArgs e)
		{
			// Only selections made while the tree has focus are handled, so the programmatic
			// selection in LoadTreeData does not switch areas.
			if (((Control)sender).Focused == false) return;

			if (e.NewSelections.Count == 0)
			{
				return;
			}
			// Level 0 is an area node; deeper nodes are sub pages, whose area index comes from the
			// parent node.
			bool isArea = utModulflaechen.SelectedNodes[0].Level == 0;
			// All three panels are hidden first so exactly one is shown afterwards.
			pnlModulflaeche.Visible = false;
			panelDegradation.Visible = false;
			pnlVerschattung.Visible = false;
			LoadAreasToTreeView(ModelClass.Instance.PVModule.Modulfelder.Count, isArea);
			int idx = e.NewSelections[0].Index;
			if (!isArea)
			{
				idx = e.NewSelections[0].Parent.Index;
			}			
			Presenter.ChangeModulArea(idx, isArea);
			// The presenter changes the model's selected area, so the cache is re-read before any
			// panel is filled.
			moduleAreaSelected = ModelClass.Instance.PVModule.ModulfeldSelected;
			if (isArea)
			{
				pnlModulflaeche.Visible = true;
				// Tag holds the help id for the panel now shown.
				Tag = HelpIDs.PVFieldModulflaeche;
				return;
			}
			// The sub page tag as an int picks the panel: 0 fills and shows shading, 1 fills and
			// shows degradation; any other value leaves all panels hidden.
			switch (utModulflaechen.SelectedNodes[0].Tag.ToInt())
			{
				case 0:
					RefreshDataVerschattungNormal();
					pnlVerschattung.Visible = true;
					Tag = HelpIDs.PVFieldVerschattung;
					break;

				case 1:
					RefreshDegradation();
					panelDegradation.Visible = true;
					Tag = HelpIDs.PVFieldModuldegradation;
					break;
			}
		}

		/// <summary>
		/// Renames the module area after editing its name in the tree.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void utModulflaechen_BeforeCellExitEditMode(object sender, BeforeCellExitEditModeEventArgs e)
		{
			// m_strOldModulflaeche is set only by utModulflaechen_CellValueChanged, so null means
			// the name was not edited.
			if (m_strOldModulflaeche == null) return;

			// The presenter renames the area and returns the name it kept; if that differs from
			// the edited text, the name was too long, so the cell shows the kept name and the edit
			// is not applied.
			string name = Presenter.RenameModulArea(m_strOldModulflaeche.ToString());
			if (name != m_strOldModulflaeche.ToString())
			{
				MessageBox.Show(Properties.Resources.RS_ModulflaechenNameZuLang);
				e.Cell.Value = name;
				e.ApplyChanges = false;
			}
			// The edited value is cleared so the next exit from edit mode without a change does
			// nothing.
			m_strOldModulflaeche = null;
			UpdateStatus();
		}

		private void utModulflaechen_CellValueChanged(object sender, CellValueChangedEventArgs e)
		{
			// Stores the current edited text for the rename check when editing ends.
			m_strOldModulflaeche = e.CurrentValue;
		}

		/// <summary>
		/// Imports the results of the PhotoPlan file to this module area.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void importManuellerPhotoplanDatei_ActiveObject_Click(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// Results are read from the area's PhotoPlan files and rejected as a whole if any
			// value is out of range.
			PhotoPlan photoPlanResults = new PhotoPlan(moduleAreaSelected.ModulfeldId);
			PhotoPlan.PhotoPlanResults results = photoPlanResults.Results;

			if (TestResultsForErrors(results)) return;
				
				// A roof area gets the results through the presenter and is redrawn; a direct area
				// gets them through the editors, whose ValueChanged handlers write them into the
				// model.
				if (moduleAreaSelected.IsRoof)
				{
					Presenter.ImportPhotoplanToRoof();
					CheckIfRoofAndLoad();
				}
				else			
				{
					udnPvfEingabeAnzahlModule.Value = results.NumberOfModules;
					udnPvfEingabeNeigung.Value = results.ModulesTilt;
				}
				ErrorController.Instance.CollectErrorsAndSend();
		}

		private void linkLabelModulnumCreator_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
            // The presenter opens the form that derives the module count from consumption.
            Presenter.ModulAnzahlAusVerbrauchForm();
		}

		private void fxdVerschattungAuswahlVerschattungsmethode_ValueChanged(object sender, EventArgs e)
		{
			// Horizon shading is used only when the second option is chosen and the horizon
			// feature is enabled; it hides the percentage input and shows the horizon panel.
			moduleAreaSelected.Verschattung.IsHorizontVerschattung = fxdVerschattungAuswahlVerschattungsmethode.CheckedIndex != 0
				&& FeatureSettings.Inst.WithHorizon;
			bool horizon = moduleAreaSelected.Verschattung.IsHorizontVerschattung;
			
			uhd_VerschattungProzent.Visible = !horizon;
			labVerschattungProzent.Visible = !horizon;
			pnlVerschattungsDarstellung.Visible = horizon;
		}
		private void linkLabelVerschattungOpenDialog_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// The dialog edits the selected area's simulation parameters directly and is shown
			// modally.
			FormVerlustePV dlg = new FormVerlustePV(moduleAreaSelected.Simulationsparameter, moduleAreaSelected.ModulflaechenName);
			dlg.ShowDialog();
		}

		private void ctxMenuPvfTree_Opening(object sender, CancelEventArgs e)
		{
			// On an area node the paste entry keeps the state LoadAreasToTreeView set.
			if (utModulflaechen.SelectedNodes[0].Level == 0) return;

			// Paste is disabled when the selected sub page and the saved kind differ, as
			// OnClickCopyItem would ignore that paste.
			if (utModulflaechen.SelectedNodes[0].Index == 0 && m_intVerschaDegrIdx == 1)
			{
				ctxMenuPvfTree.Items[IDX_MENU_PASTE].Enabled = false;
			}
			if (utModulflaechen.SelectedNodes[0].Index == 1 && m_intVerschaDegrIdx == 0)
			{
				ctxMenuPvfTree.Items[IDX_MENU_PASTE].Enabled = false;
			}
		}

        /// <summary>
        /// Set to pnlFastSelection in Initialize before the presenter's fast-selection setup is
        /// called.
        /// </summary>
        public Control FastSelctionHost { get; set; }

        /// <summary>
        /// Searches the best tilt and azimuth of the module area by simulation
        /// in three steps of decreasing grid size.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void linkLblDimension_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The wait cursor is shown while the three simulation passes run.
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            
            #region First calculation coarse grid
            // Each parameter list holds start, end and step, and resultList returns tilt at index
            // 0 and azimuth at index 1. The first pass covers tilt 0 to 90 in steps of 15 and
            // azimuth 0 to 360 in steps of 30.
            List<double> dblListNeigungParam = new List<double>();
            dblListNeigungParam.Add(0);
            dblListNeigungParam.Add(90);
            dblListNeigungParam.Add(15);
            
            List<double> dblListAusrichtungParam = new List<double>();
            dblListAusrichtungParam.Add(0);
            dblListAusrichtungParam.Add(360);
            dblListAusrichtungParam.Add(30);
            SimulationFrameworkController simControl = new SimulationFrameworkController();
            List<double> resultList = simControl.SimulateBestOrientation(moduleAreaSelected.ModulfeldId, 
                dblListNeigungParam, dblListAusrichtungParam);
            #endregion
            #region Second calculation i steps of 5
            // The second pass searches around the first result: tilt within 8 degrees in steps of
            // 4 and azimuth within 15 in steps of 5. A coarse result of tilt 30 and azimuth 180
            // gives 22 to 38 and 165 to 195.
            dblListNeigungParam.Clear();
            dblListNeigungParam.Add(resultList[0] - 8);
            dblListNeigungParam.Add(resultList[0] + 8);
            dblListNeigungParam.Add(4);
            
            dblListAusrichtungParam.Clear();
            dblListAusrichtungParam.Add(resultList[1] - 15);
            dblListAusrichtungParam.Add(resultList[1] + 15);
            dblListAusrichtungParam.Add(5);
            simControl = new SimulationFrameworkController();
            resultList = simControl.SimulateBestOrientation(moduleAreaSelected.ModulfeldId, 
                dblListNeigungParam, dblListAusrichtungParam);
            #endregion
            #region third calculation in steps of 1
            // The third pass narrows to tilt within 4 and azimuth within 5 in steps of 1; a second
            // result of 34 and 175 gives 30 to 38 and 170 to 180.
            dblListNeigungParam.Clear();
            dblListNeigungParam.Add(resultList[0] - 4);
            dblListNeigungParam.Add(resultList[0] + 4);
            dblListNeigungParam.Add(1);
            
            dblListAusrichtungParam.Clear();
            dblListAusrichtungParam.Add(resultList[1] - 5);
            dblListAusrichtungParam.Add(resultList[1] + 5);
            dblListAusrichtungParam.Add(1);
            simControl = new SimulationFrameworkController();
            resultList = simControl.SimulateBestOrientation(moduleAreaSelected.ModulfeldId, 
                dblListNeigungParam, dblListAusrichtungParam);
            #endregion
            // The results are truncated to int, stored in the model and then copied into the
            // editors, whose ValueChanged handlers write the same values back.
            moduleAreaSelected.ModulausrichtungDirekteEingabe.Value = (int)resultList[1];
            moduleAreaSelected.ModulneigungDirekteEingabe.Value = (int)resultList[0];
            udnPvfEingabeNeigung.Value = moduleAreaSelected.ModulneigungDirekteEingabe.Value;
            udnPvfEingabeAusrichtung.Value = moduleAreaSelected.ModulausrichtungDirekteEingabe.Value;
            RefreshCompassVisual();
            DimensionierungsfaktorBerechnen.Recalculate();
            UpdateStatus();
            this.Cursor = Cursors.Default;
        }

		#endregion

		/// <summary>
		/// Disposes the designer components with the control; the base class disposes the child
		/// controls.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary>
		/// Designer layout and wiring. Toolbar buttons and context menu entries share the same
		/// click handlers, the tree's AfterSelect goes to utModulflaechen_SelectionChanged, and
		/// both PhotoPlan buttons and the picture call OnClickPanel. The two tree column sets added
		/// here are the ones LoadTreeData picks by index 0 and 1.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucPvField));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet1 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
			Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn1 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn2 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet2 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn3 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet3 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
			Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode1 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
			Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode2 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
			Infragistics.Win.UltraWinTree.Override override1 = new Infragistics.Win.UltraWinTree.Override();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
			this.splitContainer = new System.Windows.Forms.SplitContainer();
			this.utModulflaechen = new Infragistics.Win.UltraWinTree.UltraTree();
			this.ctxMenuPvfTree = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.mnuNeu = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuKopieren = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuLoeschen = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuSeparator = new System.Windows.Forms.ToolStripSeparator();
			this.mnuVerlusteKopieren = new System.Windows.Forms.ToolStripMenuItem();
			this.mnuVerlusteEinfuegen = new System.Windows.Forms.ToolStripMenuItem();
			this.tsModulflaechen = new System.Windows.Forms.ToolStrip();
			this.btnNewModulArea = new System.Windows.Forms.ToolStripButton();
			this.btnCopyModulArea = new System.Windows.Forms.ToolStripButton();
			this.btnDeleteModulArea = new System.Windows.Forms.ToolStripButton();
			this.tsSeparator = new System.Windows.Forms.ToolStripSeparator();
			this.btnPvfSaveModulArea = new System.Windows.Forms.ToolStripButton();
			this.btnPvfPasteModulArea = new System.Windows.Forms.ToolStripButton();
			this.pnlModulflaeche = new System.Windows.Forms.Panel();
			this.tableModulflaeche = new System.Windows.Forms.TableLayoutPanel();
			this.pnlFastSelection = new System.Windows.Forms.Panel();
			this.lblEingabeart = new System.Windows.Forms.Label();
			this.rbPvfEingabeDirektGrafisch = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.labAnlagenanzahl = new System.Windows.Forms.Label();
			this.pnlModulanzahl = new System.Windows.Forms.Panel();
			this.uhTxtModulanzahlBerechnet = new System.Windows.Forms.Label();
			this.udnPvfEingabeAnzahlModule = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
			this.lblGeneratorleistungWert = new System.Windows.Forms.Label();
			this.pnlModulanzahlLinks = new System.Windows.Forms.Panel();
			this.linkLabelModulnumCreator = new System.Windows.Forms.LinkLabel();
			this.linkLabelDimensionierungsfaktor = new System.Windows.Forms.LinkLabel();
			this.lblAusrichtung = new System.Windows.Forms.Label();
			this.pnlAusrichtung = new System.Windows.Forms.Panel();
			this.lblModuleinheitenNeigungEinheit = new System.Windows.Forms.Label();
			this.uhTxtModulausrichtungBerechnet = new System.Windows.Forms.Label();
			this.lblAzimut = new System.Windows.Forms.Label();
			this.udnPvfEingabeAusrichtung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
			this.lblNeigung = new System.Windows.Forms.Label();
			this.pnlNeigung = new System.Windows.Forms.Panel();
			this.lblModuleinheitenAusrichtungEinheit = new System.Windows.Forms.Label();
			this.uhTxtModulneigungBerechnet = new System.Windows.Forms.Label();
			this.udnPvfEingabeNeigung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
			this.linkLblDimension = new System.Windows.Forms.LinkLabel();
			this.lblEinbausituation = new System.Windows.Forms.Label();
			this.pnlEinbausituation = new System.Windows.Forms.Panel();
			this.uhTxtModulflaechenlage = new System.Windows.Forms.Label();
			this.rfdPvfEingabeEinbausituation = new System.Windows.Forms.ComboBox();
			this.pnlKompass = new System.Windows.Forms.Panel();
			this.tableCulculationRoof = new System.Windows.Forms.TableLayoutPanel();
			this.uhTxtAufstDachAusrichtung = new System.Windows.Forms.Label();
			this.uhTxtAufstAufstaenderAngle = new System.Windows.Forms.Label();
			this.uhTxtAufstDachAusrichtungWert = new System.Windows.Forms.Label();
			this.uhTxtAufstAufstaenderAngleValue = new System.Windows.Forms.Label();
			this.pnlPvfModulausrichtung = new System.Windows.Forms.Panel();
			this.linkLabelWeitereParameter = new System.Windows.Forms.LinkLabel();
			this.guiPhotoPlan = new Infragistics.Win.Misc.UltraGroupBox();
			this.pnlPhotoPlan = new System.Windows.Forms.Panel();
			this.btnPhotoPlanLoeschen = new Infragistics.Win.Misc.UltraButton();
			this.btnPhotoPlanStarten = new Infragistics.Win.Misc.UltraButton();
			this.lbPhotoPlanResultsTitle = new System.Windows.Forms.LinkLabel();
			this.picbxImagePhotoplanPicture = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
			this.guiModulfeldeingabeGrafisch = new Infragistics.Win.Misc.UltraGroupBox();
			this.pnlModulfeldeingabeGrafisch = new System.Windows.Forms.Panel();
			this.btnEditRoof = new Infragistics.Win.Misc.UltraButton();
			this.pbModulflaeche = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
			this.pnlVerschattung = new System.Windows.Forms.Panel();
			this.tableVerschattung = new System.Windows.Forms.TableLayoutPanel();
			this.pnlVerschattungsDarstellung = new System.Windows.Forms.Panel();
			this.pnlVerschattungEingabe = new System.Windows.Forms.Panel();
			this.lblVerschattungsmethode = new System.Windows.Forms.Label();
			this.fxdVerschattungAuswahlVerschattungsmethode = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.labVerschattungProzent = new System.Windows.Forms.Label();
			this.uhd_VerschattungProzent = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
			this.panelDegradation = new System.Windows.Forms.Panel();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.tableMain = new System.Windows.Forms.TableLayoutPanel();
			this.guiModulflaechen = new Infragistics.Win.Misc.UltraGroupBox();
			this.pnlFooter = new System.Windows.Forms.Panel();
			this.lblGeneratorflaecheWertFooter = new System.Windows.Forms.Label();
			this.lblGeneratorflaecheFooter = new System.Windows.Forms.Label();
			this.lblGeneratorleistungWertFooter = new System.Windows.Forms.Label();
			this.lblGeneratorleistungFooter = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
			this.splitContainer.Panel1.SuspendLayout();
			this.splitContainer.Panel2.SuspendLayout();
			this.splitContainer.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.utModulflaechen)).BeginInit();
			this.ctxMenuPvfTree.SuspendLayout();
			this.tsModulflaechen.SuspendLayout();
			this.pnlModulflaeche.SuspendLayout();
			this.tableModulflaeche.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rbPvfEingabeDirektGrafisch)).BeginInit();
			this.pnlModulanzahl.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeAnzahlModule)).BeginInit();
			this.pnlModulanzahlLinks.SuspendLayout();
			this.pnlAusrichtung.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeAusrichtung)).BeginInit();
			this.pnlNeigung.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeNeigung)).BeginInit();
			this.pnlEinbausituation.SuspendLayout();
			this.pnlKompass.SuspendLayout();
			this.tableCulculationRoof.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.guiPhotoPlan)).BeginInit();
			this.guiPhotoPlan.SuspendLayout();
			this.pnlPhotoPlan.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.guiModulfeldeingabeGrafisch)).BeginInit();
			this.guiModulfeldeingabeGrafisch.SuspendLayout();
			this.pnlModulfeldeingabeGrafisch.SuspendLayout();
			this.pnlVerschattung.SuspendLayout();
			this.tableVerschattung.SuspendLayout();
			this.pnlVerschattungEingabe.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.fxdVerschattungAuswahlVerschattungsmethode)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.uhd_VerschattungProzent)).BeginInit();
			this.tableMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.guiModulflaechen)).BeginInit();
			this.guiModulflaechen.SuspendLayout();
			this.pnlFooter.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitContainer
			// 
			resources.ApplyResources(this.splitContainer, "splitContainer");
			this.splitContainer.BackColor = System.Drawing.SystemColors.Control;
			this.splitContainer.Name = "splitContainer";
			// 
			// splitContainer.Panel1
			// 
			this.splitContainer.Panel1.BackColor = System.Drawing.Color.White;
			this.splitContainer.Panel1.Controls.Add(this.utModulflaechen);
			this.splitContainer.Panel1.Controls.Add(this.tsModulflaechen);
			// 
			// splitContainer.Panel2
			// 
			resources.ApplyResources(this.splitContainer.Panel2, "splitContainer.Panel2");
			this.splitContainer.Panel2.BackColor = System.Drawing.Color.White;
			this.splitContainer.Panel2.Controls.Add(this.pnlModulflaeche);
			this.splitContainer.Panel2.Controls.Add(this.pnlVerschattung);
			this.splitContainer.Panel2.Controls.Add(this.panelDegradation);
			// 
			// utModulflaechen
			// 
			appearance1.ForeColor = System.Drawing.Color.Black;
			resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
			resources.ApplyResources(appearance1, "appearance1");
			appearance1.ForceApplyResources = "FontData|";
			this.utModulflaechen.Appearance = appearance1;
			this.utModulflaechen.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.utModulflaechen.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
			this.utModulflaechen.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
			this.utModulflaechen.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
			this.utModulflaechen.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
			appearance2.BackColor = System.Drawing.Color.White;
			appearance2.BackColor2 = System.Drawing.Color.White;
			appearance2.BorderColor = System.Drawing.Color.White;
			appearance2.BorderColor2 = System.Drawing.Color.White;
			appearance2.BorderColor3DBase = System.Drawing.Color.White;
			appearance2.ForeColor = System.Drawing.Color.White;
			resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
			resources.ApplyResources(appearance2, "appearance2");
			appearance2.ForceApplyResources = "FontData|";
			this.utModulflaechen.ColumnSettings.ColumnHeaderAppearance = appearance2;
			ultraTreeColumnSet1.AllowCellSizing = Infragistics.Win.UltraWinTree.LayoutSizing.Horizontal;
			ultraTreeColumnSet1.ColumnAutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
			appearance3.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
			resources.ApplyResources(appearance3, "appearance3");
			appearance3.ForceApplyResources = "FontData|";
			ultraTreeNodeColumn1.ActiveCellAppearance = appearance3;
			ultraTreeNodeColumn1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
			ultraTreeNodeColumn1.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
			appearance4.BorderColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
			resources.ApplyResources(appearance4, "appearance4");
			appearance4.ForceApplyResources = "FontData|";
			ultraTreeNodeColumn1.CellAppearance = appearance4;
			ultraTreeNodeColumn1.Key = "colImage";
			ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new System.Drawing.Size(30, 0);
			ultraTreeNodeColumn1.LayoutInfo.SpanX = 2;
			ultraTreeNodeColumn1.LayoutInfo.SpanY = 2;
			appearance5.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
			resources.ApplyResources(appearance5, "appearance5");
			appearance5.ForceApplyResources = "FontData|";
			ultraTreeNodeColumn2.ActiveCellAppearance = appearance5;
			ultraTreeNodeColumn2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full;
			ultraTreeNodeColumn2.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
			ultraTreeNodeColumn2.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None;
			ultraTreeNodeColumn2.CanShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.False;
			appearance6.BorderColor = System.Drawing.Color.DarkGray;
			appearance6.Cursor = System.Windows.Forms.Cursors.IBeam;
			resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
			resources.ApplyResources(appearance6, "appearance6");
			appearance6.ForceApplyResources = "FontData|";
			ultraTreeNodeColumn2.CellAppearance = appearance6;
			ultraTreeNodeColumn2.Key = "colName";
			ultraTreeNodeColumn2.LayoutInfo.PreferredCellSize = new System.Drawing.Size(100, 0);
			ultraTreeNodeColumn2.LayoutInfo.SpanX = 2;
			ultraTreeNodeColumn2.LayoutInfo.SpanY = 2;
			ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
			ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn2);
			ultraTreeColumnSet1.Key = "csModulflaeche";
			appearance7.BorderColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
			resources.ApplyResources(appearance7, "appearance7");
			appearance7.ForceApplyResources = "FontData|";
			ultraTreeColumnSet2.ActiveCellAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
			resources.ApplyResources(appearance8, "appearance8");
			appearance8.ForceApplyResources = "FontData|";
			ultraTreeNodeColumn3.CellAppearance = appearance8;
			ultraTreeNodeColumn3.Key = "colText";
			ultraTreeColumnSet2.Columns.Add(ultraTreeNodeColumn3);
			ultraTreeColumnSet2.Key = "csSubPage";
			this.utModulflaechen.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
			this.utModulflaechen.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet2);
			this.utModulflaechen.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
			this.utModulflaechen.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
			ultraTreeColumnSet3.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
			ultraTreeColumnSet3.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
			ultraTreeColumnSet3.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
			ultraTreeColumnSet3.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
			this.utModulflaechen.ColumnSettings.RootColumnSet = ultraTreeColumnSet3;
			this.utModulflaechen.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Never;
			this.utModulflaechen.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
			this.utModulflaechen.ContextMenuStrip = this.ctxMenuPvfTree;
			resources.ApplyResources(this.utModulflaechen, "utModulflaechen");
			this.utModulflaechen.FullRowSelect = true;
			this.utModulflaechen.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Never;
			this.utModulflaechen.HideSelection = false;
			this.utModulflaechen.ImageTransparentColor = System.Drawing.Color.Transparent;
			this.utModulflaechen.IncludeCollapsedDescendantsOnRangeSelection = Infragistics.Win.DefaultableBoolean.False;
			this.utModulflaechen.Name = "utModulflaechen";
			this.utModulflaechen.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
			this.utModulflaechen.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
			ultraTreeNode1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
			resources.ApplyResources(ultraTreeNode1, "ultraTreeNode1");
			ultraTreeNode1.ForceApplyResources = "";
			resources.ApplyResources(ultraTreeNode2, "ultraTreeNode2");
			ultraTreeNode2.ForceApplyResources = "";
			this.utModulflaechen.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
			ultraTreeNode1,
			ultraTreeNode2});
			appearance9.ForeColor = System.Drawing.Color.Black;
			resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
			resources.ApplyResources(appearance9, "appearance9");
			appearance9.ForceApplyResources = "FontData|";
			override1.ActiveNodeAppearance = appearance9;
			appearance10.ForeColor = System.Drawing.Color.Black;
			resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
			resources.ApplyResources(appearance10, "appearance10");
			appearance10.ForceApplyResources = "FontData|";
			override1.SelectedNodeAppearance = appearance10;
			this.utModulflaechen.Override = override1;
			this.utModulflaechen.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.ShowIfNeeded;
			this.utModulflaechen.SelectionBehavior = Infragistics.Win.UltraWinTree.SelectionBehavior.SingleSelect;
			this.utModulflaechen.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm;
			this.utModulflaechen.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.utModulflaechen_SelectionChanged);
			this.utModulflaechen.BeforeCellExitEditMode += new Infragistics.Win.UltraWinTree.BeforeCellExitEditModeEventHandler(this.utModulflaechen_BeforeCellExitEditMode);
			this.utModulflaechen.CellValueChanged += new Infragistics.Win.UltraWinTree.CellValueChangedEventHandler(this.utModulflaechen_CellValueChanged);
			// 
			// ctxMenuPvfTree
			// 
			this.ctxMenuPvfTree.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.mnuNeu,
			this.mnuKopieren,
			this.mnuLoeschen,
			this.mnuSeparator,
			this.mnuVerlusteKopieren,
			this.mnuVerlusteEinfuegen});
			this.ctxMenuPvfTree.Name = "ctxMenuPvfTree";
			resources.ApplyResources(this.ctxMenuPvfTree, "ctxMenuPvfTree");
			this.ctxMenuPvfTree.Opening += new System.ComponentModel.CancelEventHandler(this.ctxMenuPvfTree_Opening);
			// 
			// mnuNeu
			// 
			this.mnuNeu.Image = Images.neu;
			this.mnuNeu.Name = "mnuNeu";
			resources.ApplyResources(this.mnuNeu, "mnuNeu");
			this.mnuNeu.Click += new System.EventHandler(this.OnClickNew);
			// 
			// mnuKopieren
			// 
			this.mnuKopieren.Image = Images.kopieren;
			this.mnuKopieren.Name = "mnuKopieren";
			resources.ApplyResources(this.mnuKopieren, "mnuKopieren");
			this.mnuKopieren.Click += new System.EventHandler(this.OnClickCopy);
			// 
			// mnuLoeschen
			// 
			this.mnuLoeschen.Image = Images.loeschen;
			this.mnuLoeschen.Name = "mnuLoeschen";
			resources.ApplyResources(this.mnuLoeschen, "mnuLoeschen");
			this.mnuLoeschen.Click += new System.EventHandler(this.OnClickDelete);
			// 
			// mnuSeparator
			// 
			this.mnuSeparator.Name = "mnuSeparator";
			resources.ApplyResources(this.mnuSeparator, "mnuSeparator");
			// 
			// mnuVerlusteKopieren
			// 
			this.mnuVerlusteKopieren.Image = Images.kopieren;
			this.mnuVerlusteKopieren.Name = "mnuVerlusteKopieren";
			resources.ApplyResources(this.mnuVerlusteKopieren, "mnuVerlusteKopieren");
			this.mnuVerlusteKopieren.Click += new System.EventHandler(this.OnClickSaveItem);
			// 
			// mnuVerlusteEinfuegen
			// 
			this.mnuVerlusteEinfuegen.Image = Images.einfuegen;
			this.mnuVerlusteEinfuegen.Name = "mnuVerlusteEinfuegen";
			resources.ApplyResources(this.mnuVerlusteEinfuegen, "mnuVerlusteEinfuegen");
			this.mnuVerlusteEinfuegen.Click += new System.EventHandler(this.OnClickCopyItem);
			// 
			// tsModulflaechen
			// 
			this.tsModulflaechen.BackColor = System.Drawing.Color.White;
			this.tsModulflaechen.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.btnNewModulArea,
			this.btnCopyModulArea,
			this.btnDeleteModulArea,
			this.tsSeparator,
			this.btnPvfSaveModulArea,
			this.btnPvfPasteModulArea});
			this.tsModulflaechen.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
			resources.ApplyResources(this.tsModulflaechen, "tsModulflaechen");
			this.tsModulflaechen.Name = "tsModulflaechen";
			this.tsModulflaechen.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
			this.tsModulflaechen.TabStop = true;
			// 
			// btnNewModulArea
			// 
			this.btnNewModulArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnNewModulArea.Image = Images.neu;
			resources.ApplyResources(this.btnNewModulArea, "btnNewModulArea");
			this.btnNewModulArea.Name = "btnNewModulArea";
			this.btnNewModulArea.Click += new System.EventHandler(this.OnClickNew);
			// 
			// btnCopyModulArea
			// 
			this.btnCopyModulArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnCopyModulArea.Image = Images.kopieren;
			resources.ApplyResources(this.btnCopyModulArea, "btnCopyModulArea");
			this.btnCopyModulArea.Name = "btnCopyModulArea";
			this.btnCopyModulArea.Click += new System.EventHandler(this.OnClickCopy);
			// 
			// btnDeleteModulArea
			// 
			this.btnDeleteModulArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnDeleteModulArea.Image = Images.loeschen;
			resources.ApplyResources(this.btnDeleteModulArea, "btnDeleteModulArea");
			this.btnDeleteModulArea.Name = "btnDeleteModulArea";
			this.btnDeleteModulArea.Click += new System.EventHandler(this.OnClickDelete);
			// 
			// tsSeparator
			// 
			this.tsSeparator.Name = "tsSeparator";
			resources.ApplyResources(this.tsSeparator, "tsSeparator");
			// 
			// btnPvfSaveModulArea
			// 
			this.btnPvfSaveModulArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnPvfSaveModulArea.Image = Images.kopieren;
			resources.ApplyResources(this.btnPvfSaveModulArea, "btnPvfSaveModulArea");
			this.btnPvfSaveModulArea.Name = "btnPvfSaveModulArea";
			this.btnPvfSaveModulArea.Click += new System.EventHandler(this.OnClickSaveItem);
			// 
			// btnPvfPasteModulArea
			// 
			this.btnPvfPasteModulArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnPvfPasteModulArea.Image = Images.einfuegen;
			resources.ApplyResources(this.btnPvfPasteModulArea, "btnPvfPasteModulArea");
			this.btnPvfPasteModulArea.Name = "btnPvfPasteModulArea";
			this.btnPvfPasteModulArea.Click += new System.EventHandler(this.OnClickCopyItem);
			// 
			// pnlModulflaeche
			// 
			resources.ApplyResources(this.pnlModulflaeche, "pnlModulflaeche");
			this.pnlModulflaeche.Controls.Add(this.tableModulflaeche);
			this.pnlModulflaeche.Name = "pnlModulflaeche";
			// 
			// tableModulflaeche
			// 
			resources.ApplyResources(this.tableModulflaeche, "tableModulflaeche");
			this.tableModulflaeche.Controls.Add(this.pnlFastSelection, 1, 1);
			this.tableModulflaeche.Controls.Add(this.lblEingabeart, 1, 3);
			this.tableModulflaeche.Controls.Add(this.rbPvfEingabeDirektGrafisch, 2, 3);
			this.tableModulflaeche.Controls.Add(this.labAnlagenanzahl, 1, 5);
			this.tableModulflaeche.Controls.Add(this.pnlModulanzahl, 2, 5);
			this.tableModulflaeche.Controls.Add(this.pnlModulanzahlLinks, 4, 5);
			this.tableModulflaeche.Controls.Add(this.lblAusrichtung, 1, 6);
			this.tableModulflaeche.Controls.Add(this.pnlAusrichtung, 2, 6);
			this.tableModulflaeche.Controls.Add(this.lblNeigung, 1, 7);
			this.tableModulflaeche.Controls.Add(this.pnlNeigung, 2, 7);
			this.tableModulflaeche.Controls.Add(this.lblEinbausituation, 1, 8);
			this.tableModulflaeche.Controls.Add(this.pnlEinbausituation, 2, 8);
			this.tableModulflaeche.Controls.Add(this.pnlKompass, 4, 6);
			this.tableModulflaeche.Controls.Add(this.linkLabelWeitereParameter, 4, 8);
			this.tableModulflaeche.Controls.Add(this.guiPhotoPlan, 1, 10);
			this.tableModulflaeche.Controls.Add(this.guiModulfeldeingabeGrafisch, 4, 10);
			this.tableModulflaeche.Name = "tableModulflaeche";
			// 
			// pnlFastSelection
			// 
			this.pnlFastSelection.BackColor = System.Drawing.Color.White;
			this.tableModulflaeche.SetColumnSpan(this.pnlFastSelection, 6);
			resources.ApplyResources(this.pnlFastSelection, "pnlFastSelection");
			this.pnlFastSelection.Name = "pnlFastSelection";
			// 
			// lblEingabeart
			// 
			resources.ApplyResources(this.lblEingabeart, "lblEingabeart");
			this.lblEingabeart.Name = "lblEingabeart";
			// 
			// rbPvfEingabeDirektGrafisch
			// 
			this.rbPvfEingabeDirektGrafisch.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.tableModulflaeche.SetColumnSpan(this.rbPvfEingabeDirektGrafisch, 4);
			resources.ApplyResources(this.rbPvfEingabeDirektGrafisch, "rbPvfEingabeDirektGrafisch");
			this.rbPvfEingabeDirektGrafisch.GlyphInfo = Infragistics.Win.UIElementDrawParams.Office2007RadioButtonGlyphInfo;
			valueListItem1.DataValue = "Default Item";
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem1.ForceApplyResources = "";
			valueListItem2.DataValue = "ValueListItem1";
			resources.ApplyResources(valueListItem2, "valueListItem2");
			valueListItem2.ForceApplyResources = "";
			this.rbPvfEingabeDirektGrafisch.Items.AddRange(new Infragistics.Win.ValueListItem[] {
			valueListItem1,
			valueListItem2});
			this.rbPvfEingabeDirektGrafisch.ItemSpacingVertical = 5;
			this.rbPvfEingabeDirektGrafisch.Name = "rbPvfEingabeDirektGrafisch";
			this.rbPvfEingabeDirektGrafisch.TextIndentation = 10;
			this.rbPvfEingabeDirektGrafisch.ValueChanged += new System.EventHandler(this.radioButtonModuleMethod_CheckedChanged);
			// 
			// labAnlagenanzahl
			// 
			resources.ApplyResources(this.labAnlagenanzahl, "labAnlagenanzahl");
			this.labAnlagenanzahl.Name = "labAnlagenanzahl";
			// 
			// pnlModulanzahl
			// 
			this.pnlModulanzahl.Controls.Add(this.uhTxtModulanzahlBerechnet);
			this.pnlModulanzahl.Controls.Add(this.udnPvfEingabeAnzahlModule);
			this.pnlModulanzahl.Controls.Add(this.lblGeneratorleistungWert);
			resources.ApplyResources(this.pnlModulanzahl, "pnlModulanzahl");
			this.pnlModulanzahl.Name = "pnlModulanzahl";
			// 
			// uhTxtModulanzahlBerechnet
			// 
			resources.ApplyResources(this.uhTxtModulanzahlBerechnet, "uhTxtModulanzahlBerechnet");
			this.uhTxtModulanzahlBerechnet.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtModulanzahlBerechnet.Name = "uhTxtModulanzahlBerechnet";
			// 
			// udnPvfEingabeAnzahlModule
			// 
			resources.ApplyResources(this.udnPvfEingabeAnzahlModule, "udnPvfEingabeAnzahlModule");
			this.udnPvfEingabeAnzahlModule.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
			this.udnPvfEingabeAnzahlModule.MaskInput = "nnn,nnn";
			this.udnPvfEingabeAnzahlModule.Name = "udnPvfEingabeAnzahlModule";
			this.udnPvfEingabeAnzahlModule.PromptChar = ' ';
			this.udnPvfEingabeAnzahlModule.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
			this.udnPvfEingabeAnzahlModule.ValueChanged += new System.EventHandler(this.uedPvfEingabeAnzahlModule_ValueChanged);
			// 
			// lblGeneratorleistungWert
			// 
			resources.ApplyResources(this.lblGeneratorleistungWert, "lblGeneratorleistungWert");
			this.lblGeneratorleistungWert.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.lblGeneratorleistungWert.Name = "lblGeneratorleistungWert";
			// 
			// pnlModulanzahlLinks
			// 
			this.tableModulflaeche.SetColumnSpan(this.pnlModulanzahlLinks, 2);
			this.pnlModulanzahlLinks.Controls.Add(this.linkLabelModulnumCreator);
			this.pnlModulanzahlLinks.Controls.Add(this.linkLabelDimensionierungsfaktor);
			resources.ApplyResources(this.pnlModulanzahlLinks, "pnlModulanzahlLinks");
			this.pnlModulanzahlLinks.Name = "pnlModulanzahlLinks";
			// 
			// linkLabelModulnumCreator
			// 
			resources.ApplyResources(this.linkLabelModulnumCreator, "linkLabelModulnumCreator");
			this.linkLabelModulnumCreator.Name = "linkLabelModulnumCreator";
			this.linkLabelModulnumCreator.TabStop = true;
			this.linkLabelModulnumCreator.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelModulnumCreator_LinkClicked);
			// 
			// linkLabelDimensionierungsfaktor
			// 
			resources.ApplyResources(this.linkLabelDimensionierungsfaktor, "linkLabelDimensionierungsfaktor");
			this.linkLabelDimensionierungsfaktor.Name = "linkLabelDimensionierungsfaktor";
			this.linkLabelDimensionierungsfaktor.TabStop = true;
			this.linkLabelDimensionierungsfaktor.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelDimensionierungsfaktor_LinkClicked);
			// 
			// lblAusrichtung
			// 
			resources.ApplyResources(this.lblAusrichtung, "lblAusrichtung");
			this.lblAusrichtung.Name = "lblAusrichtung";
			// 
			// pnlAusrichtung
			// 
			this.pnlAusrichtung.Controls.Add(this.lblModuleinheitenNeigungEinheit);
			this.pnlAusrichtung.Controls.Add(this.uhTxtModulausrichtungBerechnet);
			this.pnlAusrichtung.Controls.Add(this.lblAzimut);
			this.pnlAusrichtung.Controls.Add(this.udnPvfEingabeAusrichtung);
			resources.ApplyResources(this.pnlAusrichtung, "pnlAusrichtung");
			this.pnlAusrichtung.Name = "pnlAusrichtung";
			// 
			// lblModuleinheitenNeigungEinheit
			// 
			resources.ApplyResources(this.lblModuleinheitenNeigungEinheit, "lblModuleinheitenNeigungEinheit");
			this.lblModuleinheitenNeigungEinheit.Name = "lblModuleinheitenNeigungEinheit";
			// 
			// uhTxtModulausrichtungBerechnet
			// 
			resources.ApplyResources(this.uhTxtModulausrichtungBerechnet, "uhTxtModulausrichtungBerechnet");
			this.uhTxtModulausrichtungBerechnet.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtModulausrichtungBerechnet.Name = "uhTxtModulausrichtungBerechnet";
			// 
			// lblAzimut
			// 
			resources.ApplyResources(this.lblAzimut, "lblAzimut");
			this.lblAzimut.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.lblAzimut.Name = "lblAzimut";
			// 
			// udnPvfEingabeAusrichtung
			// 
			resources.ApplyResources(this.udnPvfEingabeAusrichtung, "udnPvfEingabeAusrichtung");
			this.udnPvfEingabeAusrichtung.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
			this.udnPvfEingabeAusrichtung.MaskInput = "-nnn";
			this.udnPvfEingabeAusrichtung.Name = "udnPvfEingabeAusrichtung";
			this.udnPvfEingabeAusrichtung.PromptChar = ' ';
			this.udnPvfEingabeAusrichtung.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
			this.udnPvfEingabeAusrichtung.ValueChanged += new System.EventHandler(this.udnPvfEingabeAusrichtung_ValueChanged);
			// 
			// lblNeigung
			// 
			resources.ApplyResources(this.lblNeigung, "lblNeigung");
			this.lblNeigung.Name = "lblNeigung";
			// 
			// pnlNeigung
			// 
			this.pnlNeigung.Controls.Add(this.lblModuleinheitenAusrichtungEinheit);
			this.pnlNeigung.Controls.Add(this.uhTxtModulneigungBerechnet);
			this.pnlNeigung.Controls.Add(this.udnPvfEingabeNeigung);
			this.pnlNeigung.Controls.Add(this.linkLblDimension);
			resources.ApplyResources(this.pnlNeigung, "pnlNeigung");
			this.pnlNeigung.Name = "pnlNeigung";
			// 
			// lblModuleinheitenAusrichtungEinheit
			// 
			resources.ApplyResources(this.lblModuleinheitenAusrichtungEinheit, "lblModuleinheitenAusrichtungEinheit");
			this.lblModuleinheitenAusrichtungEinheit.Name = "lblModuleinheitenAusrichtungEinheit";
			// 
			// uhTxtModulneigungBerechnet
			// 
			resources.ApplyResources(this.uhTxtModulneigungBerechnet, "uhTxtModulneigungBerechnet");
			this.uhTxtModulneigungBerechnet.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtModulneigungBerechnet.Name = "uhTxtModulneigungBerechnet";
			// 
			// udnPvfEingabeNeigung
			// 
			resources.ApplyResources(this.udnPvfEingabeNeigung, "udnPvfEingabeNeigung");
			this.udnPvfEingabeNeigung.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
			this.udnPvfEingabeNeigung.MaskInput = "nnn";
			this.udnPvfEingabeNeigung.Name = "udnPvfEingabeNeigung";
			this.udnPvfEingabeNeigung.PromptChar = ' ';
			this.udnPvfEingabeNeigung.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
			this.udnPvfEingabeNeigung.ValueChanged += new System.EventHandler(this.udnPvfEingabeNeigung_ValueChanged);
			// 
			// linkLblDimension
			// 
			resources.ApplyResources(this.linkLblDimension, "linkLblDimension");
			this.linkLblDimension.Name = "linkLblDimension";
			this.linkLblDimension.TabStop = true;
			this.linkLblDimension.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLblDimension_LinkClicked);
			// 
			// lblEinbausituation
			// 
			resources.ApplyResources(this.lblEinbausituation, "lblEinbausituation");
			this.lblEinbausituation.Name = "lblEinbausituation";
			// 
			// pnlEinbausituation
			// 
			this.pnlEinbausituation.Controls.Add(this.uhTxtModulflaechenlage);
			this.pnlEinbausituation.Controls.Add(this.rfdPvfEingabeEinbausituation);
			resources.ApplyResources(this.pnlEinbausituation, "pnlEinbausituation");
			this.pnlEinbausituation.Name = "pnlEinbausituation";
			// 
			// uhTxtModulflaechenlage
			// 
			resources.ApplyResources(this.uhTxtModulflaechenlage, "uhTxtModulflaechenlage");
			this.uhTxtModulflaechenlage.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtModulflaechenlage.Name = "uhTxtModulflaechenlage";
			// 
			// rfdPvfEingabeEinbausituation
			// 
			resources.ApplyResources(this.rfdPvfEingabeEinbausituation, "rfdPvfEingabeEinbausituation");
			this.rfdPvfEingabeEinbausituation.BackColor = System.Drawing.SystemColors.Window;
			this.rfdPvfEingabeEinbausituation.FormattingEnabled = true;
			this.rfdPvfEingabeEinbausituation.Name = "rfdPvfEingabeEinbausituation";
			this.rfdPvfEingabeEinbausituation.SelectedIndexChanged += new System.EventHandler(this.rfdPvfEingabeEinbausituation_SelectedIndexChanged);
			// 
			// pnlKompass
			// 
			this.tableModulflaeche.SetColumnSpan(this.pnlKompass, 2);
			this.pnlKompass.Controls.Add(this.tableCulculationRoof);
			this.pnlKompass.Controls.Add(this.pnlPvfModulausrichtung);
			resources.ApplyResources(this.pnlKompass, "pnlKompass");
			this.pnlKompass.Name = "pnlKompass";
			this.tableModulflaeche.SetRowSpan(this.pnlKompass, 2);
			// 
			// tableCulculationRoof
			// 
			resources.ApplyResources(this.tableCulculationRoof, "tableCulculationRoof");
			this.tableCulculationRoof.Controls.Add(this.uhTxtAufstDachAusrichtung, 0, 0);
			this.tableCulculationRoof.Controls.Add(this.uhTxtAufstAufstaenderAngle, 0, 1);
			this.tableCulculationRoof.Controls.Add(this.uhTxtAufstDachAusrichtungWert, 1, 0);
			this.tableCulculationRoof.Controls.Add(this.uhTxtAufstAufstaenderAngleValue, 1, 1);
			this.tableCulculationRoof.Name = "tableCulculationRoof";
			// 
			// uhTxtAufstDachAusrichtung
			// 
			resources.ApplyResources(this.uhTxtAufstDachAusrichtung, "uhTxtAufstDachAusrichtung");
			this.uhTxtAufstDachAusrichtung.Name = "uhTxtAufstDachAusrichtung";
			// 
			// uhTxtAufstAufstaenderAngle
			// 
			resources.ApplyResources(this.uhTxtAufstAufstaenderAngle, "uhTxtAufstAufstaenderAngle");
			this.uhTxtAufstAufstaenderAngle.Name = "uhTxtAufstAufstaenderAngle";
			// 
			// uhTxtAufstDachAusrichtungWert
			// 
			resources.ApplyResources(this.uhTxtAufstDachAusrichtungWert, "uhTxtAufstDachAusrichtungWert");
			this.uhTxtAufstDachAusrichtungWert.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtAufstDachAusrichtungWert.Name = "uhTxtAufstDachAusrichtungWert";
			// 
			// uhTxtAufstAufstaenderAngleValue
			// 
			resources.ApplyResources(this.uhTxtAufstAufstaenderAngleValue, "uhTxtAufstAufstaenderAngleValue");
			this.uhTxtAufstAufstaenderAngleValue.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
			this.uhTxtAufstAufstaenderAngleValue.Name = "uhTxtAufstAufstaenderAngleValue";
			// 
			// pnlPvfModulausrichtung
			// 
			resources.ApplyResources(this.pnlPvfModulausrichtung, "pnlPvfModulausrichtung");
			this.pnlPvfModulausrichtung.Name = "pnlPvfModulausrichtung";
			this.pnlPvfModulausrichtung.Paint += new System.Windows.Forms.PaintEventHandler(this.OnPaintPvfEingabeDirekt);
			// 
			// linkLabelWeitereParameter
			// 
			resources.ApplyResources(this.linkLabelWeitereParameter, "linkLabelWeitereParameter");
			this.tableModulflaeche.SetColumnSpan(this.linkLabelWeitereParameter, 2);
			this.linkLabelWeitereParameter.Name = "linkLabelWeitereParameter";
			this.linkLabelWeitereParameter.TabStop = true;
			this.linkLabelWeitereParameter.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelVerschattungOpenDialog_LinkClicked);
			// 
			// guiPhotoPlan
			// 
			this.tableModulflaeche.SetColumnSpan(this.guiPhotoPlan, 2);
			this.guiPhotoPlan.Controls.Add(this.pnlPhotoPlan);
			resources.ApplyResources(this.guiPhotoPlan, "guiPhotoPlan");
			this.guiPhotoPlan.Name = "guiPhotoPlan";
			// 
			// pnlPhotoPlan
			// 
			resources.ApplyResources(this.pnlPhotoPlan, "pnlPhotoPlan");
			this.pnlPhotoPlan.Controls.Add(this.btnPhotoPlanLoeschen);
			this.pnlPhotoPlan.Controls.Add(this.btnPhotoPlanStarten);
			this.pnlPhotoPlan.Controls.Add(this.lbPhotoPlanResultsTitle);
			this.pnlPhotoPlan.Controls.Add(this.picbxImagePhotoplanPicture);
			this.pnlPhotoPlan.Name = "pnlPhotoPlan";
			// 
			// btnPhotoPlanLoeschen
			// 
			appearance11.Image = Images.loeschen;
			this.btnPhotoPlanLoeschen.Appearance = appearance11;
			resources.ApplyResources(this.btnPhotoPlanLoeschen, "btnPhotoPlanLoeschen");
			this.btnPhotoPlanLoeschen.Name = "btnPhotoPlanLoeschen";
			this.toolTip.SetToolTip(this.btnPhotoPlanLoeschen, resources.GetString("btnPhotoPlanLoeschen.ToolTip"));
			this.btnPhotoPlanLoeschen.Click += new System.EventHandler(this.OnClickModulanzahlLoeschen);
			// 
			// btnPhotoPlanStarten
			// 
			appearance12.Image = Images.bearbeiten;
			this.btnPhotoPlanStarten.Appearance = appearance12;
			resources.ApplyResources(this.btnPhotoPlanStarten, "btnPhotoPlanStarten");
			this.btnPhotoPlanStarten.Name = "btnPhotoPlanStarten";
			this.toolTip.SetToolTip(this.btnPhotoPlanStarten, resources.GetString("btnPhotoPlanStarten.ToolTip"));
			this.btnPhotoPlanStarten.Click += new System.EventHandler(this.OnClickPanel);
			// 
			// lbPhotoPlanResultsTitle
			// 
			resources.ApplyResources(this.lbPhotoPlanResultsTitle, "lbPhotoPlanResultsTitle");
			this.lbPhotoPlanResultsTitle.Name = "lbPhotoPlanResultsTitle";
			this.lbPhotoPlanResultsTitle.TabStop = true;
			this.lbPhotoPlanResultsTitle.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.importManuellerPhotoplanDatei_ActiveObject_Click);
			// 
			// picbxImagePhotoplanPicture
			// 
			resources.ApplyResources(this.picbxImagePhotoplanPicture, "picbxImagePhotoplanPicture");
			this.picbxImagePhotoplanPicture.BorderShadowColor = System.Drawing.Color.Empty;
			this.picbxImagePhotoplanPicture.Name = "picbxImagePhotoplanPicture";
			// 
			// guiModulfeldeingabeGrafisch
			// 
			this.tableModulflaeche.SetColumnSpan(this.guiModulfeldeingabeGrafisch, 3);
			this.guiModulfeldeingabeGrafisch.Controls.Add(this.pnlModulfeldeingabeGrafisch);
			resources.ApplyResources(this.guiModulfeldeingabeGrafisch, "guiModulfeldeingabeGrafisch");
			this.guiModulfeldeingabeGrafisch.Name = "guiModulfeldeingabeGrafisch";
			// 
			// pnlModulfeldeingabeGrafisch
			// 
			resources.ApplyResources(this.pnlModulfeldeingabeGrafisch, "pnlModulfeldeingabeGrafisch");
			this.pnlModulfeldeingabeGrafisch.Controls.Add(this.btnEditRoof);
			this.pnlModulfeldeingabeGrafisch.Controls.Add(this.pbModulflaeche);
			this.pnlModulfeldeingabeGrafisch.Name = "pnlModulfeldeingabeGrafisch";
			// 
			// btnEditRoof
			// 
			appearance13.Image = Images.bearbeiten;
			this.btnEditRoof.Appearance = appearance13;
			resources.ApplyResources(this.btnEditRoof, "btnEditRoof");
			this.btnEditRoof.Name = "btnEditRoof";
			this.btnEditRoof.Click += new System.EventHandler(this.OnClickNewAufstaen);
			// 
			// pbModulflaeche
			// 
			resources.ApplyResources(this.pbModulflaeche, "pbModulflaeche");
			appearance14.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224);
			this.pbModulflaeche.Appearance = appearance14;
			this.pbModulflaeche.BorderShadowColor = System.Drawing.Color.Empty;
			this.pbModulflaeche.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.pbModulflaeche.Cursor = System.Windows.Forms.Cursors.Hand;
			this.pbModulflaeche.Name = "pbModulflaeche";
			this.pbModulflaeche.TabStop = true;
			this.pbModulflaeche.Click += new System.EventHandler(this.OnClickNewAufstaen);
			// 
			// pnlVerschattung
			// 
			this.pnlVerschattung.Controls.Add(this.tableVerschattung);
			resources.ApplyResources(this.pnlVerschattung, "pnlVerschattung");
			this.pnlVerschattung.Name = "pnlVerschattung";
			// 
			// tableVerschattung
			// 
			resources.ApplyResources(this.tableVerschattung, "tableVerschattung");
			this.tableVerschattung.Controls.Add(this.pnlVerschattungsDarstellung, 1, 2);
			this.tableVerschattung.Controls.Add(this.pnlVerschattungEingabe, 1, 1);
			this.tableVerschattung.Name = "tableVerschattung";
			// 
			// pnlVerschattungsDarstellung
			// 
			resources.ApplyResources(this.pnlVerschattungsDarstellung, "pnlVerschattungsDarstellung");
			this.pnlVerschattungsDarstellung.Name = "pnlVerschattungsDarstellung";
			// 
			// pnlVerschattungEingabe
			// 
			this.pnlVerschattungEingabe.Controls.Add(this.lblVerschattungsmethode);
			this.pnlVerschattungEingabe.Controls.Add(this.fxdVerschattungAuswahlVerschattungsmethode);
			this.pnlVerschattungEingabe.Controls.Add(this.labVerschattungProzent);
			this.pnlVerschattungEingabe.Controls.Add(this.uhd_VerschattungProzent);
			resources.ApplyResources(this.pnlVerschattungEingabe, "pnlVerschattungEingabe");
			this.pnlVerschattungEingabe.Name = "pnlVerschattungEingabe";
			// 
			// lblVerschattungsmethode
			// 
			resources.ApplyResources(this.lblVerschattungsmethode, "lblVerschattungsmethode");
			this.lblVerschattungsmethode.Name = "lblVerschattungsmethode";
			// 
			// fxdVerschattungAuswahlVerschattungsmethode
			// 
			resources.ApplyResources(this.fxdVerschattungAuswahlVerschattungsmethode, "fxdVerschattungAuswahlVerschattungsmethode");
			this.fxdVerschattungAuswahlVerschattungsmethode.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			this.fxdVerschattungAuswahlVerschattungsmethode.GlyphInfo = Infragistics.Win.UIElementDrawParams.Office2007RadioButtonGlyphInfo;
			valueListItem3.DataValue = "Default Item";
			resources.ApplyResources(valueListItem3, "valueListItem3");
			valueListItem3.ForceApplyResources = "";
			valueListItem4.DataValue = "ValueListItem1";
			resources.ApplyResources(valueListItem4, "valueListItem4");
			valueListItem4.ForceApplyResources = "";
			this.fxdVerschattungAuswahlVerschattungsmethode.Items.AddRange(new Infragistics.Win.ValueListItem[] {
			valueListItem3,
			valueListItem4});
			this.fxdVerschattungAuswahlVerschattungsmethode.ItemSpacingVertical = 5;
			this.fxdVerschattungAuswahlVerschattungsmethode.Name = "fxdVerschattungAuswahlVerschattungsmethode";
			this.fxdVerschattungAuswahlVerschattungsmethode.ValueChanged += new System.EventHandler(this.fxdVerschattungAuswahlVerschattungsmethode_ValueChanged);
			// 
			// labVerschattungProzent
			// 
			resources.ApplyResources(this.labVerschattungProzent, "labVerschattungProzent");
			this.labVerschattungProzent.Name = "labVerschattungProzent";
			// 
			// uhd_VerschattungProzent
			// 
			resources.ApplyResources(this.uhd_VerschattungProzent, "uhd_VerschattungProzent");
			this.uhd_VerschattungProzent.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
			this.uhd_VerschattungProzent.MaskInput = "{double:3.1}";
			this.uhd_VerschattungProzent.Name = "uhd_VerschattungProzent";
			this.uhd_VerschattungProzent.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
			this.uhd_VerschattungProzent.PromptChar = ' ';
			this.uhd_VerschattungProzent.ValueChanged += new System.EventHandler(this.uhd_VerschattungProzent_ValueChanged);
			// 
			// panelDegradation
			// 
			resources.ApplyResources(this.panelDegradation, "panelDegradation");
			this.panelDegradation.Name = "panelDegradation";
			// 
			// tableMain
			// 
			resources.ApplyResources(this.tableMain, "tableMain");
			this.tableMain.Controls.Add(this.guiModulflaechen, 1, 2);
			this.tableMain.Controls.Add(this.pnlFooter, 2, 3);
			this.tableMain.Name = "tableMain";
			// 
			// guiModulflaechen
			// 
			this.guiModulflaechen.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid;
			this.tableMain.SetColumnSpan(this.guiModulflaechen, 2);
			this.guiModulflaechen.Controls.Add(this.splitContainer);
			resources.ApplyResources(this.guiModulflaechen, "guiModulflaechen");
			this.guiModulflaechen.Name = "guiModulflaechen";
			this.guiModulflaechen.UseAppStyling = false;
			// 
			// pnlFooter
			// 
			this.pnlFooter.Controls.Add(this.lblGeneratorflaecheWertFooter);
			this.pnlFooter.Controls.Add(this.lblGeneratorflaecheFooter);
			this.pnlFooter.Controls.Add(this.lblGeneratorleistungWertFooter);
			this.pnlFooter.Controls.Add(this.lblGeneratorleistungFooter);
			resources.ApplyResources(this.pnlFooter, "pnlFooter");
			this.pnlFooter.ForeColor = System.Drawing.Color.Black;
			this.pnlFooter.Name = "pnlFooter";
			// 
			// lblGeneratorflaecheWertFooter
			// 
			resources.ApplyResources(this.lblGeneratorflaecheWertFooter, "lblGeneratorflaecheWertFooter");
			this.lblGeneratorflaecheWertFooter.Name = "lblGeneratorflaecheWertFooter";
			// 
			// lblGeneratorflaecheFooter
			// 
			resources.ApplyResources(this.lblGeneratorflaecheFooter, "lblGeneratorflaecheFooter");
			this.lblGeneratorflaecheFooter.Name = "lblGeneratorflaecheFooter";
			// 
			// lblGeneratorleistungWertFooter
			// 
			resources.ApplyResources(this.lblGeneratorleistungWertFooter, "lblGeneratorleistungWertFooter");
			this.lblGeneratorleistungWertFooter.Name = "lblGeneratorleistungWertFooter";
			// 
			// lblGeneratorleistungFooter
			// 
			resources.ApplyResources(this.lblGeneratorleistungFooter, "lblGeneratorleistungFooter");
			this.lblGeneratorleistungFooter.Name = "lblGeneratorleistungFooter";
			// 
			// ucPvField
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.BackColor = System.Drawing.SystemColors.HighlightText;
			this.Controls.Add(this.tableMain);
			this.Name = "ucPvField";
			this.Tag = "PVField";
			this.splitContainer.Panel1.ResumeLayout(false);
			this.splitContainer.Panel1.PerformLayout();
			this.splitContainer.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
			this.splitContainer.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.utModulflaechen)).EndInit();
			this.ctxMenuPvfTree.ResumeLayout(false);
			this.tsModulflaechen.ResumeLayout(false);
			this.tsModulflaechen.PerformLayout();
			this.pnlModulflaeche.ResumeLayout(false);
			this.tableModulflaeche.ResumeLayout(false);
			this.tableModulflaeche.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.rbPvfEingabeDirektGrafisch)).EndInit();
			this.pnlModulanzahl.ResumeLayout(false);
			this.pnlModulanzahl.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeAnzahlModule)).EndInit();
			this.pnlModulanzahlLinks.ResumeLayout(false);
			this.pnlModulanzahlLinks.PerformLayout();
			this.pnlAusrichtung.ResumeLayout(false);
			this.pnlAusrichtung.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeAusrichtung)).EndInit();
			this.pnlNeigung.ResumeLayout(false);
			this.pnlNeigung.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.udnPvfEingabeNeigung)).EndInit();
			this.pnlEinbausituation.ResumeLayout(false);
			this.pnlEinbausituation.PerformLayout();
			this.pnlKompass.ResumeLayout(false);
			this.tableCulculationRoof.ResumeLayout(false);
			this.tableCulculationRoof.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.guiPhotoPlan)).EndInit();
			this.guiPhotoPlan.ResumeLayout(false);
			this.pnlPhotoPlan.ResumeLayout(false);
			this.pnlPhotoPlan.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.guiModulfeldeingabeGrafisch)).EndInit();
			this.guiModulfeldeingabeGrafisch.ResumeLayout(false);
			this.pnlModulfeldeingabeGrafisch.ResumeLayout(false);
			this.pnlVerschattung.ResumeLayout(false);
			this.tableVerschattung.ResumeLayout(false);
			this.pnlVerschattungEingabe.ResumeLayout(false);
			this.pnlVerschattungEingabe.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.fxdVerschattungAuswahlVerschattungsmethode)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.uhd_VerschattungProzent)).EndInit();
			this.tableMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.guiModulflaechen)).EndInit();
			this.guiModulflaechen.ResumeLayout(false);
			this.pnlFooter.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion
    }
}
