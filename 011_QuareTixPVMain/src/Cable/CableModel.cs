using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Resources;
#if GROUNDED
using CableInterfaces;
using DictionaryMaster;
#endif
using QuareTix.PV.Main.Inverter;
#if GROUNDED
using QuareTix.Simulation.Grounded.Contracts;
#else
#endif

namespace QuareTix.PV.Main.Cable
{
	public class CableModel
	{
		#region Enums
		public enum DCVerknüpfungstypen
		{
			Unverknüpft = -1,
			GAK = 0,
			Tstecker = 1
		};
		#endregion

		#region fields
		public List<AKabel> Kabelliste;
		#endregion

		#region properties
		
		#region explicit properties
		public static double[] Kappa = { 1 / 0.0175, 34 };

		private Guid selectedWRID;
		public Guid SelectedWRID
		{
			get => selectedWRID;
			set => selectedWRID = value;
		}
		public bool GAKinAnlage => Kabelliste.Any(a => a.MppKabelListe.Any(m => m.VerknüpfungMitGAK));
		public bool LeitungsschutzschalterinAnlage => Kabelliste.Any(a => a.HasLeitungsschutzschalter);

		public Dictionary<int, string> NumberedListOfLSSchaltern
		{
			get
			{
				Dictionary<int, string> retDict = new Dictionary<int, string>();
				foreach (var kabel in Kabelliste)
				{
					if (!kabel.HasLeitungsschutzschalter)
						continue;
					if (!retDict.Values.Contains(kabel.Leitungsschutzschalter))
						retDict.Add(retDict.Count + 1, kabel.Leitungsschutzschalter);
				}

				return retDict;
			}
		}
		public Dictionary<int, string> NumberedListOfFISchaltern
		{
			get
			{
				Dictionary<int, string> retDict = new Dictionary<int, string>();
				foreach (var kabel in Kabelliste)
				{
					if (!kabel.HasFI)
						continue;
					if (!retDict.Values.Contains(kabel.FI))
						retDict.Add(retDict.Count + 1, kabel.FI);
				}

				return retDict;
			}
		}
		public bool FIinAnlage => Kabelliste.Any(a => a.HasFI);
		public bool TSteckerinAnlage => Kabelliste.Any(a => a.MppKabelListe.Any(m => m.VerknüpfungMitTStecker));
		#endregion explicit properties

		#region explicit getter
		public MppKabel MppKabelForID(MPPTracker anMPP)
		{
			return Kabelliste.SelectMany(kabel => kabel.MppKabelListe.Where(mppkabel => mppkabel.MppTracker.IsEqual(anMPP))).FirstOrDefault();
		}
		public AKabel KabelForID(Guid ID)
		{
			return Kabelliste.Where(kabel => kabel.Wechselrichter.WrGuid == ID).FirstOrDefault();
		}
		#endregion explicit getter

		#endregion properties

		#region explicit constructor
		public CableModel()
		{
			Kabelliste = new List<AKabel> {new AKabel()};
		}
		#endregion explicit constructor

		#region explicit methods

		//Initialisiert die Kabelliste so, dass sie für jeweils alle im Modulfeld vorhandenen Wechselrichter ein WR-GAK und für jeden WR die zugehörigen MPP-GAKs enthält
		public void Init()
		{
			var usedInvIds = ModelClass.Instance.InverterData.UsedInverterIDs;

			//erstmal nicht gebrauchte Kabel rauswerfen, die die Anlage nicht mehr enthält

			while (Kabelliste.Count > usedInvIds.Count)
			{
				for (var cableCount = Kabelliste.Count - 1; cableCount >= 0; cableCount--)
				{
					var inverter = Kabelliste[cableCount].Wechselrichter;
					var contains = ModelClass.Instance.InverterData.Verschaltungen.Any(localVerschaltung => localVerschaltung.Contains(inverter));
					if (!contains)
					{
						Kabelliste.Remove(Kabelliste[cableCount]);
					}
				}
			}
			//fehlende Kabel hinzufügen
			while (Kabelliste.Count < usedInvIds.Count)
			{
				Kabelliste.Add(new AKabel());
			}
			//Kabel den Wechselrichtern zuordnen
			var localCount = 0;
			foreach (var localVerschaltung in ModelClass.Instance.InverterData.Verschaltungen)
			{
				foreach (var localWrObj in localVerschaltung)
				{
					Kabelliste[localCount].Wechselrichter = localWrObj;
					Kabelliste[localCount].Verschaltung = localVerschaltung;
					Kabelliste[localCount].Init(); //initialisert bzw Aktualisiert jeweils WR-Kabel und dessen MPP-Kabel
					localCount++;
				}
			}
		}
		public static double GetResistance(double länge, double querschnitt, int materialIndex)
		{
			//länge in m; querschnitt in mm²
			return länge / (querschnitt * Kappa[materialIndex]);

		}
		public static double GetQuerschnitt(double länge, double strom, double spannung, int materialIndex)
		{
			//länge in m; querschnitt in mm²; strom in Ampere; spannung in Volt
			return länge * strom / (spannung * Kappa[materialIndex]);

		}
		public void ResetCableSizesToFitUnitSystem()
		{
			foreach (var anAkabel in Kabelliste)
			{
				anAkabel.ResetCableSizesToFitUnitSystem();
			}
		}
		#endregion explicit methods

	}
}
