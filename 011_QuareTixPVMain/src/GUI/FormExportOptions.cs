/*
 * Lets the user edit an ExportOptions object in place. The constructor builds the controls, stores
 * the caller's options and calls Display to load the radio buttons and separator text from them.
 * Only the OK click calls Set, which writes the selections back into that same object, so Cancel
 * leaves it untouched. Both CheckedChanged handlers enable the custom separator box only while the
 * custom choice is checked.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

using QuareTix.Common.Forms;
using QuareTix.PV.Main.Model.Serialization;

namespace QuareTix.PV.Main.GUI
{
	/// <summary>
	/// This form allows to export options to specify units for exporting tables.
	/// </summary>
	public class FormExportOptions : Form
	{
		#region Fields and Controls

		/// <summary>
		/// This is the caller's own reference, not a copy, so Set changes the caller's object
		/// directly.
		/// </summary>
		private ExportOptions _exportOptions;

		private IContainer components = null;
		private Panel _mainPanel;
		private Panel _energyPanel;
		private Label _lblEnergy;
		private RadioButton _rbtnkWh;
		private RadioButton _rbtnWh;
		private RadioButton _rbtnWsh;
		private Panel _temperaturePanel;
		private Label _lblTemperature;
		private RadioButton _rbtnK;
		private RadioButton _rbtnC;
		private Panel _separatorPanel;
		private Label _lblSeparator;
		private TextBox _tbCustSeparator;
		private Label _lblListSeparator;
		private RadioButton _rbtnSystem;
		private RadioButton _rbtnCustomSeparator;
		private TableLayoutPanel _tableLayout;
		private Panel _buttonPanel;
		private Button _buttonCancel;
		private Button _buttonOK;

		#endregion



		#region Construction and Destruction
		public FormExportOptions(ExportOptions exportOptions)
		{
			InitializeComponent();
			// Runs after InitializeComponent, so the controls it is applied to already exist.
			GuiConfig.Instance.ConfigureControls(this);
			this._mainPanel.BackColor = GuiConfig.Instance.BackGround;

			// Save params
			_exportOptions = exportOptions;

			// Display
			this.Display();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion



		#region Public functions

		/// <summary>
		/// Get the export options.
		/// </summary>
		/// <returns>Export options</returns>
		public ExportOptions GetOptions()
		{
			return _exportOptions;
		}

		#endregion



		#region Event handling
		/// <summary>
		/// Set runs inside the Click handler, before the modal dialog returns with DialogResult.OK.
		/// </summary>
		private void _buttonOK_Click(object sender, EventArgs e)
		{
			// Set variables and leave
			this.Set();
		}

		/// <summary>
		/// Wired to _rbtnSystem, not to an energy button. It does the same as the custom separator
		/// handler.
		/// </summary>
		private void _rbtnWsh_CheckedChanged(object sender, EventArgs e)
		{
			_tbCustSeparator.Enabled = _rbtnCustomSeparator.Checked;
		}

		private void _rbtnStandardUnits_CheckedChanged(object sender, EventArgs e)
		{
			_tbCustSeparator.Enabled = _rbtnCustomSeparator.Checked;
		}
		#endregion


		
		#region private functions

		/// <summary>
		/// Display the parameters
		/// </summary>
		private void Display()
		{
			// Check display of list separator
			_lblSeparator.Text = _exportOptions.GetLabelTextForSeparator();

			// Check radio buttons
			_rbtnkWh.Checked = _exportOptions.IsEnergyInKWh();
			_rbtnWh.Checked = _exportOptions.IsEnergyInWh();
			// Ws is the fallback when neither kWh nor Wh applies, which matches the last branch in
			// Set.
			_rbtnWsh.Checked = !_exportOptions.IsEnergyInWh() && !_exportOptions.IsEnergyInKWh();
			_rbtnC.Checked = _exportOptions.IsTemperatureInC();
			_rbtnK.Checked = !_exportOptions.IsTemperatureInC();

			// Check radio buttons for list separator
			_rbtnSystem.Checked = _exportOptions.IsListSepSystem();
			_rbtnCustomSeparator.Checked = !_exportOptions.IsListSepSystem();
			_tbCustSeparator.Text = _exportOptions.ListSeparatorCustom;
			// Set explicitly because the CheckedChanged handlers may not fire if the checked state
			// equals the designer default.
			_tbCustSeparator.Enabled = _rbtnCustomSeparator.Checked;
		}

		/// <summary>
		/// Save the parameters.
		/// </summary>
		private void Set()
		{
			_exportOptions.EnergyUnit = _rbtnkWh.Checked ? _exportOptions.kWh
															: _rbtnWh.Checked ? _exportOptions.Wh
																				: _exportOptions.Ws;
			_exportOptions.TemperatureUnit = _rbtnC.Checked ? _exportOptions.C : _exportOptions.K;
			// The system choice takes the current culture's list separator when saving, for
			// example "," for en-US or ";" for de-DE.
			_exportOptions.ListSeparator = _rbtnSystem.Checked ? CultureInfo.CurrentCulture.TextInfo.ListSeparator : _tbCustSeparator.Text;
			// The custom text is kept even when the system separator is chosen, so Display shows
			// it again next time.
			_exportOptions.ListSeparatorCustom = _tbCustSeparator.Text;
		}

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FormExportOptions));
			this._mainPanel = new Panel();
			this._energyPanel = new Panel();
			this._lblEnergy = new Label();
			this._rbtnkWh = new RadioButton();
			this._rbtnWh = new RadioButton();
			this._rbtnWsh = new RadioButton();
			this._temperaturePanel = new Panel();
			this._lblTemperature = new Label();
			this._rbtnK = new RadioButton();
			this._rbtnC = new RadioButton();
			this._separatorPanel = new Panel();
			this._lblSeparator = new Label();
			this._tbCustSeparator = new TextBox();
			this._lblListSeparator = new Label();
			this._rbtnSystem = new RadioButton();
			this._rbtnCustomSeparator = new RadioButton();
			this._tableLayout = new TableLayoutPanel();
			this._buttonPanel = new Panel();
			this._buttonCancel = new Button();
			this._buttonOK = new Button();
			this._mainPanel.SuspendLayout();
			this._energyPanel.SuspendLayout();
			this._temperaturePanel.SuspendLayout();
			this._separatorPanel.SuspendLayout();
			this._tableLayout.SuspendLayout();
			this._buttonPanel.SuspendLayout();
			this.SuspendLayout();
			//
			// _mainPanel
			//
			this._mainPanel.Controls.Add(this._energyPanel);
			this._mainPanel.Controls.Add(this._temperaturePanel);
			this._mainPanel.Controls.Add(this._separatorPanel);
			resources.ApplyResources(this._mainPanel, "_mainPanel");
			this._mainPanel.Name = "_mainPanel";
			//
			// _energyPanel
			//
			this._energyPanel.Controls.Add(this._lblEnergy);
			this._energyPanel.Controls.Add(this._rbtnkWh);
			this._energyPanel.Controls.Add(this._rbtnWh);
			this._energyPanel.Controls.Add(this._rbtnWsh);
			resources.ApplyResources(this._energyPanel, "_energyPanel");
			this._energyPanel.Name = "_energyPanel";
			//
			// _lblEnergy
			//
			resources.ApplyResources(this._lblEnergy, "_lblEnergy");
			this._lblEnergy.Name = "_lblEnergy";
			//
			// _rbtnkWh
			//
			resources.ApplyResources(this._rbtnkWh, "_rbtnkWh");
			this._rbtnkWh.Checked = true;
			this._rbtnkWh.Name = "_rbtnkWh";
			this._rbtnkWh.TabStop = true;
			this._rbtnkWh.UseVisualStyleBackColor = true;
			//
			// _rbtnWh
			//
			resources.ApplyResources(this._rbtnWh, "_rbtnWh");
			this._rbtnWh.Name = "_rbtnWh";
			this._rbtnWh.UseVisualStyleBackColor = true;
			//
			// _rbtnWsh
			//
			resources.ApplyResources(this._rbtnWsh, "_rbtnWsh");
			this._rbtnWsh.Name = "_rbtnWsh";
			this._rbtnWsh.UseVisualStyleBackColor = true;
			//
			// _temperaturePanel
			//
			this._temperaturePanel.Controls.Add(this._lblTemperature);
			this._temperaturePanel.Controls.Add(this._rbtnK);
			this._temperaturePanel.Controls.Add(this._rbtnC);
			resources.ApplyResources(this._temperaturePanel, "_temperaturePanel");
			this._temperaturePanel.Name = "_temperaturePanel";
			//
			// _lblTemperature
			//
			resources.ApplyResources(this._lblTemperature, "_lblTemperature");
			this._lblTemperature.Name = "_lblTemperature";
			//
			// _rbtnK
			//
			resources.ApplyResources(this._rbtnK, "_rbtnK");
			this._rbtnK.Name = "_rbtnK";
			this._rbtnK.UseVisualStyleBackColor = true;
			//
			// _rbtnC
			//
			resources.ApplyResources(this._rbtnC, "_rbtnC");
			this._rbtnC.Checked = true;
			this._rbtnC.Name = "_rbtnC";
			this._rbtnC.TabStop = true;
			this._rbtnC.UseVisualStyleBackColor = true;
			//
			// _separatorPanel
			//
			this._separatorPanel.Controls.Add(this._lblSeparator);
			this._separatorPanel.Controls.Add(this._tbCustSeparator);
			this._separatorPanel.Controls.Add(this._lblListSeparator);
			this._separatorPanel.Controls.Add(this._rbtnSystem);
			this._separatorPanel.Controls.Add(this._rbtnCustomSeparator);
			resources.ApplyResources(this._separatorPanel, "_separatorPanel");
			this._separatorPanel.Name = "_separatorPanel";
			//
			// _lblSeparator
			//
			resources.ApplyResources(this._lblSeparator, "_lblSeparator");
			this._lblSeparator.ForeColor = SystemColors.ControlDarkDark;
			this._lblSeparator.Name = "_lblSeparator";
			//
			// _tbCustSeparator
			//
			resources.ApplyResources(this._tbCustSeparator, "_tbCustSeparator");
			this._tbCustSeparator.Name = "_tbCustSeparator";
			//
			// _lblListSeparator
			//
			resources.ApplyResources(this._lblListSeparator, "_lblListSeparator");
			this._lblListSeparator.Name = "_lblListSeparator";
			//
			// _rbtnSystem
			//
			resources.ApplyResources(this._rbtnSystem, "_rbtnSystem");
			this._rbtnSystem.Checked = true;
			this._rbtnSystem.Name = "_rbtnSystem";
			this._rbtnSystem.TabStop = true;
			this._rbtnSystem.UseVisualStyleBackColor = true;
			this._rbtnSystem.CheckedChanged += new EventHandler(this._rbtnWsh_CheckedChanged);
			//
			// _rbtnCustomSeparator
			//
			resources.ApplyResources(this._rbtnCustomSeparator, "_rbtnCustomSeparator");
			this._rbtnCustomSeparator.Name = "_rbtnCustomSeparator";
			this._rbtnCustomSeparator.UseVisualStyleBackColor = true;
			this._rbtnCustomSeparator.CheckedChanged += new EventHandler(this._rbtnStandardUnits_CheckedChanged);
			//
			// _tableLayout
			//
			resources.ApplyResources(this._tableLayout, "_tableLayout");
			this._tableLayout.Controls.Add(this._buttonPanel, 0, 1);
			this._tableLayout.Controls.Add(this._mainPanel, 0, 0);
			this._tableLayout.Name = "_tableLayout";
			this._tableLayout.SetColumnSpan(this._buttonPanel, 3);
			//
			// _buttonPanel
			//
			this._buttonPanel.Controls.Add(this._buttonCancel);
			this._buttonPanel.Controls.Add(this._buttonOK);
			resources.ApplyResources(this._buttonPanel, "_buttonPanel");
			this._buttonPanel.Name = "_buttonPanel";
			//
			// _buttonCancel
			//
			resources.ApplyResources(this._buttonCancel, "_buttonCancel");
			this._buttonCancel.DialogResult = DialogResult.Cancel;
			this._buttonCancel.Name = "_buttonCancel";
			this._buttonCancel.UseVisualStyleBackColor = true;
			//
			// _buttonOK
			//
			resources.ApplyResources(this._buttonOK, "_buttonOK");
			this._buttonOK.DialogResult = DialogResult.OK;
			this._buttonOK.Name = "_buttonOK";
			this._buttonOK.UseVisualStyleBackColor = true;
			this._buttonOK.Click += new EventHandler(this._buttonOK_Click);
			//
			// FormExportOptions
			//
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this._tableLayout);
			this.Name = "FormExportOptions";
			this._mainPanel.ResumeLayout(false);
			this._energyPanel.ResumeLayout(false);
			this._energyPanel.PerformLayout();
			this._temperaturePanel.ResumeLayout(false);
			this._temperaturePanel.PerformLayout();
			this._separatorPanel.ResumeLayout(false);
			this._separatorPanel.PerformLayout();
			this._tableLayout.ResumeLayout(false);
			this._buttonPanel.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
