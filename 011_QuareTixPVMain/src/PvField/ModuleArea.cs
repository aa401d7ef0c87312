/*
 * Holds one photovoltaic module field: the chosen module product, values typed in directly, loss
 * and degradation settings, and a Roof2D layout. IdxEingabeDirektGrafisch picks the source for the
 * "Used…" properties. In Dachbelegung mode, module count, tilt, azimuth and mounting come from
 * Roof2D and its reference module. Otherwise they come from the directly entered ValueForGui
 * values. Generator power and area are computed from Modul and UsedModulAnzahl, so Modul must be
 * set before either is read. Assign and the Copy… methods copy settings between fields; Assign
 * also copies the roof layout through a temporary XML file.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Serialization;
using System.Xml.Serialization;
using System.IO;
using QuareTix.Common;


namespace QuareTix.PV.Main.PvField
{
	public class ModuleArea
	{
		#region Enums
		public enum Generatorauslegung
		{
			Dachbelegung,
			Modulanzahl
		}

		public enum Moduldegradation
		{
			Linear,
			Logarithmisch
		}
		#endregion

		#region Konstruktoren

		/// <summary>
		/// Loads the default module product through PvModuleService and creates each input value
		/// from the factory by its GUI id. A new field starts in Modulanzahl mode with linear
		/// degradation, a fresh Verschattung, a fresh loss set and an empty Roof2D.
		/// </summary>
		public ModuleArea(Guid anId, string name)
		{

			var modulService = new PvModuleService();

			Modul = modulService.GetPvModuleFromId(DBQuareTixDefaults.PvModule);
			ModulfeldId = anId;
				
			ModulneigungDirekteEingabe = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Neigung);
			ModulausrichtungDirekteEingabe = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Ausrichtung);
			EinbausituationDirekteEingabe = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Einbausituation);
			ModulanzahlDirekteEingabe = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Modulanzahl);
			IsWarning = false;
			IdxEingabeDirektGrafisch = Generatorauslegung.Modulanzahl;

			RatioPVToConsumption = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Deckungsrate);
			OwnConsumtion = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Verbrauch);
			GewuenschteGeneratorleistung = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.GewuenschteGeneratorleistung);

			Verschattung = new Verschattung();

			Simulationsparameter = new VerlustePVModul();
			IdxModuldegradation = Moduldegradation.Linear;
			Jahr1 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.LeistungNachJahr1);
			Jahr2 = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.LeistungNachJahr2);
			Verlust1 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Verlust1);
			Verlust2 = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.Verlust2);

			Roof2D = new Roof2D();

			ModulflaechenName = name;
		}
		#endregion

		#region Properties
		public VerlustePVModul Simulationsparameter { get; set; }

		/// <summary>
		/// Builds a new ValueForGui on every read, so setting Value on the result is not stored
		/// anywhere. Without a reference module the angle is 0.
		/// </summary>
		public ValueForGui<int> Aufstaenderungswinkel
		{
			get
			{
				int pWert = Roof2D.ReferencePVModule == null
				? 0
				: Roof2D.ReferencePVModule.Aufstaenderungswinkel.ToDouble().Round().ToInt();

				ValueForGui<int> winkelAufStaenderung = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Aufstaenderungswinkel);
				winkelAufStaenderung.Value = pWert;

				return winkelAufStaenderung;
			}
		}

		public ValueForGui<double> RatioPVToConsumption { get; set; }

		public ValueForGui<int> EinbausituationDirekteEingabe { get; set; }

		public double Generatorleistung
		{
			get
			{
				// The power depends on the active mode, because UsedModulAnzahl switches between
				// the roof layout count and the typed count.
				return Modul.CalcGeneratorleistung(UsedModulAnzahl);
			}
		}

		public double GeneratorleistungUI
		{
			get
			{
				return Modul.CalcGeneratorleistungUI(UsedModulAnzahl);
			}
		}

		public string GeneratorleistungText
		{
			get
			{
				// Formats with two decimals, for example 4.5 becomes "4.50" followed by the kWp
				// resource text.
				return String.Format("{0:0.00} {1}", Generatorleistung, Resources.RS_kWp);
			}
		}

		public ValueForGui<double> GewuenschteGeneratorleistung { get; set; }

		public Generatorauslegung IdxEingabeDirektGrafisch { get; set; }
		
		public Moduldegradation IdxModuldegradation { get; set; }

		public bool IsRoof
		{
			get
			{
				return IdxEingabeDirektGrafisch == Generatorauslegung.Dachbelegung;
			}
		}
		public bool IsWarning { get; set; }

		public ValueForGui<int> Jahr1 { get; set; }
		public ValueForGui<int> Jahr2 { get; set; }

		public bool HasImportedAndChangedModule { get; set; }

		public Products_PVModule Modul { get; set; }

        public Guid ModulId
        {
            get
            {
            	return Modul.ID;
            }
        }
        
		/// <summary>
		/// In roof mode this is the total item count of all allocation fields. For example, fields
		/// holding 6 and 4 items give 10.
		/// </summary>
		public int UsedModulAnzahl
		{
			get
			{
				return IsRoof
				       	? this.GetModuleString()
				       	: ModulanzahlDirekteEingabe.Value;
			}
		}

		public int UsedModulausrichtung
		{
			get
			{
				return IsRoof
				       	? this.GetModulausrichtungString()
				       	: ModulausrichtungDirekteEingabe.Value;
			}
		}

		public int UsedModulneigung
		{
			get
			{
				return IsRoof
				       	? GetModulneigungString()
				       	: ModulneigungDirekteEingabe.Value;
			}
		}

		public string UsedModulneigungAndUnit
		{
			get
			{
				// The unit text always comes from the direct-entry value, even when the number
				// comes from the roof layout.
				return String.Format("{0}{1}", UsedModulneigung, ModulneigungDirekteEingabe.UnitText);
			}
		}

		public string UsedModulausrichtungAndUnit
		{
			get
			{
				return String.Format("{0}{1}", UsedModulausrichtung, ModulausrichtungDirekteEingabe.UnitText);
			}
		}

		public int UsedEinbausituation
		{
			get
			{
				return IsRoof
				       	? GetEinbausituationString()
				       	: EinbausituationDirekteEingabe.Value;
			}
		}

		public ValueForGui<int> ModulanzahlDirekteEingabe { get; set; }

		public ValueForGui<int> ModulausrichtungDirekteEingabe { get; set; }

		public Guid ModulfeldId { get; set; }
		
		public string ModulflaechenName { get; set; }

		public ValueForGui<int> ModulneigungDirekteEingabe { get; set; }

		/// <summary>
		/// Like Aufstaenderungswinkel, this returns a fresh object on each read and falls back to 0
		/// when there is no reference module.
		/// </summary>
		public ValueForGui<int> OrientierungZumDach
		{
			get
			{
				int pWert = Roof2D.ReferencePVModule == null
				? 0
				: Roof2D.ReferencePVModule.OrientierungZumDach.ToDouble().Round().ToInt();

				ValueForGui<int> winkelZumDach = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.WinkelZumDach);
				winkelZumDach.Value = pWert;

				return winkelZumDach;
			}
		}

		public ValueForGui<double> OwnConsumtion { get; set; }

		public Roof2D Roof2D { get; set; }

		public Guid UnitGroupIdGeneratorleistung
		{
			get
			{
				// Parses the constant on every read; the Guid constructor throws if the string is
				// not a valid Guid.
				return new Guid(Constants.UnitGroupIdGeneratorleistung);
			}
		}

		public ValueForGui<double> Verlust1 { get; set; }
		public ValueForGui<double> Verlust2 { get; set; }

		public Verschattung Verschattung { get; set; }

		public Dictionary<int, string> EinbausituationsMapping
		{
			get
			{
				// Keys are the mounting codes used by UsedEinbausituation; IsAufgestaendert relies
				// on 3 and 4 being the elevated types.
				var ret = new Dictionary<int, string>
				          	{
				          		{0, Resources.RS_Dachparallel},
				          		{1, Resources.RS_DachintegriertHinterlueftet},
				          		{2, Resources.RS_DachintegriertNichtHinterlueftet},
				          		{3, Resources.RS_AufgestaendertDach},
				          		{4, Resources.RS_AufgestaendertFreiflaeche}
				          	};
				return ret;
			}
		}
		#endregion

		#region private Methoden
		private int GetModulausrichtungString()
		{
			return Roof2D.ReferencePVModule == null
			       	? 0
			       	: Roof2D.ReferencePVModule.Azimut.ToDouble().Round().ToInt();
		}

		private int GetModulneigungString()
		{
			return Roof2D.ReferencePVModule == null
			       	? 0
			       	: Roof2D.ReferencePVModule.Neigung.ToDouble().Round().ToInt();
		}

		/// <summary>
		/// Returns 0 when there is no reference module; otherwise it reads the plant type from the
		/// roof's project data, not from the module.
		/// </summary>
		private int GetEinbausituationString()
		{
			return Roof2D.ReferencePVModule == null
			       	? 0
			       	: Roof2D.Projektdaten.AnlagenArt.ToInt();
		}

		private int GetModuleString()
		{
			// A null Roof2D or null allocation list gives 0, and a field with a null item list
			// counts as 0.
			return Roof2D == null || Roof2D.AllocationField == null
				   ? 0
				   : Roof2D.AllocationField.Sum(a => a.AllocationFieldItems == null ? 0 : a.AllocationFieldItems.Count());
		}
		#endregion

		#region public Methoden
		/// <summary>
		/// Copies settings into this field's existing ValueForGui objects rather than replacing
		/// them, so ModulfeldId stays unchanged. Modul is shared by reference, while Verschattung
		/// and the loss set get new instances.
		/// </summary>
		public void Assign(ModuleArea anFeld)
		{
			EinbausituationDirekteEingabe.Value = anFeld.EinbausituationDirekteEingabe.Value;
			IdxEingabeDirektGrafisch = anFeld.IdxEingabeDirektGrafisch;
			IsWarning = anFeld.IsWarning;
			ModulanzahlDirekteEingabe.Value = anFeld.ModulanzahlDirekteEingabe.Value;
			ModulausrichtungDirekteEingabe.Value = anFeld.ModulausrichtungDirekteEingabe.Value;
			ModulflaechenName = anFeld.ModulflaechenName + " " + Resources.RS_Kopie + " 2";
			Modul = anFeld.Modul;
			ModulneigungDirekteEingabe.Value = anFeld.ModulneigungDirekteEingabe.Value;
			OwnConsumtion.Value = anFeld.OwnConsumtion.Value;
			RatioPVToConsumption.Value = anFeld.RatioPVToConsumption.Value;
			GewuenschteGeneratorleistung.Value = anFeld.GewuenschteGeneratorleistung.Value;
			Verschattung = new Verschattung(anFeld.Verschattung.IsHorizontVerschattung, anFeld.Verschattung.ProzentualeVerschattung.Value, anFeld.Verschattung.HorizonPoints);
			IdxModuldegradation = anFeld.IdxModuldegradation;
			Jahr1.Value = anFeld.Jahr1.Value;
			Jahr2.Value = anFeld.Jahr2.Value;
			Verlust1.Value = anFeld.Verlust1.Value;
			Verlust2.Value = anFeld.Verlust2.Value;
			Simulationsparameter = anFeld.Simulationsparameter.Copy();

			// Writes the source roof to the temp path and reads it back, giving an independent
			// Roof2D object. The writer must be closed by its using block before the reader opens
			// the file. The same file is overwritten on every call.
			using (TextWriter file = new StreamWriter(ConfigInfo.RoofTempPath))
			{
				var xml = new XmlSerializer(typeof (Roof2D));
				xml.Serialize(file , anFeld.Roof2D);
			}
			using (TextReader file = new StreamReader(ConfigInfo.RoofTempPath))
			{
				var xml = new XmlSerializer(typeof(Roof2D));
				// The "as" cast leaves Roof2D null if the file does not hold a Roof2D.
				Roof2D = xml.Deserialize(file) as Roof2D;
			}
		}

		/// <summary>
		/// Northern hemisphere: subtracts 180, so 180 becomes 0 and 270 becomes 90. An input of 0
		/// would give -180, which is reported as 180. Southern hemisphere: values above 180 are
		/// shifted down by 360, so 200 becomes -160 and 90 stays 90.
		/// </summary>
		public int AusrichtungToAzimut(int ausrichtung, bool isNordhalbkugel)
		{
			int ret;
			if (isNordhalbkugel)
			{
				ret = ausrichtung - 180;
				if (ret == -180)
				{
					ret = 180;
				}
			}
			else
			{
				ret = ausrichtung > 180 ? ausrichtung - 360 : ausrichtung;
			}
			return ret;
		}

		/// <summary>
		/// Reverses AusrichtungToAzimut. Northern hemisphere: azimuth 0 becomes 180 and -90 becomes
		/// 90, while 180 would give 360 and is wrapped to 0. Southern hemisphere: -160 becomes 200.
		/// </summary>
		public int AzimutToAusrichtung(int azimut, bool isNordhalbkugel)
		{
			int ret;
			if (isNordhalbkugel)
			{
				ret = 180 + azimut;
				if (ret == 360)
				{
					ret = 0;
				}
			}
			else
			{
				ret = azimut < 0 ? 360 + azimut : azimut;
			}
			return ret;
		}

		public string CalculateGeneratorleistungText(int anzahl)
		{
			return Modul.CalcGeneratorleistung(anzahl) + " " + Resources.RS_kWp;
		}

		/// <summary>
		/// Only logarithmic degradation is checked; linear always passes.
		/// </summary>
		public bool CheckData()
		{
			if (IdxModuldegradation == Moduldegradation.Logarithmisch)
			{
				// Turns losses into remaining power. For example, Verlust1 = 5 and Verlust2 = 10
				// give 95 and 90.
				double percentage = 100 - Verlust1.Value;
				double percentage2 = 100 - Verlust2.Value;

				bool mindesttoleranz = percentage2 <= percentage;
				// With Jahr1 = 10 and Jahr2 = 25 this gives 90 / 25 * 10 = 36, which is below 95,
				// so the check fails. Because the division is done in double, a Jahr2 of 0 throws
				// no exception but gives an infinite or NaN result.
				bool lineareProgression = (percentage2 / Jahr2.Value) * Jahr1.Value >= percentage;

				if (!mindesttoleranz) return false;
				if (!lineareProgression) return false;
			}
			return true;
		}

		/// <summary>
		/// Performs the same copies as CopyVerschattung followed by CopyDegradation.
		/// </summary>
		public void CopyVerluste(ModuleArea anModuleArea)
		{
			Verschattung = new Verschattung(anModuleArea.Verschattung.IsHorizontVerschattung, anModuleArea.Verschattung.ProzentualeVerschattung.Value, anModuleArea.Verschattung.HorizonPoints);
			IdxModuldegradation = anModuleArea.IdxModuldegradation;
			Jahr1.Value = anModuleArea.Jahr1.Value;
			Jahr2.Value = anModuleArea.Jahr2.Value;
			Verlust1.Value = anModuleArea.Verlust1.Value;
			Verlust2.Value = anModuleArea.Verlust2.Value;
		}
		public void CopyVerschattung(ModuleArea anModuleArea)
		{
			Verschattung = new Verschattung(anModuleArea.Verschattung.IsHorizontVerschattung, anModuleArea.Verschattung.ProzentualeVerschattung.Value, anModuleArea.Verschattung.HorizonPoints);
		}
		public void CopyDegradation(ModuleArea anModuleArea)
		{
			IdxModuldegradation = anModuleArea.IdxModuldegradation;
			Jahr1.Value = anModuleArea.Jahr1.Value;
			Jahr2.Value = anModuleArea.Jahr2.Value;
			Verlust1.Value = anModuleArea.Verlust1.Value;
			Verlust2.Value = anModuleArea.Verlust2.Value;
		}
		public string GeneratorflaecheText()
		{
			return FormatFlaeche(GetGeneratorfläche());
		}

		public string GetEinbausituation()
		{
			// Throws KeyNotFoundException when the mounting code is outside 0 to 4.
			return EinbausituationsMapping[UsedEinbausituation];
		}

		public List<string> GetEinbausituationen()
		{
			// The list order follows the dictionary's enumeration of the five mapped texts.
			Dictionary<int, string>.ValueCollection values = EinbausituationsMapping.Values;
			var ret = new List<string>();
			foreach (string key in values)
			{
				ret.Add(key);
			}
			return ret;
		}

		public double GetGeneratorfläche()
		{
			// Module count times the area of one module, so it also depends on the active mode.
			return UsedModulAnzahl * Modul.Flaeche();
		}

		public string GetTextAusrichtung()
		{
			// Splits the circle into 45-degree sectors centred on the compass points. For example,
			// 200 falls below 202.5 and gives south. Values from 337.5 upwards wrap back to north.
			if (UsedModulausrichtung < 22.5)
			{
				return Resources.RS_Norden;
			}
			if (UsedModulausrichtung < 67.5)
			{
				return Resources.RS_Nordosten;
			}
			if (UsedModulausrichtung < 112.5)
			{
				return Resources.RS_Osten;
			}
			if (UsedModulausrichtung < 157.5)
			{
				return Resources.RS_Suddosten;
			}
			if (UsedModulausrichtung < 202.5)
			{
				return Resources.RS_Sueden;
			}
			if (UsedModulausrichtung < 247.5)
			{
				return Resources.RS_Suedwesten;
			}
			if (UsedModulausrichtung < 292.5)
			{
				return Resources.RS_Westen;
			}
			if (UsedModulausrichtung < 337.5)
			{
				return Resources.RS_Nordwesten;
			}
			return Resources.RS_Norden;
		}

		public bool IsAufgestaendert
		{
			get
			{
				return UsedEinbausituation == 3 || UsedEinbausituation == 4;
			}
		}

		public void LoadDefault()
		{
			// Hands this field to the serializer, which fills it with stored module data.
			Serialization.Serializer.LoadPVModulData(this);
		}

		/// <summary>
		/// Overwrites the stored names of roof items and edge labels with the current resource
		/// strings.
		/// </summary>
		public void RoofRetranslate()
		{
			if (Roof2D.RestrictedArea != null)
			{
				foreach (RoofItemType a in Roof2D.RestrictedArea)
				{
					a.Name = Resources.RS_Schornstein;
				}
			}
			if (Roof2D.AllocationField != null)
			{
				// Fields whose item list is null are skipped by substituting an empty sequence.
				foreach (RoofItemType a in Roof2D.AllocationField.SelectMany(field => field.AllocationFieldItems ?? Enumerable.Empty<RoofItemType>()))
				{
					a.Name = Resources.RS_Belegungsfeld;
				}
				foreach (Roof2DAllocationField a2 in Roof2D.AllocationField)
				{
					a2.RoofItem.Name = Resources.RS_Belegungsfeld;
				}
			}
			Roof2D.Projektdaten.s_links = Resources.RS_GiebelseiteWest;
			Roof2D.Projektdaten.s_oben = Resources.RS_First;
			Roof2D.Projektdaten.s_rechts = Resources.RS_GiebelSeiteOst;
			Roof2D.Projektdaten.s_unten = Resources.RS_Traufe;
			Roof2D.Roof.RoofItem.Name = Resources.RS_Dachansicht;
		}
		#endregion

		#region Helfer Methoden
		private string FormatFlaeche(double flaeche)
		{
			// Formats the area with one decimal place in the user's area unit.
			return flaeche.ToUserValueAndUnitWithDecimalPlaces(1, Quantity.Flaeche);
		}
		#endregion
	}
}
