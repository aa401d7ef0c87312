/*
 * Finds which combinations of string layouts one inverter type can take from one module area. The
 * constructor creates one calculation object per counted MPP and derives module-count and
 * string-count limits from the inverter's power and current limits. FillCombinations then collects
 * each MPP's candidate layouts into one flat list. It enumerates every pick of one candidate per
 * MPP as a number in a mixed radix and keeps the picks that pass the single-inverter or
 * multi-inverter criterion. A single inverter's picks are afterwards reduced to one per total
 * module count. The public getters read the admitted combinations by their index.
 */
namespace QuareTix.PV.Main.Inverter
{
	using System;
	using System.Collections.Generic;
	using System.Linq;

	using PvField;

	using QuareTix.PV.Contracts.Model;

	public class WrBerechnungsObj
	{
		#region Private Fields

		private readonly Int32 alteStringzahl;

		private readonly Int32 mModulAnzahlMax;

		private readonly Int32 mModulAnzahlMin;

		private readonly WRGrenzen mWrGrenzen;

		/// <summary>
		/// Admitted combinations; the public getters address them by position in this list.
		/// </summary>
		private readonly List<IndexObj> mZuLassendeKombinationen;

		private readonly InverterWrapper wrapInverter;

		/// <summary>
		/// Place values for decoding a combination number: faktor[i] is the product of the
		/// candidate counts of all later MPPs.
		/// </summary>
		private Int32[] faktor;

		/// <summary>
		/// Set by the criterion methods and read right after by IndexObj.Fill, so it only holds the
		/// total of the most recent number checked.
		/// </summary>
		private Int32 gesamtModulAnzahl;

		private IndexObj gewWR;

		/// <summary>
		/// Offset of each MPP's first candidate inside MMppListe.
		/// </summary>
		private readonly List<Int32> indices;

		/// <summary>
		/// Product of all candidate counts, i.e. the number of combination numbers to try; 0 as
		/// soon as one MPP has no candidate.
		/// </summary>
		private Int32 kombinationen;

		private readonly Int32 originalAnzahlMppBrutto;

		private readonly Int32 originalAnzahlMppNetto;

		private List<Int32> powList;

		private Boolean zulNurVielfacheEinerMpp;

		#endregion Private Fields

		#region Private Backing Fields

		private List<MPPTracker> mMppListe;

		private List<MPPBerechnungsObj> mUse;

		private readonly Boolean mWr2Zul;

		private ModuleArea modField;

		#endregion Private Backing Fields

		#region Public Constructors

		public WrBerechnungsObj(Products_PVInvGridConn wr, ModuleArea area, Int32 anzahl, ParallelEintrag eintrag)
		{
			wrapInverter = new InverterWrapper(wr, eintrag);
			MOdField = area;
			UsedMpP = new List<MPPBerechnungsObj>();
			mZuLassendeKombinationen = new List<IndexObj>();
			indices = new List<Int32>();
			MMppListe = new List<MPPTracker>();
			mWrGrenzen = new WRGrenzen(wrapInverter);
			kombinationen = 1;
			AnzahlWR = anzahl;
			// A single inverter is checked against module and string limits; several parallel
			// inverters must use the area's module count exactly.
			ZulNurVielfacheEinerMpp = anzahl == 1;
			MppAreEqual = wrapInverter.MppAreEqual;

			originalAnzahlMppNetto = area.UsedModulAnzahl;
			Int32 mppCount = eintrag.Count;
			originalAnzahlMppBrutto = mppCount;
			if (!ZulNurVielfacheEinerMpp && MppAreEqual)
			{
				// With several inverters and identical MPPs, the count is reduced by one per extra
				// inverter, e.g. 4 entries and 2 inverters give 3 MPPs to combine.
				originalAnzahlMppBrutto = mppCount - (AnzahlWR - 1);
			}

			for (Int32 i = 0; i < originalAnzahlMppBrutto; i++)
			{
				MppGrenzenDTO grenzendto = new MppGrenzenDTO();
				grenzendto.Area = MOdField;
				grenzendto.Inverter = wrapInverter;
				grenzendto.Modul = MOdField.Modul;
				grenzendto.MppWrapper = wrapInverter.MppWrapperListe[i];

				MPPBerechnungsObj mpp = new MPPBerechnungsObj();
				mpp.VerschalteteMpPs = eintrag[i];
				mpp.Grenzen = new MppGrenzen(grenzendto);

				UsedMpP.Add(mpp);
			}

			// Rounding up the minimum and down the maximum keeps the module count inside the
			// inverter's power window.
			mModulAnzahlMin = Convert.ToInt32(Math.Ceiling(mWrGrenzen.AbsMinLeistung / MOdField.Modul.NennleistungInKw()));
			mModulAnzahlMax = Convert.ToInt32(Math.Floor(mWrGrenzen.AbsMaxLeistung / MOdField.Modul.NennleistungInKw()));

			// Maximum string count: the inverter's maximum current divided by one module's MPP
			// current, rounded down.
			alteStringzahl = Convert.ToInt32(Math.Floor(mWrGrenzen.AbsMaxStromWR / MOdField.Modul.StromImMpp()));
			mWr2Zul = ModelClass.Instance.InverterData.Verschaltungskriterien.IsMaxBelegen;
		}

		#endregion Public Constructors

		#region Public Properties

		public InverterWrapper GetInverter
		{
			get { return wrapInverter; }
		}

		public WRGrenzen Grenzen
		{
			get { return mWrGrenzen; }
		}

		private Int32 AnzahlWR { get; set; }

		private Boolean ZulNurVielfacheEinerMpp
		{
			get { return zulNurVielfacheEinerMpp; }
			set { zulNurVielfacheEinerMpp = value; }
		}

		private List<MPPTracker> MMppListe
		{
			get { return mMppListe; }
			set { mMppListe = value; }
		}

		private List<MPPBerechnungsObj> UsedMpP
		{
			get { return mUse; }
			set { mUse = value; }
		}

		private Boolean MppAreEqual { get; set; }

		private ModuleArea MOdField
		{
			get
			{
				return modField;
			}

			set
			{
				modField = value;
			}
		}

		private Int32[] TupelIndices { get; set; }

		#endregion Public Properties

		#region Public Methods

		public Boolean FillCombinations()
		{
			// MMppListe, indices and kombinationen are not reset here, so each call adds to what
			// earlier calls produced.
			UsedMpP.ForEach(p => p.FillCombinations(MOdField.ModulfeldId, AnzahlWR));

			Int32 count = 0;
			foreach (MPPBerechnungsObj mppBerechnungsObj in UsedMpP)
			{
				MMppListe.AddRange(mppBerechnungsObj.ListOfCombinations);
				indices.Add(count);
				// With candidate counts 3 and 4, indices becomes [0, 3] and kombinationen becomes
				// 12.
				count += mppBerechnungsObj.GetCount();
				kombinationen *= mppBerechnungsObj.GetCount();
			}

			GetAllCombinations();
			if (ZulNurVielfacheEinerMpp)
			{
				EksKriteriumGesamt();
			}

			return mZuLassendeKombinationen.Count > 0;
		}

		public List<MPPTracker> GetMpp(Int32 aKombIdx)
		{
			// The index refers to the list after filtering and reduction, as returned by
			// GetPossibleModulNumbers.
			return mZuLassendeKombinationen[aKombIdx].Tupellist.ToList();
		}

		public List<ModulObj> GetPossibleModulNumbers(Int32 wrIndex)
		{
			List<ModulObj> list = new List<ModulObj>();

			// Walks backwards, so the first entry describes the last combination; each entry keeps
			// its real list index i.
			for (Int32 i = mZuLassendeKombinationen.Count - 1; i >= 0; i--)
			{
				list.Add(new ModulObj(mZuLassendeKombinationen[i].Sum, wrIndex, i));
			}

			return list;
		}

		public Int32 GetTupel(Int32 aKombIdx, List<MPPTracker> list)
		{
			list.AddRange(mZuLassendeKombinationen[aKombIdx].Tupellist.ToList());
			return mZuLassendeKombinationen[aKombIdx].Sum;
		}

		public List<Int32[]> MppListen()
		{
			List<Int32[]> list = new List<Int32[]>();

			foreach (IndexObj indexObj in mZuLassendeKombinationen)
			{
				Int32 zhalen = 0;

				for (Int32 i = 0; i < indexObj.Tupellist.Length; i++)
				{
					zhalen += indexObj.Tupellist[i].BezugsMPPs.Count;
				}

				// One extra slot at the end holds the combination's position in the admitted list.
				Int32[] mpps = new Int32[zhalen + 1];
				Int32 aktIDx = 0;

				foreach (MPPTracker mppObj in indexObj.Tupellist)
				{
					foreach (Int32 i in mppObj.BezugsMPPs)
					{
						mpps[aktIDx] = i;
						aktIDx++;
					}
				}

				mpps[mpps.Length - 1] = mZuLassendeKombinationen.IndexOf(indexObj);
				list.Add(mpps);
			}

			return list;
		}

		#endregion Public Methods

		#region Private Methods

		/// <summary>
		/// Decodes the number digit by digit and requires the chosen layouts to use exactly the
		/// area's module count. It stops early once the running total exceeds that count.
		/// </summary>
		private Boolean allgEKSKriterium(Int64 nummer)
		{
			Int64 aktRest = nummer;

			gesamtModulAnzahl = 0;
			for (Int32 i = 0; i < originalAnzahlMppBrutto; i++)
			{
				// Einträge abgrenzen
				Int32 aktEintrag = Convert.ToInt32(aktRest/faktor[i]);
				Int32 aktIndex = aktEintrag + indices[i];
				MPPTracker mppTup = MMppListe[aktIndex];

				// Gesamtmodulanzahl ausrechnen
				gesamtModulAnzahl += mppTup.AnzahlModule;
				if (gesamtModulAnzahl > originalAnzahlMppNetto)
				{
					return false;
				}

				// Reste bestimmen
				aktRest -= aktEintrag*faktor[i];

				TupelIndices[i] = aktIndex;
			}

			return gesamtModulAnzahl == originalAnzahlMppNetto;
		}

		/// <summary>
		/// Same decoding as allgEKSKriterium, but checks the module total against the power-derived
		/// maximum and minimum. It also caps the summed strings at the current-derived limit.
		/// </summary>
		private Boolean eksKriteriumEinzeln(Int64 nummer)
		{
			Int64 aktRest = nummer;

			gesamtModulAnzahl = 0;
			Int32 stringsZaehler = 0;
			for (Int32 i = 0; i < originalAnzahlMppBrutto; i++)
			{
				// Einträge abgrenzen
				Int32 aktEintrag = Convert.ToInt32(aktRest/faktor[i]);
				Int32 aktIndex = aktEintrag + indices[i];

				MPPTracker mppTup = MMppListe[aktIndex];

				// Gesamtmodulanzahl ausrechnen
				gesamtModulAnzahl += mppTup.AnzahlModule;
				if (gesamtModulAnzahl > mModulAnzahlMax)
				{
					return false;
				}

				// Stringzahl ausrechnen
				stringsZaehler += mppTup.Strings;
				if (stringsZaehler > alteStringzahl)
				{
					return false;
				}

				TupelIndices[i] = aktIndex;

				// Reste bestimmen
				aktRest -= aktEintrag*faktor[i];
			}

			// The minimum can only be checked after all MPPs are summed, because each addition
			// only raises the total.
			if (gesamtModulAnzahl < mModulAnzahlMin)
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Keeps one combination per total module count: the one with the smallest Diff, or the
		/// largest if the maximal-occupation setting is on.
		/// </summary>
		private void EksKriteriumGesamt()
		{
			if (mZuLassendeKombinationen.Count == 0)
			{
				return;
			}

			// Large lists are grouped in chunks of 50000, so a module total that occurs in several
			// chunks keeps one combination from each chunk.
			if (mZuLassendeKombinationen.Count > 50000)
			{
				List<IndexObj> list = new List<IndexObj>();

				for (Int32 i = 0; i < Math.Ceiling((mZuLassendeKombinationen.Count*1.0)/50000.0); i++)
				{
					List<IndexObj> temp = mZuLassendeKombinationen.GetRange(i*50000, Math.Min(50000, mZuLassendeKombinationen.Count - i*50000));
					List<IGrouping<Int32, IndexObj>> gruppe = temp.GroupBy(a => a.Sum).ToList();

					foreach (IGrouping<Int32, IndexObj> indexObjs in gruppe)
					{
						List<IndexObj> lzw = indexObjs.OrderBy(a => a.Diff).ToList();

						// Ist der Parameter besser als der vorhandene ersetzen
						Int32 indexErsetzen = mWr2Zul ? lzw.Count() - 1 : 0;

						list.Add(lzw.ElementAt(indexErsetzen));
					}

					temp.Clear();
					gruppe.Clear();
				}

				mZuLassendeKombinationen.Clear();
				mZuLassendeKombinationen.AddRange(list);

				return;
			}

			List<IGrouping<Int32, IndexObj>> kombinationenNachGesamtmodulanzahlgeteilt =
				mZuLassendeKombinationen.GroupBy(a => a.Sum).ToList();
			mZuLassendeKombinationen.Clear();
			foreach (IGrouping<Int32, IndexObj> indexObjs in kombinationenNachGesamtmodulanzahlgeteilt)
			{
				List<IndexObj> lzw = indexObjs.OrderBy(a => a.Diff).ToList();

				// Ist der Parameter besser als der vorhandene ersetzen
				Int32 indexErsetzen = mWr2Zul ? lzw.Count() - 1 : 0;

				mZuLassendeKombinationen.Add(lzw.ElementAt(indexErsetzen));
			}
		}

		private void GetAllCombinations()
		{
			// Some MPP has no candidate, so no combination exists.
			if (kombinationen == 0)
			{
				return;
			}

			ermittleFaktoren(originalAnzahlMppBrutto);

			// When powersIn returns true, only the numbers it collected are decoded; otherwise
			// every number from 0 to kombinationen - 1 is tried.
			if (powersIn())
			{
				if (ZulNurVielfacheEinerMpp)
				{
					foreach (Int32 possValue in powList)
					{
						ueberprüfeNurEingeschalteteMpp(possValue);
					}
				}
				else
				{
					// Reallocated here although ermittleFaktoren already created it with the same
					// length.
					TupelIndices = new Int32[originalAnzahlMppBrutto];
					foreach (Int32 possValue in powList)
					{
						doppelteTupelLoeschen(possValue);
					}
				}
			}
			else if (ZulNurVielfacheEinerMpp)
			{
				for (Int64 i = 0; i < kombinationen; i++)
				{
					ueberprüfeNurEingeschalteteMpp(i);
				}
			}
			else
			{
				TupelIndices = new Int32[originalAnzahlMppBrutto];
				for (Int64 i = 0; i < kombinationen; i++)
				{
					doppelteTupelLoeschen(i);
				}
			}
		}

		private void ueberprüfeNurEingeschalteteMpp(Int64 nummer)
		{
			if (!eksKriteriumEinzeln(nummer))
			{
				return;
			}

			gewWR = new IndexObj(originalAnzahlMppBrutto);

			// Fill receives the flat indices chosen by the criterion and the module total it left
			// in gesamtModulAnzahl.
			if (gewWR.Fill(TupelIndices.ToList(), MMppListe, indices, gesamtModulAnzahl))
			{
				mZuLassendeKombinationen.Add(gewWR);
			}
		}

		private void doppelteTupelLoeschen(Int64 nummer)
		{
			if (!allgEKSKriterium(nummer))
			{
				return;
			}

			gewWR = new IndexObj(originalAnzahlMppBrutto);

			if (gewWR.Fill(TupelIndices.ToList(), MMppListe, indices, gesamtModulAnzahl))
			{
				mZuLassendeKombinationen.Add(gewWR);
			}
		}

		/// <summary>
		/// For identical MPPs, keeps only numbers whose digits never decrease from the first MPP to
		/// the last. This skips reorderings of the same layouts. With two MPPs of 3 candidates
		/// each, 1 (digits 0,1) is kept and 3 (digits 1,0) is dropped.
		/// </summary>
		private Boolean powersIn()
		{
			if (!MppAreEqual)
			{
				return false;
			}
			else if (originalAnzahlMppBrutto == 1)
			{
				return false;
			}

			powList = new List<Int32>();

			for (Int32 t = 0; t < kombinationen; t++)
			{
				Int64 lzw = t;
				Int32 len = 0;
				Boolean isInPower = true;

				for (Int32 q = 0; q < originalAnzahlMppBrutto; q++)
				{
					Int32 c = Convert.ToInt32(lzw/faktor[q]);
					if (len > c)
					{
						isInPower = false;
						break;
					}
					len = c;

					lzw -= c*faktor[q];
				}

				if (isInPower)
				{
					powList.Add(t);
				}
			}

			return true;
		}

		private void ermittleFaktoren(int anzahl)
		{
			TupelIndices = new int[anzahl];

			faktor = new int[anzahl];

			Int32 tempfaktor = 1;

			for (Int32 i = 0; i < anzahl; i++)
			{
				// Fills from the last MPP backwards, so the last place value is 1 and each earlier
				// one multiplies in the following MPP's count.
				faktor[anzahl - 1 - i] = tempfaktor;
				tempfaktor *= (UsedMpP[anzahl - 1 - i].GetCount());
			}
		}

		#endregion Private Methods
	}
}
