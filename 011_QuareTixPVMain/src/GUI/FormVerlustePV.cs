/*
 * Edits the losses, albedo and soiling values of one PV module area in a dialog. The constructor
 * sets the captions and limits from the passed VerlustePVModul, builds the twelve month columns of
 * both grids, keeps a reference to that object and copies its values into the controls with
 * DatenInGui. Only the OK button writes the controls back into that same object through
 * GuiInDaten, so Cancel or closing the window leaves it unchanged. Monthly values are stored as
 * fractions and shown as percent in the grids.
 */
using System;
using System.Windows.Forms;

using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Serialization;

namespace QuareTix.PV.Main.GUI
{
	/// <summary>
	/// Weitere Parameter - Dialog
	/// </summary>
	public partial class FormVerlustePV : Form
	{

        /// <summary>
        /// The caller's object; it is written only in mdOk_Click, so the caller sees changes only
        /// after OK.
        /// </summary>
        private VerlustePVModul mVerlustePV;
		/// <summary>
		/// Limits and month columns are set before DatenInGui runs, so the value controls have
		/// their ranges and each grid has twelve columns before a twelve-cell row is added.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		public FormVerlustePV(VerlustePVModul verlustePV, string  nameModulfläche)
		{
			InitializeComponent();

            GuiConfig.Instance.ConfigureControls(this);

            // The two default-value buttons are hidden in this dialog.
            mdSave.Visible = false;
            mdLoad.Visible = false;

			Text = QuareTix.PV.Main.Properties.Resources.RS_Simulationsparameter + ": " + nameModulfläche;

            lbl_Diodenverlust.Text = verlustePV.VerlusteInDioden.Caption;
            value_Diodenverlust.MinValue = verlustePV.VerlusteInDioden.MinGui;
            value_Diodenverlust.MaxValue = verlustePV.VerlusteInDioden.MaxGui;

			lbl_MismatchHersteller.Text = verlustePV.MismatchHersteller.Caption;
			value_MismatchHersteller.MinValue = verlustePV.MismatchHersteller.MinGui;
			value_MismatchHersteller.MaxValue = verlustePV.MismatchHersteller.MaxGui;

			lbl_AlbedoJahreswert.Text = verlustePV.AlbedoJahreswert.Caption;
			value_AlbedoJahreswert.MinValue = verlustePV.AlbedoJahreswert.MinGui;
			value_AlbedoJahreswert.MaxValue = verlustePV.AlbedoJahreswert.MaxGui;
            InitMonatsspalten(value_AlbedoMonatswerte);

			lbl_VerschmutzungJahreswert.Text = verlustePV.VerschmutzungJahreswert.Caption;
			value_VerschmutzungJahreswert.MinValue = verlustePV.VerschmutzungJahreswert.MinGui;
			value_VerschmutzungJahreswert.MaxValue = verlustePV.VerschmutzungJahreswert.MaxGui;
            InitMonatsspalten(value_VerschmutzungMonatswerte);

            mVerlustePV = verlustePV;

            DatenInGui(verlustePV);
        }
		/// <summary>
		/// Expects a grid with exactly one column; cloning it for i = 1 to 11 adds eleven columns,
		/// giving indices 0 to 11 for January to December. A second call on the same grid would add
		/// eleven more columns. The last column fills the remaining width.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void InitMonatsspalten(DataGridView grid)
		{
			// Spalten Jan bis Dez anlegen:
			for(int i = 1; i < 12; i++)
                grid.Columns.Add((DataGridViewColumn)grid.Columns[0].Clone());

			grid.Columns[0].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Jan;
			grid.Columns[1].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Feb;
			grid.Columns[2].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Mar;
			grid.Columns[3].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Apr;
			grid.Columns[4].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Mai;
			grid.Columns[5].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Jun;
			grid.Columns[6].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Jul;
			grid.Columns[7].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Aug;
			grid.Columns[8].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Sep;
			grid.Columns[9].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Okt;
			grid.Columns[10].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Nov;
			grid.Columns[11].HeaderText = QuareTix.PV.Main.Properties.Resources.RS_Dez;
			grid.Columns[11].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
		}

	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void FormVerlustePV_HelpRequested(object sender, HelpEventArgs e)
        {
            ShowHelp();
        }

		/// <summary>
		/// Shared by the F1 help event and the toolbar help button; both open the topic
		/// PVFieldWeitereParameter.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void ShowHelp()
		{
			new ConfigController().ShowHelp(HelpIDs.PVFieldWeitereParameter);
		}

	    /// <summary>
	    /// Copies the controls into mVerlustePV and then closes; mdCancel_Click closes without this
	    /// step.
	    /// </summary>
	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void mdOk_Click(object sender, EventArgs e)
        {
            GuiInDaten(mVerlustePV);
            Close();
        }

	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void btnToolHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

		/// <summary>
		/// Reads only row 0 of each month grid, the single row that DatenInGui adds. Each cell is
		/// taken as percent, rounded with Round(2) and divided by 100, so 25 becomes 0.25. The
		/// yearly value and the monthly values are both stored, whatever the check state.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void GuiInDaten(VerlustePVModul verlustePV)
		{
            verlustePV.VerlusteInDioden.ValueGui = value_Diodenverlust.Value.ToDouble();
			verlustePV.MismatchHersteller.ValueGui = value_MismatchHersteller.Value.ToDouble();

			// CheckedIndex 1 selects monthly values and 0 selects the yearly value; DatenInGui
			// uses the same mapping.
			verlustePV.HatAlbedoMonatswerte = value_AlbedoCheck.CheckedIndex == 1;
			verlustePV.AlbedoJahreswert.ValueGui = value_AlbedoJahreswert.Value.ToDouble();
			for(int i = 0; i < 12; ++i)
				verlustePV.AlbedoMonatswerte[i] = Convert.ToDouble(value_AlbedoMonatswerte.Rows[0].Cells[i].Value).Round(2) / 100;

			verlustePV.HatVerschmutzungsMonatswerte = value_VerschmutzungCheck.CheckedIndex == 1;
			verlustePV.VerschmutzungJahreswert.ValueGui = value_VerschmutzungJahreswert.Value.ToDouble();
			for(int i = 0; i < 12; ++i)
				verlustePV.VerschmutzungMonatswerte[i] = Convert.ToDouble(value_VerschmutzungMonatswerte.Rows[0].Cells[i].Value).Round(2) / 100;
		}

		/// <summary>
		/// Works as the inverse of GuiInDaten: stored fractions are multiplied by 100 for display,
		/// so 0.25 shows as 25. The rows are cleared before the new row is added, so each grid
		/// holds exactly one row, which GuiInDaten reads as row 0.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void DatenInGui(VerlustePVModul verlustePV)
		{
			value_Diodenverlust.Value = verlustePV.VerlusteInDioden.ValueGui;
			value_MismatchHersteller.Value = verlustePV.MismatchHersteller.ValueGui;

			value_AlbedoCheck.CheckedIndex = verlustePV.HatAlbedoMonatswerte ? 1 : 0;
			value_AlbedoJahreswert.Value = verlustePV.AlbedoJahreswert.ValueGui;
			value_AlbedoMonatswerte.Rows.Clear();
			object[] albedoWerte = new object[12];
			for(int i = 0; i < 12; ++i)
				albedoWerte[i] = verlustePV.AlbedoMonatswerte[i] * 100;
			value_AlbedoMonatswerte.Rows.Add(albedoWerte);

			value_VerschmutzungCheck.CheckedIndex = verlustePV.HatVerschmutzungsMonatswerte  ? 1 : 0;
			value_VerschmutzungJahreswert.Value = verlustePV.VerschmutzungJahreswert.ValueGui;
			value_VerschmutzungMonatswerte.Rows.Clear();
			object[] verschmutzungWerte = new object[12];
			for(int i = 0; i < 12; ++i)
				verschmutzungWerte[i] = verlustePV.VerschmutzungMonatswerte[i]* 100;
			value_VerschmutzungMonatswerte.Rows.Add(verschmutzungWerte);
		}

		/// <summary>
		/// Index 0 enables only the yearly field and index 1 enables only the month grid, so only
		/// one of the two sources can be edited at a time.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void value_AlbedoCheck_ValueChanged(object sender, EventArgs e)
		{
			value_AlbedoJahreswert.Enabled = value_AlbedoCheck.CheckedIndex == 0;
			value_AlbedoMonatswerte.Enabled = value_AlbedoCheck.CheckedIndex == 1;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]

		private void value_VerschmutzungCheck_ValueChanged(object sender, EventArgs e)
		{
			value_VerschmutzungJahreswert.Enabled = value_VerschmutzungCheck.CheckedIndex == 0;
			value_VerschmutzungMonatswerte.Enabled = value_VerschmutzungCheck.CheckedIndex == 1;
		}

	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void mdCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

	    /// <summary>
	    /// Copies the current controls into a new VerlustePVModul and passes it to
	    /// DefaultValuesWriter.SaveModuleLossDefaults; mVerlustePV is not touched.
	    /// </summary>
	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void mdLoad_Click(object sender, EventArgs e)
        {
            var verlustePV = new VerlustePVModul();
            GuiInDaten(verlustePV);
            DefaultValuesWriter.SaveModuleLossDefaults(verlustePV);
        }

	    /// <summary>
	    /// Fills a new VerlustePVModul through Serializer.LoadPvLosses and shows it in the
	    /// controls; mVerlustePV takes these values only if OK is pressed afterwards.
	    /// </summary>
	    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void mdSave_Click(object sender, EventArgs e)
        {
			var verlustePV = new VerlustePVModul();
			Serialization.Serializer.LoadPvLosses(verlustePV);
            DatenInGui(verlustePV);
        }
	}
}
