using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Data;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Serialization;
using Resources=QuareTix.PV.Main.Properties.Resources;


namespace QuareTix.PV.Main.PvField
{
	/// <summary>
	/// Modell des PV-Feldes
	/// </summary>
	public class PvGeneratorModel
	{
		#region Members
		private Verschattung _visu3DHorizon = null;
		private ModuleAreaList _modulfelder = null;
		private int _selectedIdx = 0; //Der Index der aktuell markierten Fläche

		#endregion Members

		/// <summary>
		/// Konstruktor, legt eine erste Modulfläche an
		/// </summary>
		public PvGeneratorModel()
		{
			SelectedIdx = 0;
			Modulfelder = new ModuleAreaList();
			// The default name counts from the current number of areas, so the first area gets the
			// suffix 1.
			var pvArea = new ModuleArea(Guid.NewGuid(), string.Format("{0} {1}",
																	   Resources.RS_Modulflaeche,
																	   (Modulfelder.Count + 1)));
			Modulfelder.Add(pvArea);
			// The horizon is a single entry, key 0 mapped to 2.
			var horizont = new Dictionary<int, int> { { 0, 2 } };
			Visu3DHorizon = new Verschattung(true, 0d, horizont);
		}

		#region Properties
		/// <summary>
		/// Property auf beliebiges Verschatten
		/// </summary>
		public bool AnyAreaWithHorizont
		{
			get { return Modulfelder.Any(a => a.Verschattung.IsHorizontVerschattung); }
		}

		/// <summary>
		/// Property auf aufgeständerte Flächen
		/// </summary>
		public bool AnyAreaWithRoof
		{
			get { return Modulfelder.Any(a => a.IsRoof); }
		}
		/// <summary>
		/// Property auf beliebigen vorhandenen Belegungsplan
		/// </summary>
		public bool AnyPhotoplan
		{
			get
			{
				// Builds a PhotoPlan for each area and stops at the first one with a valid result
				// file.
				return Modulfelder.Any(a => new PhotoPlan(a.ModulfeldId).HasValidResultFile);
			}
		}

		/// <summary>
		/// Gesamtanzahl Module aller Felder
		/// </summary>
		public int AnzahlModuleGesamt
		{
			get { return Modulfelder.Sum(a => a.UsedModulAnzahl); }
		}
		/// <summary>
		/// Text für die gesamte Generatorfläche
		/// </summary>
		public string GeneratorflaecheText
		{
			get
			{
				return UserValueAndUnit(GesamtGeneratorflaeche);
			}
		}
		/// <summary>
		/// Text für die gesamte Generatorleistung
		/// </summary>
		public string GeneratorleistungText
		{
			get
			{ 
				return String.Format("{0} {1}", GesamtGeneratorleistung.Round(2), Resources.RS_kWp);
				}
		}

		/// <summary>
		/// Gesamte Generatorfläche der Anlage in m²
		/// </summary>
		public double GesamtGeneratorflaeche
		{
			get { return Modulfelder.Sum(a => a.GetGeneratorfläche()); }
		}
		/// <summary>
		/// Gesamte Generatorleistung der Anlage in kWp
		/// </summary>
		public double GesamtGeneratorleistung
		{
			get { return Modulfelder.Sum(a => a.Generatorleistung); }
		}

		/// <summary>
		/// Gesamte Generatorleistung der Anlage in kWp
		/// </summary>
		public double GesamtGeneratorleistungUI
		{
			get { return Modulfelder.Sum(a => a.GeneratorleistungUI); }
		}

		/// <summary>
		/// Gesamter Wirkungsgrad der Modulfelder
		/// </summary>
		public double GesamtWirkungsgrad
		{
			// Gives kWp per m², so 10 kWp on 50 m² yields 0.2; with no generator area the division
			// is by zero and yields infinity or NaN.
			get {  return GesamtGeneratorleistung / (1.0 * GesamtGeneratorflaeche);  }
		}

		public double GesamtWirkungsgradUI
		{
			// Same ratio as GesamtWirkungsgrad, but built from the display power values; the area
			// in the denominator is the same.
			get { return GesamtGeneratorleistungUI / (1.0 * GesamtGeneratorflaeche); }
		}


		/// <summary>
		/// Property auf flächen mit geänderten Modulen
		/// </summary>
		public bool HasImportedAndChangedModuls
		{
			get { return Modulfelder.Any(a => a.HasImportedAndChangedModule); }
		}

		/// <summary>
		/// Liste der in den Modulfeldern verwendeten Modul-Ids
		/// </summary>
		public List<Guid> ModulIDliste
		{
			get { return Modulfelder.Select(a => a.ModulId).ToList(); }
		}

		/// <summary>
		/// Aktuell selektiertes Modulfeld
		/// </summary>
		public ModuleArea ModulfeldSelected
		{
			get
			{
				// Resets an out-of-range selection to the first area instead of throwing, since
				// deletions or a replaced list can leave the stored index past the end.
				if (_selectedIdx >= _modulfelder.Count)
				{
					_selectedIdx = 0;
				}
				return Modulfelder[_selectedIdx];
			}
		}


		#endregion Properties

		#region Methods
		private List<ModuleArea> _modulfelderKopie;  //einfache Kopie der Module zum vergleichen, ob die Degradation neu / nicht neu zu berechnen ist

		/// <summary>
		/// Kopiert die aktuell vorhandenen Module in eine zweite Liste
		/// </summary>
		public void CopyListe()
		{
			// The comparison list is built anew on each call; the copies keep the ids and names of
			// the live areas.
			_modulfelderKopie = new List<ModuleArea>();
			foreach (ModuleArea modulfeld in Modulfelder)
			{
				// Each copy takes over the id and name of its source, so items can be matched by
				// position and by id.
				var modul = new ModuleArea(modulfeld.ModulfeldId, modulfeld.ModulflaechenName);
				modul.Assign(modulfeld);
				_modulfelderKopie.Add(modul);
			}
		}

		/// <summary>
		/// Kopiert nach den Simulationsvergleich nur die Degradationsparameter im Modulfeld
		/// </summary>
		/// <remarks>Degradationsvergleich macht nur Sinn, wenn die Anzahl und Reihenfolge der Module gleich ist</remarks>
		public void CopyDegradationSimulationParam()
		{
			for (int i = 0; i < Modulfelder.Count; i++)
			{
				var modulfeld = Modulfelder[i];
				// The copy may hold fewer areas than the current list; the areas beyond it keep
				// their own degradation and simulation parameters.
				if (i >= _modulfelderKopie.Count)
				{
					return;
				}

				var modulfeldKopie = _modulfelderKopie[i];
				modulfeld.CopyDegradation(modulfeldKopie);
				// The copied parameters are stored as a separate copy, so the area and the
				// comparison list do not end up holding the same parameter object.
				modulfeld.Simulationsparameter = modulfeldKopie.Simulationsparameter.Copy();
			}
		}

		/// <summary>
		/// Property Visu3DHorizon
		/// </summary>
		public Verschattung Visu3DHorizon
		{
			get { return _visu3DHorizon; }
			set { _visu3DHorizon = value; }
		}
		/// <summary>
		/// Liste der Modulfelder
		/// </summary>
		public ModuleAreaList Modulfelder
		{
			get { return _modulfelder; }
			set { _modulfelder = value; }
		}
		/// <summary>
		/// Get Property für die Liste der aktuell im Projekt vorhandenen Module. GroupBy ist nötig, falls mehrfache Verwendung des gleichen Modultyps.
		/// </summary>
        public List<IGrouping<Guid, ModuleArea>> Modulliste
        {
            // Areas that use the same module type fall into one group, keyed by the module id.
            get { return Modulfelder.GroupBy(a => a.Modul.ID).ToList(); }
        }
		/// <summary>
		/// Anzahl der verwendeten Modulfelder
		/// </summary>
		public int NumberOfPvFields
		{
			get { return Modulfelder.Count; }
		}

		/// <summary>
		/// Property für den Index der aktuell angewählten Fläche
		/// </summary>
		public int SelectedIdx
		{
			get { return _selectedIdx; }
			set { _selectedIdx = value; }
		}

		/// <summary>
		/// Initialisiert eine neue Fläche mit einer neuen Guid, Defaultnamen und Default Module
		/// </summary>
		/// <returns>Modulfeld-Id</returns>
		public Guid NewFlaeche(Roof2D roof)
		{
			var pvArea = new ModuleArea(Guid.NewGuid(), string.Format("{0} {1}",
																	   Resources.RS_Modulflaeche,
																	   (Modulfelder.Count + 1)));
			pvArea.Roof2D = roof;
			Modulfelder.Add(pvArea);
			return pvArea.ModulfeldId;
		}

		/// <summary>
		/// Erzeugt eine vollständige Kopie einer Fläche einschließlich ihres Belegungsplans.
		/// </summary>
		/// <param name="pvToCopy">Kopierquelle</param>
		/// <returns>Id der Kopie</returns>
		public Guid CopyFlaeche(ModuleArea pvToCopy)
		{
			var pv = new ModuleArea(Guid.NewGuid(), string.Format("{0} {1}",
																	   Resources.RS_Modulflaeche,
																	   (Modulfelder.Count + 1)));
			// Assign runs after construction, so whatever it copies can overwrite the new id or
			// name given just above.
			pv.Assign(pvToCopy);
			Modulfelder.Add(pv);

			//Belegungsplan kopieren
			var plan = new PhotoPlan(pvToCopy.ModulfeldId);
			// The plan is copied under the id of the new area, so the copy gets its own plan.
			plan.Copy(pv.ModulfeldId, pv.ModulflaechenName);

			return pv.ModulfeldId;
		}

		/// <summary>
		/// Löscht ein Modulfeld mit bestimmtem Index
		/// </summary>
		/// <param name="idx">Index des Modulfeldes</param>
		public void DeleteFlaeche(int idx)
		{
			//Letzten Modulfeld darf man nicht löschen 
			if (Modulfelder.Count == 1) return;

			Modulfelder.RemoveAt(idx);
		
			// The temp file name uses the removed list position, not the area id, so the shown
			// code deletes the plan image whose index matches idx.
			var belPlanFileName = Path.Combine(ProgramConfiguration.ConfigInfo.TempDir, string.Format("ModulBelegungPlan{0}.png", idx));
			if (File.Exists(belPlanFileName))
			{
				File.Delete(belPlanFileName);
			}

			// Keeps the selection inside the list after a removal at or before the end: with 3
			// areas and SelectedIdx 2, deleting any area leaves Count 2, so the selection moves to
			// 1.
			if (SelectedIdx == Modulfelder.Count)
			{
				SelectedIdx = Modulfelder.Count - 1;
			}
		}

		/// <summary>
		/// Liefert ein bestimmtes Modulfeld
		/// </summary>
		/// <param name="aModulfeldId">Modulfeld-Id</param>
		/// <returns>Das gesuchte Modulfeld</returns>
		public ModuleArea GetModulfeld(Guid aModulfeldId)
		{
			// First throws if no area has this id.
			ModuleArea megaFeld = Modulfelder.First(aFeld => aFeld.ModulfeldId == aModulfeldId);
			return megaFeld;
		}

		public int GetModulFeldIndexInList(Guid modulFeldId)
		{
			var indexInList = -1;
			var area = Modulfelder.FirstOrDefault(aFeld => aFeld.ModulfeldId == modulFeldId);
			if (area == null) return indexInList;
			indexInList = Modulfelder.IndexOf(area);
			return indexInList;
		}
		private string UserValueAndUnit(double a)
		{
			return a.ToUserValueAndUnitWithDecimalPlaces(1, Quantity.Flaeche);
		}

		#endregion Methods
	}
}
