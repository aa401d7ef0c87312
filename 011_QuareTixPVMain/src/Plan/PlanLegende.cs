/*
 * Builds the symbol legend of a plan as a list of plan elements. GenerateLegende first collects
 * symbols, descriptions and enumeration texts from the model singleton through
 * CreateLegendenContent, which depends on the plan type and on cable, grid, system and battery
 * data. It then lays them out top-down from Legendenstart, starting a new column whenever Y would
 * drop below zero. Finally, FillLegendenTexte writes the enumeration values into matching labels
 * and blocks of the passed drawing. The content field links these steps, and all output is
 * appended to one list kept for the instance's lifetime.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using QuareTix.Common.CAD;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;
using SlimDX;
using System.Runtime.CompilerServices;
namespace QuareTix.PV.Main.Plan
{
public class PlanLegende
{
	private readonly PlanArt _planAusfuehrung;

	private readonly BlockGeneration _blockGeneration;

	/// <summary>
	/// Set by GenerateLegende and read again by FillLegendenTexte, so FillLegendenTexte needs
	/// CreateLegendenContent to have run first.
	/// </summary>
	private LegendenContent _symbNameAn;

	/// <summary>
	/// Created once in the constructor and only ever appended to. GenerateLegende returns this same
	/// list, so a second call adds a new set of elements after the first.
	/// </summary>
	private readonly List<PlanElement> _legendeNeu;

	[MethodImpl(MethodImplOptions.NoInlining)]
	public PlanLegende(PlanArt planAusfuehrung)
	{
		this._planAusfuehrung = planAusfuehrung;
		this._blockGeneration = new BlockGeneration(planAusfuehrung);
		this._legendeNeu = new List<PlanElement>();
	}

	[MethodImpl(MethodImplOptions.NoInlining)]
	[SpecialName]
	private Vector2 GetHalbeHoehe()
	{
		return StandardVektoren.HalbeHoehe;
	}

	[SpecialName]
	[MethodImpl(MethodImplOptions.NoInlining)]
	private Color GetLegendColor()
	{
		return StandardVektoren.LegendColor;
	}

	[SpecialName]
	[MethodImpl(MethodImplOptions.NoInlining)]
	private Vector2 GetHoehe()
	{
		return StandardVektoren.Hoehe;
	}

	[MethodImpl(MethodImplOptions.NoInlining)]
	public List<PlanElement> GenerateLegende(List<PlanElement> drawing)
	{
		// A cable-side plan gets no symbol legend: the list is returned unchanged and the drawing
		// is not touched.
		if (_planAusfuehrung == PlanArt.Kabelseite)
		{
			return _legendeNeu;
		}
		_symbNameAn = CreateLegendenContent();

		// Layout moves downward from Legendenstart; each symbol and each enumeration line returns
		// the position that the next one builds on.
		var symbInfoPosition = new Vector2(StandardVektoren.Legendenstart.X, StandardVektoren.Legendenstart.Y);


		foreach (KeyValuePair<PlanElement, BeschreibungAufzaehlung> symbolText in _symbNameAn)
		{
			symbInfoPosition = AddSymbolBeschreibung(symbolText.Key, symbInfoPosition, symbolText.Value.Beschreibung);
			if (symbolText.Value.Aufzaehlung.Count != 0)
				symbInfoPosition = AddAufzaehlung(symbolText.Value.Aufzaehlung, symbInfoPosition);
		}
		// Runs after layout, so the drawing's own labels receive the enumeration values.
		FillLegendenTexte(drawing);

		return _legendeNeu;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private List<string> SplitLongLines(IEnumerable<string> aufzaehlung)
	{
		List<string> list = new List<string>();
		string[] strArray;
		foreach (string str in aufzaehlung)
		{
			if (str.Length <= 51)
				list.Add(str);
			else
			{
				strArray = str.Split(' ');
				string str1 = string.Empty;
				string str2 = string.Empty;
				bool flag = true;
				foreach (string str3 in strArray)
				{
					// Once flag is false it stays false, so a later short word cannot move back
					// onto the first line.
					if (flag && str1.Length + str3.Length < 51)
						str1 = str1 + Resources.RS_Leerzeichen + str3;
					else
					{
						flag = false;
						str2 = str2 + Resources.RS_Leerzeichen + str3;
					}
				}
				list.Add(str1.TrimStart(' '));
				list.Add(Resources.RS_Leerzeichen + str2);
			}
		}
		return list;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private Vector2 AddAufzaehlung(Dictionary<string, string> aufzaehlung, Vector2 currentPositionY)
	{
		List<string> list = SplitLongLines(aufzaehlung.Values.ToList());
		foreach (string str in list)
		{
			currentPositionY = NextColumnIfNeeded(currentPositionY, GetHalbeHoehe());
			currentPositionY -= GetHalbeHoehe();
			var planText = new PlanText(currentPositionY + StandardVektoren.HalbeBreite * 1.3f, StandardVektoren.HalbeHoehe + 1.7f * StandardVektoren.SechsmalBreite)
			{
				TextAlign = PlanTextAlignTypes.LeftTop,
				Text = str,
				LineColor = GetLegendColor()
			};
			PlanText aufzaehlungText = planText;
			_legendeNeu.Add(aufzaehlungText);
		}
		return currentPositionY;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private void EnlargeBlockTexts(PlanElement planElement)
	{
		if (planElement is PlanBlock)
		{
			PlanBlock planBlock = planElement as PlanBlock;
			foreach (PlanElement planElement1 in planBlock.PlanElements)
			{
				if (!(planElement1 is PlanText))
					continue;
				PlanText planText = planElement1 as PlanText;
				planText.TextFont = new Font(planText.TextFont.FontFamily, planText.TextFont.Size * 3.0f);
			}
		}
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private Vector2 AddSymbolBeschreibung(PlanElement beschreibung, Vector2 currentPositionY, string text)
	{
		currentPositionY = NextColumnIfNeeded(currentPositionY, GetHoehe());
		currentPositionY -= GetHoehe();
		PlanElementOperator.ChangeDimensionElement(0.5f, beschreibung);
		EnlargeBlockTexts(beschreibung);
		beschreibung.OrtsVector = new Vector2(StandardVektoren.HalbeBreite.X - beschreibung.RightPorts[0].X * 0.5f, 0.0f) + currentPositionY;
		beschreibung.Layer = StandardVektoren.LegendenLayer;
		beschreibung.LineColor = GetLegendColor();
		PlanText beschreibungText = CreateBeschreibungText(currentPositionY, text);
		_legendeNeu.Add(beschreibung);
		_legendeNeu.Add(beschreibungText);
		return currentPositionY;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private IEnumerable<PlanBlock> FindBlocks(IEnumerable<PlanElement> drawing, string beschreibungsSymbol)
	{
		return drawing.OfType<PlanBlock>().Where(element => element.Bezeichnung == beschreibungsSymbol).ToList();
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private PlanText CreateBeschreibungText(Vector2 currentPositionY, string text)
	{
		var planText = new PlanText(currentPositionY + StandardVektoren.HalbeBreite * 1.3f, StandardVektoren.HalbeHoehe + StandardVektoren.SechsmalBreite)
		{
			Text = text,
			TextAlign = PlanTextAlignTypes.LeftTop,
			Layer = StandardVektoren.LegendenLayer,
			LineColor = GetLegendColor()
		};
		return planText;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private string GetFieldUnit(Products_PVModule module, string symbol)
	{
		var systemModel = module.GetObject();
		var productType = systemModel.GetType();
		var attributesCustomAttribute = (AlsavexProduct3Attribute)Attribute.GetCustomAttribute(productType, typeof(AlsavexProduct3Attribute));
		var fieldInfo = attributesCustomAttribute.GetFieldInfo();
		var dasGesuchteAttribut = fieldInfo.Where(p => p.FieldName.Equals(symbol)).ElementAt(0);
		string str1 = dasGesuchteAttribut.FieldUnit;
		if (str1 == Resources.RS_Prozent)
			str1 = string.Empty;
		return str1;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private PlanText FindLegendenText(IList<PlanElement> drawing, string symbolname)
	{
		PlanText symbolToAddText = null;
		foreach (PlanElement planElement in drawing)
		{
			if (planElement.Bezeichnung != symbolname)
				continue;
			int index = drawing.IndexOf(planElement);
			for (; index < drawing.Count; ++index)
			{
				if (!(drawing[index] is PlanText))
					continue;
				var planText = drawing[index] as PlanText;
				if (planText.Layer != StandardVektoren.LegendenLayer)
					continue;
				symbolToAddText = planText;
				break;
			}
		}
		return symbolToAddText;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private Vector2 NextColumnIfNeeded(Vector2 currentPosition, Vector2 abstand)
	{
		// Starts a new column when stepping down by abstand would take Y below zero: X moves right
		// by 1.8 times SechsmalBreite.X and Y resets to Legendenstart.Y. For example, with Y at
		// 0.4 and a step of 0.5, the next entry starts at the top of the next column.
		if (currentPosition.Y - abstand.Y < 0f)
			currentPosition = new Vector2(currentPosition.X + 1.8f * StandardVektoren.SechsmalBreite.X, StandardVektoren.Legendenstart.Y);
		return currentPosition;
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private void FillLegendenTexte(IList<PlanElement> drawing)
	{
		// Only groups with enumeration entries are processed. Each value is cut at its first '.',
		// so "A.B" writes "A", and a value without a dot is written whole.
		foreach (KeyValuePair<PlanElement, BeschreibungAufzaehlung> symbolText in _symbNameAn.Where(symbolText => symbolText.Value.Aufzaehlung.Count != 0))
		{
			// The module-area group also updates the plain legend text that follows each matching
			// element. ReducedSchema plans write nothing here; for other plan types the lookup
			// must find a text.
			if (symbolText.Value.Beschreibung == Resources.RS_Modulflaeche)
			{
				foreach (KeyValuePair<string, string> aufzaehlung in symbolText.Value.Aufzaehlung)
				{
					PlanText legendenText = FindLegendenText(drawing, aufzaehlung.Key);
					string[] teile = aufzaehlung.Value.Split('.');
					if (_planAusfuehrung != PlanArt.ReducedSchema)
						legendenText.Text = teile[0];
				}
			}
			// For every group, each block named by an enumeration key gets that entry's value in
			// its legend text.
			foreach (KeyValuePair<string, string> aufzaehlung in symbolText.Value.Aufzaehlung)
			{
				IEnumerable<PlanBlock> blocks = FindBlocks(drawing, aufzaehlung.Key);
				foreach (PlanBlock block in blocks)
				{
					string[] teile = aufzaehlung.Value.Split('.');
					if (_planAusfuehrung != PlanArt.ReducedSchema)
						PlanBlockExtend.LegendenText(block).Text = teile[0];
				}
			}
		}
	}


	public bool IsPlan
	{
		[MethodImpl(MethodImplOptions.NoInlining)]
		get
		{
			// Only Schaltplan counts; this gates the junction box, T-plug, disconnector, switch,
			// meter and transfer-point entries in CreateLegendenContent.
			return _planAusfuehrung == PlanArt.Schaltplan;
		}
	}


	[MethodImpl(MethodImplOptions.NoInlining)]
	private LegendenContent CreateLegendenContent()
	{
		var symbolName = new LegendenContent();

		var rechteckIcon = StandardVektoren.Viereck(StandardVektoren.Null, StandardVektoren.ZweimalBreite, StandardVektoren.Hoehe);
		rechteckIcon.PlanLineType = PlanLineTypes.Dashed;
		symbolName.AddEinfach(rechteckIcon, Resources.RS_Modulflaeche);

		foreach (var modulfeld in ModelClass.Instance.PVModule.Modulfelder)
		{
			symbolName.AddText(modulfeld.ModulfeldId.ToString(), string.Format(Resources.RS_RechteckTextText,
				modulfeld.GeneratorflaecheText(), modulfeld.UsedModulneigungAndUnit,
				modulfeld.UsedModulausrichtungAndUnit, modulfeld.GeneratorleistungText, modulfeld.UsedModulAnzahl,
				Resources.RS_PVModule));
		}
		symbolName.AddEinfach(_blockGeneration.PvModul(), Resources.RS_PVModul);
		List<IGrouping<Guid, ModuleArea>> pvmodulfelder = ModelClass.Instance.PVModule.Modulliste;
		// Only the first module of each group is used, so each distinct module gets one text.
		Products_PVModule[] pvmodulData = pvmodulfelder.Select(anFeld => anFeld.ElementAt(0).Modul).ToArray();

		foreach (Products_PVModule module in pvmodulData)
		{
			symbolName.AddText(module.ID.ToString(), string.Format(Resources.RS_ModulText, module.Name, module.Company, module.SpecifiedOutputPower, GetFieldUnit(module, Resources.RS_Modulwirkungsgrad)));
		}
		if (IsPlan)
		{
			if (ModelClass.Instance.KabelData.GAKinAnlage)
				symbolName.AddEinfach(_blockGeneration.Generatoranschlusskasten(), Resources.RS_Generatoranschlusskasten);
			if (ModelClass.Instance.KabelData.TSteckerinAnlage)
				symbolName.AddEinfach(_blockGeneration.TStecker(0), Resources.RS_T_Stecker);
			// The DC disconnector entry is left out when IsGesamtverlust is set on the AC grid.
			if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
				symbolName.AddEinfach(_blockGeneration.Schalter(true, false), Resources.RS_DC_Trennschalter);
		}
		symbolName.AddEinfach(_blockGeneration.Wechselrichter(1, false, false), Resources.RS_Wechselrichter);


		List<IGrouping<Guid, WrObj>> wrGroupsData = ModelClass.Instance.InverterData.SameInverters;
		InverterWrapper[] wrData = wrGroupsData.Select(wr => wr.ElementAt(0).Inverter).ToArray();

		foreach (InverterWrapper inverter in wrData)
		{
			symbolName.AddText(inverter.Id.ToString(), string.Format(Resources.RS_WRText, inverter.Name, inverter.Company, inverter.LeistungAndUnit, inverter.MaxACLeistungsText));

		}
		if (IsPlan)
		{
			if (ModelClass.Instance.KabelData.LeitungsschutzschalterinAnlage)
			{
				symbolName.AddEinfach(_blockGeneration.Schalter(false, false), Resources.RS_Leitungsschutzschalter);
				foreach (KeyValuePair<int, string> sikKeyValue in ModelClass.Instance.KabelData.NumberedListOfLSSchaltern)
					symbolName.AddText(sikKeyValue.Value, string.Format(Resources.RS_TextLS, sikKeyValue.Value));
			}
			if (ModelClass.Instance.KabelData.FIinAnlage)
			{
				symbolName.AddEinfach(_blockGeneration.Sicherung(), Resources.RS_FI_Schalter);
				foreach (KeyValuePair<int, string> sikKeyValue in ModelClass.Instance.KabelData.NumberedListOfFISchaltern)
					symbolName.AddText(sikKeyValue.Value, string.Format(Resources.RS_TextFI, sikKeyValue.Value));
			}
			symbolName.AddEinfach(_blockGeneration.Zaehler(true), Resources.RS_Einspeisezähler);

			// Zaehler(false) is added only when the system has consumption, while Zaehler(true)
			// appears in every Schaltplan legend.
			if (ModelClass.Instance.SystemData.HasConsumption)
				symbolName.AddEinfach(_blockGeneration.Zaehler(false), Resources.RS_Zweirichtungszähler);
		}
		// Battery entries are added for every plan type that reaches this method, not only for
		// Schaltplan.
		if (ModelClass.Instance.SystemData.HasBatterySytem)
		{
			var batterySystem = ModelClass.Instance.BatterySystem;
			symbolName.AddEinfach(_blockGeneration.Wechselrichter(1, false, true), Resources.RS_Batteriewechselrichter);

			symbolName.AddText(Resources.RS_VarTexts, string.Format(Resources.RS_BWRText, batterySystem.SystemName.Value,
				batterySystem.CompanyName.Value, batterySystem.NominalPower.ValueAndUnit,
				batterySystem.BatteryVoltage.ValueAndUnit));

			symbolName.AddEinfach(_blockGeneration.BatterieBank(), Resources.RS_Batterie);
			symbolName.AddText(batterySystem.BatteryType.ID.ToString(), string.Format(Resources.RS_BateryTyp, batterySystem.BatteryType.Name, batterySystem.BatteryType.CompanyName));

		}
		if (IsPlan)
			symbolName.AddEinfach(_blockGeneration.Hausanschlusskasten(), Resources.RS_Uebergabestelle);


		return symbolName;
	}
}
}
