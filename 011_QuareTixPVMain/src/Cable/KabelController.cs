/*
 * Computes cable losses, conductor cross-sections, material and component totals, and protective
 * device ratings for the inverter cabling of a PV system. Most per-cable members read the current
 * AC cable (AktKabel) or the current MPP/string cable (AktMppKabel), so callers must set these
 * first. Aggregates such as Gesamtverlust and VerlustDcSeite step through their lists by
 * reassigning these properties and restoring them afterward. ProzentGesamtverlust writes its
 * fraction into the shared model's ACNetz.Gesamtverlust, and Gesamtverlust reads that value back
 * when IsGesamtverlust is set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.Model;
using QuareTix.Common;

namespace QuareTix.PV.Main.Cable
{
	public class KabelController
	{
		/// <summary>
		/// Selects the first extension cable as current; with an empty list AktKabel stays null,
		/// and members that read it throw until it is assigned.
		/// </summary>
		public KabelController(KabelToCalculate aData)
		{
			Data = aData;
			if (Data.ErweiterungDerKabel.Count > 0)
			{
				AktKabel = Data.ErweiterungDerKabel[0];
			}
		}

		#region Methoden für die Oberfläche mit Binding für Anzeige und Berechnung der Werte

		public EinKabelToCalculate AktKabel { get; set; }

		public EinStringKabelToCalculate AktMppKabel { get; set; }

		/// <summary>
		/// Turns the stored loss fraction back into watts, e.g. 0.02 at 10 kW generator power gives
		/// 0.02 × 10 × 1000 = 200 W.
		/// </summary>
		public double FormPercentToGesamtverlust { get { return ModelClass.Instance.ACNetz.Gesamtverlust.Value * Data.Generatorleistung * 1000.0; } }
		public string GesamtVerlustLeistungText { get { return string.Format(Properties.Resources.RS_Gesamtverlust, Gesamtverlust.Round(2)); } }
		public string GesamtVerlustProText { get { return string.Format(Properties.Resources.RS_GesamtverlustProzent, (ProzentGesamtverlust * 100).Round(2)); } }
		public double Gesamtverlust
		{
			get
			{
				if (ModelClass.Instance.ACNetz.IsGesamtverlust)
				{
					return FormPercentToGesamtverlust;
				}
				else
				{
					// AktKabel is reused as the loop input for VerlustProWr, so the selected cable
					// is saved here and put back after the loop.
					EinKabelToCalculate NormalKabel = AktKabel;

					double AktKabelVerlust = 0d;
					foreach (var kabel in Data.ErweiterungDerKabel)
					{
						AktKabel = kabel;
						// Each cable's per-inverter loss is weighted by Haeufigkeit, the number of
						// identical inverters it stands for.
						AktKabelVerlust += VerlustProWr() * AktKabel.Haeufigkeit;
					}

					AktKabel = NormalKabel;

					return AktKabelVerlust;
				}
			}
		}

		public SortedDictionary<string, double> KabelUebersicht
		{
			get
			{
				// Keys are "kind|cross-section|material"; the prefix 0 for AC and 1 for DC or
				// string cable makes the sorted dictionary list AC entries first, and equal keys
				// add their lengths together.
				var dict = new SortedDictionary<string, double>();

				foreach(var aKabel in ModelClass.Instance.KabelData.Kabelliste)
				{
					int h = aKabel.Wechselrichter.Haeufigkeit;
					string invPhases = string.Format(Properties.Resources.RS_Phasig, aKabel.Wechselrichter.Inverter.NumberOfPhases);

					AddToDict(dict, "0|" + aKabel.QuerschnittAc.Value.ToInvString() + "|" + aKabel.KabelMaterialAC + " " + invPhases, aKabel.KabellaengeAc.Value * h);

					foreach (var mppKabel in aKabel.MppKabelListe)
					{
						// Linked and unlinked strands share one key, so both lengths are summed
						// under the same DC entry; every length is multiplied by the inverter
						// count h.
						AddToDict(dict, "1|" + mppKabel.QuerschnittDc.Value.ToInvString() + "|" + mppKabel.DCKabelMaterial, mppKabel.KabellaengeDc.Value * mppKabel.AnzahlVerknuepfterStraenge * h);
						AddToDict(dict, "1|" + mppKabel.QuerschnittDc.Value.ToInvString() + "|" + mppKabel.DCKabelMaterial, mppKabel.KabellaengeDc.Value * mppKabel.AnzahlUnverknuepfterStraenge * h);
						AddToDict(dict, "1|" + mppKabel.QuerschnittString.Value.ToInvString() + "|" + mppKabel.StringKabelMaterial, mppKabel.GesamtlaengeUeberAlleStrings * h);
					}
				}

				return dict;
			}
		}

		public Dictionary<string, double> KomponentenUebersicht(string leitungsschutzschalterLabel, string fiLabel, string gak, string tStecker)
		{
			var dict = new Dictionary<string, double>();

			foreach (var aKabel in ModelClass.Instance.KabelData.Kabelliste)
			{
				if (aKabel.HasLeitungsschutzschalter)
				{
					AddToDict(dict, aKabel.Leitungsschutzschalter + " " + leitungsschutzschalterLabel, aKabel.Wechselrichter.Haeufigkeit);
				}
				if (aKabel.HasFI)
				{
					AddToDict(dict, aKabel.FI + " " + fiLabel, aKabel.Wechselrichter.Haeufigkeit);
				}

				// Counters restart for each cable so that they are multiplied only by that cable's
				// own inverter count.
				int gakCounter = 0;
				int tSteckerCounter = 0;
				foreach (var mppKabel in aKabel.MppKabelListe)
				{
					// -1 marks an unused MPP input, 0 adds one combiner box, and a positive n adds
					// 2n T-connectors, e.g. n = 2 gives 4.
					if (mppKabel.DCVerknüpfung == -1)
					{ 												//unbenutzt
						continue; 
					}
					else if (mppKabel.DCVerknüpfung == 0)
					{
						gakCounter++;
					}
					else
					{
						tSteckerCounter += 2 * mppKabel.DCVerknüpfung;
					}
				}
				if (gakCounter > 0)
				{
					AddToDict(dict, gak, aKabel.Wechselrichter.Haeufigkeit * gakCounter);
				}
				if (tSteckerCounter > 0)
				{
					AddToDict(dict, tStecker, aKabel.Wechselrichter.Haeufigkeit * tSteckerCounter);
				}
			}

			return dict;
		}

		public double LeistungAnAc
		{
			get
			{
				// AC power is the generator power minus DC-side losses, capped at the inverter's
				// rated AC power times the displacement factor.
				return Math.Min(
					AktKabel.Generatorleistung * 1000.0 - VerlustDcSeite()
					, AktKabel.NennleistungAcinW * ModelClass.Instance.ACNetz.Verschiebefaktor.Value
					);
			}
		}

		public double ProzentGesamtverlust
		{
			get
			{
				double gesamtVerlust = 0;
				// With zero generator power the fraction stays 0 instead of dividing by zero.
				if (Data.Generatorleistung != 0)
				{
					gesamtVerlust = Gesamtverlust / (Data.Generatorleistung * 1000.0);
				}

				// Side effect: the result is stored in the shared model, which
				// FormPercentToGesamtverlust reads.
				ModelClass.Instance.ACNetz.Gesamtverlust.Value = gesamtVerlust;
				return gesamtVerlust;
			}
		}

		#endregion

		#region Allgemeine Methoden

		private KabelToCalculate Data { get; set; }

		public double CalcGeneratorleistungInW(int anzahl)
		{
			// Count times Nennleistung times 1000, rounded to two decimals, e.g. 10 × 0.3 gives
			// 3000.
			return (anzahl * AktMppKabel.Nennleistung * 1000.0).Round(2);
		}

		public double GetAcStrom()
		{
			// Solves P = U·I + R·I² for the current per phase; e.g. R = 0.1, U = 230, P = 2300
			// gives about 9.96 A against 10 A from GetAcStrom2. With R = 0 the expression becomes
			// 0/0, which is NaN.
			double a = -GetWiderstandAc();
			double b = -ModelClass.Instance.ACNetz.NetzSpannung.Value;
			double c = LeistungAnAc / AktKabel.AnzahlEinspeisephasen;

			return (-b - Math.Sqrt(Math.Pow(b, 2d) - 4.0 * a * c)) / (2.0 * a);
		}

		public double GetAcStrom2()
		{
			double c = LeistungAnAc / AktKabel.AnzahlEinspeisephasen;
			return c / ModelClass.Instance.ACNetz.NetzSpannung.Value;
		}

		public double GetLeitungsQuerschnittAc()
		{
			// The current is doubled for a single feed phase and used once for several; the second
			// argument is 1 % of grid voltage.
			double count = 2;
			if (AktKabel.AnzahlEinspeisephasen > 1)
			{
				count = 1 ;
			}
			return AktKabel.Model.GetQuerschnittAC(count * GetAcStrom(), 0.01 * ModelClass.Instance.ACNetz.NetzSpannung.Value);
		}

		public double GetLeitungsQuerschnittDc()
		{

			// The DC cable carries the MPP current times the number of parallel strings; the
			// voltage is the power left after string loss divided by that current.
			double iAcFuerQuerschnittDC = AktMppKabel.StromImMpp * AktMppKabel.Model.MppTracker.Strings;
			double leistungFuerQuerschnittDC = CalcGeneratorleistungInW(AktMppKabel.Model.ModuleAmMpp) - GetVerlustPStrang();
			double spannungFuerQuerschnittDC = leistungFuerQuerschnittDC / iAcFuerQuerschnittDC;

			return AktMppKabel.Model.GetQuerschnittDC(iAcFuerQuerschnittDC * AktMppKabel.Model.GetVerküpfungsfaktorFürRDC() , 0.01 * spannungFuerQuerschnittDC);
		}

		public double GetLeitungsQuerschnittStrang()
		{
			// Uses one string's current and 1 % of the string voltage, MPP voltage times modules
			// in series.
			return AktMppKabel.Model.GetQuerschnittStrang(AktMppKabel.StromImMpp, 0.01 * AktMppKabel.SpannungImMpp * AktMppKabel.Model.MppTracker.NumberInSeries);
		}

		public double GetLeitungsVerlustAc()
		{
			return GetVerlustPAC() / (AktKabel.Generatorleistung * 1000.0);
		}

		public string GetLeitungsVerlustAcText()
		{
			return string.Format(Properties.Resources.RS_Ac_Verlust, (GetLeitungsVerlustAc() * 100).Round(2), GetVerlustPAC().Round(1));
		}

		public double GetLeitungsVerlustDc()
		{
			return GetVerlustPdc() / CalcGeneratorleistungInW(AktMppKabel.Model.ModuleAmMpp);
		}

		public string GetLeitungsVerlustDcText()
		{
			return string.Format(Properties.Resources.RS_Dc_Verlust, (GetLeitungsVerlustDc() * 100.0).Round(2), GetVerlustPdc().Round(1));
		}

		public double GetLeitungsVerlustStrang()
		{
			return GetVerlustPStrang() / CalcGeneratorleistungInW(AktMppKabel.Model.ModuleAmMpp);
		}

		public string GetLeitungsVerlustStrangText()
		{
			return string.Format(Properties.Resources.RS_Strang_Verlust, (GetLeitungsVerlustStrang() * 100.0).Round(2), GetVerlustPStrang().Round(1));
		}

		public double GetVerlustPAC()
		{
			// A zero cable length yields no loss and skips the current calculation.
			if (AktKabel.Model.KabellaengeAc.Value == 0)
			{
				return 0;
			}
			// Factor 3 for multi-phase and 2 for single-phase, e.g. R = 0.1 and I = 10
			// single-phase give 2 × 0.1 × 100 = 20 W; the loss never exceeds LeistungAnAc.
			double factor = AktKabel.AnzahlEinspeisephasen > 1 ? 3 : 2;
			double r = AktKabel.Model.GetWiderstandAc();
			double i = GetAcStrom();
			double result = factor * r * Math.Pow(i, 2d);

			return Math.Min(result, LeistungAnAc);
		}

		public double GetVerlustPdc()
		{
			double rDcKabel = AktMppKabel.Model.GetWiderstandDc();
			double iAcKabel = AktMppKabel.StromImMpp;
			double iDcKabel = iAcKabel * AktMppKabel.Model.MppTracker.Strings;
			// Loss is I²·R scaled by the linking factor, capped at the DC power left after string
			// losses.
			double verlust = iDcKabel * iDcKabel * rDcKabel * AktMppKabel.Model.GetVerküpfungsfaktorFürRDC();
			return Math.Min(verlust, DcLeistungNachStrang());
		}

		public double GetVerlustPStrang()
		{
			double rKabel = AktMppKabel.Model.GetWiderstandStrang();
			// R times string count times I², e.g. 0.5 × 2 × 8² = 64 W, capped at the MPP's
			// generator power.
			double lKabel = rKabel * AktMppKabel.Model.MppTracker.Strings * Math.Pow(AktMppKabel.StromImMpp, 2d);
			return Math.Min(lKabel, CalcGeneratorleistungInW(AktMppKabel.Model.ModuleAmMpp));
		}

		public string GetVerlustWrText()
		{
			return string.Format(Properties.Resources.RS_Verlust, (ProzentVerlustProWr() * 100.0).Round(2), VerlustProWr().Round(2));
		}

		public double GetWiderstandAc()
		{
			return AktKabel.Model.GetWiderstandAc();
		}

		public double ProzentVerlustProWr()
		{
			return VerlustProWr() / (AktKabel.Generatorleistung * 1000.0);
		}


		public double VerlustDcSeite()
		{
			// Saved and restored like AktKabel in Gesamtverlust, because the loop assigns each
			// string cable in turn.
			EinStringKabelToCalculate NormalKabel = AktMppKabel;

			double result = 0;
			foreach (var stringKabel in AktKabel.ErweiterungDerStringKabel)
			{
				AktMppKabel = stringKabel;
				//unbenutzt werden mit prozent Generatorleistung keinen einfluss
					if (AktMppKabel.Model.DCVerknüpfung != -1)
					{				
						// The DC cable loss is counted only for linked inputs, while the string
						// loss is added for every entry.
						result += GetVerlustPdc();
					}
					result += GetVerlustPStrang();
			}

			AktMppKabel = NormalKabel;

			return result;
		}

		public double VerlustProWr()
		{
			// Per-inverter loss is the AC cable loss plus the summed DC and string losses of the
			// current cable.
			return GetVerlustPAC() + VerlustDcSeite();
		}
		#endregion

		#region Komponentenauswahl

		public string LeitungsSchutzschalter(double iACMax, bool hasTrafo, bool hasENS)
		{
			// Characteristic letter B by default, C with a transformer, K with ENS; ENS wins
			// because it is checked last.
			string result = "B";
			if (hasTrafo)
			{
				result = "C";
			}
			if (hasENS)
			{
				result = "K";
			}

			int iACSchutz = 0;
			int[] iNormalSchutz = {6, 10, 13, 16, 20, 25, 32, 40, 50, 63, 80, 100, 125};
			double sicherheitMaxAcStrom = iACMax * 1.1;
			// Currents whose 1.1 margin exceeds 125 A return an empty string instead of a rating.
			if (sicherheitMaxAcStrom > iNormalSchutz[iNormalSchutz.Length - 1])
			{
				return "";
			}
			else
			{
				for (int i = 0; i < iNormalSchutz.Length; i++)
				{
					if (iNormalSchutz[i] >= sicherheitMaxAcStrom)
					{
						// Takes the first size that covers the 1.1 margin. Example: 14 A gives
						// 15.4, the first larger size is 16, the result is 16.
						iACSchutz = iNormalSchutz[i];
						break;
					}
				}

				// Produces for example "B16A " with a trailing space.
				return result + iACSchutz + "A ";
			}
		}

		public string FehlerstromSchutzschalter(double iACMax)
		{
			int iACSchutz = 0;
			int[] iNormalSchutz = { 6, 10, 13, 16, 20, 25, 32, 40, 50, 63, 80, 100, 125 };
			double sicherheitMaxAcStrom = iACMax * 1.1;
			if (sicherheitMaxAcStrom > iNormalSchutz[iNormalSchutz.Length - 1])
			{
				return "";
			}
			else
			{
				for (int i = 0; i < iNormalSchutz.Length; i++)
				{
					// Same choice as for the circuit breaker: the first standard size that
					// covers 1.1 × current.
					if (iNormalSchutz[i] >= sicherheitMaxAcStrom)
					{
						iACSchutz = iNormalSchutz[i];
						break;
					}
				}
				// Unlike the circuit breaker, no letter and no trailing space, e.g. "16A".
				return iACSchutz + "A";
			}
		}

		private void AddToDict(IDictionary<string, double> aDict, string a, double b)
		{
			// The first occurrence stores b; later ones add to the running total.
			aDict[a] = (aDict.ContainsKey(a)) ? aDict[a] + b : b;
		}

		private double DcVerlustAnteil()
		{
			// Divides the DC power after string losses by the string voltage, giving a current in
			// amperes.
			double CVarString = AktMppKabel.SpannungImMpp * AktMppKabel.Model.MppTracker.NumberInSeries;
			return DcLeistungNachStrang() / CVarString;
		}

		private double DcLeistungNachStrang()
		{
			// DC power left after string losses; GetVerlustPdc uses it as the upper limit for its
			// loss.
			return CalcGeneratorleistungInW(AktMppKabel.Model.ModuleAmMpp) - GetVerlustPStrang();
		}
		#endregion
	}
}
