using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;

using QuareTix.Common.Forms;

namespace QuareTix.PVSOL.Forms
{
	/// <summary>
	/// This class implements a form for the selection of demo data sets.
	/// </summary>
	public class FormDemoDataSetSelect : Form
	{
		#region Controls

		private IContainer components = null;
		private TableLayoutPanel _mainTableLayout;
		private ListBox _dataSetsListBox;
		private TableLayoutPanel _buttonTableLayout;
		private Button _buttonCancel;
		private Button _buttonOK;
		private Button _buttonOther;
		private Label _description;

		#endregion



		#region Construction and Destruction

		/// <summary>
		/// Create and initialize a new instance.
		/// </summary>
		/// <param name="selectedDataSet">The id of the selected demo data set.</param>
		/// <param name="demoDataDict">The dictionary with ids and paths for demo data sets.</param>
		/// <param name="demoDescription">The description for the selected demo data set.</param>
		public FormDemoDataSetSelect(string selectedDataSet, Dictionary<string, string> demoDataDict, string demoDescription)
		{
			// Controls must exist before GuiConfig styles them, so the designer setup runs first.
			InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);

			// Save params
			this.SelectedDataSet = selectedDataSet;
			this.DemoDataDict = demoDataDict;

			// Attach data to list box
			this._dataSetsListBox.DataSource = null;
			// The BindingSource exposes the dictionary's key/value pairs as list items: the key is
			// shown as text and is also read back as SelectedValue.
			this._dataSetsListBox.DataSource = new BindingSource(demoDataDict, null);
			this._dataSetsListBox.DisplayMember = "Key";
			this._dataSetsListBox.ValueMember = "Key";

			// Display selected value
			if (demoDataDict.ContainsKey(selectedDataSet))
			{
				this._dataSetsListBox.SelectedValue = selectedDataSet;
			}
			else
			{
				if (demoDataDict.Count > 0)
					this._dataSetsListBox.SelectedIndex = 0;
				// On an empty dictionary FirstOrDefault yields a default pair, so the key would be
				// null.
				this.SelectedDataSet = demoDataDict.FirstOrDefault().Key;
			}

			// Display description
			this._description.Text = demoDescription;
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



		#region Properties

		/// <summary>
		/// Return the id of the selected demo data set.
		/// </summary>
		public string SelectedDataSet { get; private set; }

		/// <summary>
		/// Return the dictionary with ids and paths for the demo data sets.
		/// </summary>
		private Dictionary<string, string> DemoDataDict { get; set; }

		#endregion



		#region Event Processing

		/// <summary>
		/// Called if the selected value changes.
		/// </summary>
		/// <param name="sender">Sender of the event.</param>
		/// <param name="e">Event parameter.</param>
		private void _dataSetsListBox_SelectedValueChanged(object sender, EventArgs e)
		{
			// Changes raised by data binding or by the constructor arrive while the list box is
			// unfocused and are ignored. SelectedDataSet therefore follows only the user's own
			// selection.
			if (!this._dataSetsListBox.Focused)
				return;

			this.SelectedDataSet = (string)this._dataSetsListBox.SelectedValue;
		}

		#endregion



		#region Component Initialization

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(FormDemoDataSetSelect));
			this._mainTableLayout = new TableLayoutPanel();
			this._buttonTableLayout = new TableLayoutPanel();
			this._buttonCancel = new Button();
			this._buttonOK = new Button();
			this._buttonOther = new Button();
			this._dataSetsListBox = new ListBox();
			this._description = new Label();
			this._mainTableLayout.SuspendLayout();
			this._buttonTableLayout.SuspendLayout();
			this.SuspendLayout();
			//
			// _mainTableLayout
			//
			resources.ApplyResources(this._mainTableLayout, "_mainTableLayout");
			this._mainTableLayout.Controls.Add(this._buttonTableLayout, 1, 2);
			this._mainTableLayout.Controls.Add(this._dataSetsListBox, 1, 1);
			this._mainTableLayout.Controls.Add(this._description, 1, 0);
			this._mainTableLayout.Name = "_mainTableLayout";
			//
			// _buttonTableLayout
			//
			resources.ApplyResources(this._buttonTableLayout, "_buttonTableLayout");
			this._mainTableLayout.SetColumnSpan(this._buttonTableLayout, 2);
			this._buttonTableLayout.Controls.Add(this._buttonCancel, 7, 0);
			this._buttonTableLayout.Controls.Add(this._buttonOK, 6, 0);
			this._buttonTableLayout.Controls.Add(this._buttonOther, 5, 0);
			this._buttonTableLayout.Name = "_buttonTableLayout";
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
			//
			// _buttonOther
			//
			resources.ApplyResources(this._buttonOther, "_buttonOther");
			this._buttonOther.Name = "_buttonOther";
			this._buttonOther.UseVisualStyleBackColor = true;
			//
			// _dataSetsListBox
			//
			this._dataSetsListBox.BorderStyle = BorderStyle.None;
			this._mainTableLayout.SetColumnSpan(this._dataSetsListBox, 2);
			resources.ApplyResources(this._dataSetsListBox, "_dataSetsListBox");
			this._dataSetsListBox.FormattingEnabled = true;
			this._dataSetsListBox.Name = "_dataSetsListBox";
			this._dataSetsListBox.SelectedValueChanged += new EventHandler(this._dataSetsListBox_SelectedValueChanged);
			//
			// _description
			//
			resources.ApplyResources(this._description, "_description");
			this._mainTableLayout.SetColumnSpan(this._description, 2);
			this._description.Name = "_description";
			//
			// FormDemoDataSetSelect
			//
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this._mainTableLayout);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormDemoDataSetSelect";
			this.ShowIcon = false;
			this.TopMost = true;
			this._mainTableLayout.ResumeLayout(false);
			this._mainTableLayout.PerformLayout();
			this._buttonTableLayout.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion
	}
}
