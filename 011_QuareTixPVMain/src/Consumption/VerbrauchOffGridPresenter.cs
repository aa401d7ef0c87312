/*
 * Handles consumption profiles for off-grid plants. It reads a profile list from plant XML, turns
 * per-month arrays into a DataTable with one column per month, and runs the profile selection and
 * import dialogs against a ConsumptionService. StartImportSelectionDlg creates the selection view
 * model, wires its delete, help and import commands, and fills it. The import dialog opened from
 * there creates the import view model, whose start command imports a CSV and refreshes the
 * selection list. ValuesFromImportSelection reads _viewModelSelect, so it must be called only
 * after StartImportSelectionDlg has created it.
 */
using System;
using QuareTix.PV.Calculation;
using QuareTix.PV.ViewModels;
using System.Linq;
using System.Xml;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Data;
using QuareTix.PV.Main.Properties;
using System.Windows.Forms;
using AutoMapper;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.Consumption
{
    public class VerbrauchOffGridPresenter : IVerbrauchOffGridPresenter
    {
        #region Fields

        private ConsumptionImportViewModel _viewModelImport;
        private ConsumptionSelectViewModel _viewModelSelect;
        private ConsumptionService _consumptionService;

		#endregion

		#region Constructors

		public VerbrauchOffGridPresenter()
		{
			_consumptionService = new ConsumptionService();
		}

		#endregion

		#region Public Members

        [MethodImpl(MethodImplOptions.NoInlining)]
        public Verbrauchsliste LoadSystem(XmlDocument plant)
        {
            Verbrauchsliste werte = new Verbrauchsliste(false);
            var calc = new global::ConsumptionProfiles.ConsumptionXmlProfileReader();
            try
            {
                // The reader's whole result is appended to the list, and any exception it raises
                // reaches the caller.
                werte.AddRange(calc.ReadProfile(plant).ToList());
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return werte;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public DataTable SetDataTable(List<double[]> werte)
        {
            // Each list element becomes one month column and each index of the first array becomes
            // one row, so 12 arrays of 24 values give 24 rows. An empty list yields the 12 columns
            // with no rows. More than 12 arrays, or arrays shorter than the first one, make the
            // row building throw.
            DataTable table = new DataTable("monthlyConsumption");
            table.Columns.Add(Resources.RS_Jan, typeof(System.Double));
            table.Columns.Add(Resources.RS_Feb, typeof(System.Double));
            table.Columns.Add(Resources.RS_Mar, typeof(System.Double));
            table.Columns.Add(Resources.RS_Apr, typeof(System.Double));
            table.Columns.Add(Resources.RS_Mai, typeof(System.Double));
            table.Columns.Add(Resources.RS_Jun, typeof(System.Double));
            table.Columns.Add(Resources.RS_Jul, typeof(System.Double));
            table.Columns.Add(Resources.RS_Aug, typeof(System.Double));
            table.Columns.Add(Resources.RS_Sep, typeof(System.Double));
            table.Columns.Add(Resources.RS_Okt, typeof(System.Double));
            table.Columns.Add(Resources.RS_Nov, typeof(System.Double));
            table.Columns.Add(Resources.RS_Dez, typeof(System.Double));
            if (werte.Count > 0)
                for (int i = 0; i < werte[0].Length; i++)
                {
                    var op = new object[werte.Count];
                    for (int j = 0; j < werte.Count; j++)
                        op[j] = werte[j][i];
                    table.Rows.Add(op);
                }
            return table;
        }

		[MethodImpl(MethodImplOptions.NoInlining)]
		void OnHelp()
		{
            ShowHelp(HelpIDs.Consumption);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		void OnStartImport()
		{
			Cursor.Current = Cursors.WaitCursor;
			// The list is refreshed after the import so the new profile appears, and the refresh
			// reselects the first item.
			_consumptionService.ImportCsvFile(_viewModelImport);
			UpdateProfileItemList();
			Cursor.Current = Cursors.Default;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
			void OnDelete()
			{
				Cursor.Current = Cursors.WaitCursor;
				_consumptionService.DeleteConsumptionProfile(_viewModelSelect.SelectedId);
				UpdateProfileItemList();
				Cursor.Current = Cursors.Default;
			}

		[MethodImpl(MethodImplOptions.NoInlining)]
		void UpdateProfileItemList()
		{
			// The list is rebuilt from the service each time. The first item becomes selected if
			// there is one, which overrides any earlier selection, and an empty list leaves
			// SelectedId unchanged.
			_viewModelSelect.Items.Clear();
			IEnumerable<ConsumptionViewModelItem> items = _consumptionService.GetAllConsumptionProfiles();
			foreach (ConsumptionViewModelItem item in items)
			{
				_viewModelSelect.Items.Add(item);
			}
			if (_viewModelSelect.Items.FirstOrDefault() != null)
				_viewModelSelect.SelectedId = _viewModelSelect.Items.First().Id;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		void OnImport()
		{
			using (var dlg = new GUI.Forms.FormConsumptionImport())
			{
				// A new import view model is created per dialog. OnStartImport works on this
				// field, so it has to be assigned before the dialog is shown.
				_viewModelImport = new ConsumptionImportViewModel();
				_viewModelImport.OnHelp = new DelegateCommand(OnHelp);
				_viewModelImport.OnStartImport = new DelegateCommand(OnStartImport);
				dlg.ViewModel = _viewModelImport;
				dlg.Initialize();
				if (dlg.ShowDialog() == DialogResult.OK)
				{
					// select the imported items in _viewModelSelect
					_viewModelSelect.SelectedId = _viewModelImport.Id;
				}
			}
		}

        [MethodImpl(MethodImplOptions.NoInlining)]
        void ShowHelp(string helpLink)
        {
            new ConfigController().ShowHelp(helpLink);
        }

		[MethodImpl(MethodImplOptions.NoInlining)]
		void OnHelpLocal()
		{
			ShowHelp(HelpIDs.Consumption);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
        public bool StartImportSelectionDlg(Guid selectedId, double totalConsumption)
        {
            using (GUI.FormConsumptionSelection dlg = new GUI.FormConsumptionSelection())
            {
                // A new selection view model is created per call. The commands are wired and the
                // list is filled before the dialog is initialized.
                _viewModelSelect = new ConsumptionSelectViewModel();
                _viewModelSelect.OnDelete = new DelegateCommand(OnDelete);
                _viewModelSelect.OnHelp = new DelegateCommand(OnHelpLocal);
                dlg.ViewModel = _viewModelSelect;
                _viewModelSelect.OnImport = new DelegateCommand(OnImport);
                UpdateProfileItemList();

				// The refresh has already selected the first item, and the caller's selectedId
				// replaces it only if that profile is still in the list, in which case it also
				// receives the passed total.
				ConsumptionViewModelItem vm = _viewModelSelect.Items.FirstOrDefault(i => i.Id.Equals(selectedId));
				if (vm != null)
				{
					_viewModelSelect.SelectedId = selectedId;
					vm.TotalConsumption = totalConsumption;
				}
				dlg.Initialize();
                // The method returns true only when the dialog closes with OK.
                return DialogResult.OK.Equals(dlg.ShowDialog());
            }
        }

		[MethodImpl(MethodImplOptions.NoInlining)]
		public Consumption2Calc ValuesFromImportSelection()
		{
			// The profile is read for the last selection made in the selection dialog.
			double[] profile = _consumptionService.GetProfileArrayForId(_viewModelSelect.SelectedId);
			Consumption2Calc cons = new Consumption2Calc();
			ConsumptionViewModelItem item = _viewModelSelect.SelecedItem;
			// AutoMapper copies matching properties from the selected item onto cons, and Values
			// is assigned after mapping so the mapping cannot overwrite it.
			Mapper.CreateMap<ConsumptionViewModelItem, Consumption2Calc>();
			cons= Mapper.Map(item, cons);

			Verbrauchsliste val = new Verbrauchsliste(true, profile.Count());
			val.Clear();
			val.AddRange(profile);
			// The profile is normalized only when its yearly sum differs exactly from the item's
			// total, for example a sum of 3000 against a total of 4000.
			if (!val.JahreswertkWh.Equals(item.TotalConsumption))
			{
				val.Normalize(item.TotalConsumption);
			}
			cons.Values = val;
			return cons;
		}

		#endregion
	}
}
