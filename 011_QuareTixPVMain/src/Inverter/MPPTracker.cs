/*
 * Describes one MPP tracker of an inverter as a count of strings times modules per string, with a
 * list of reference MPP numbers. NewWert and SetMPP change the two counts after checking them, and
 * the module count is their product. GetDescription, GetHint, GetMPPText and WriteMPPs turn that
 * state into localized text. A tracker with zero modules counts as free and gets special wording.
 */
namespace QuareTix.PV.Main.Inverter
{
	using System;
	using System.Linq;
	using QuareTix.Common;
	using QuareTix.PV.Main.Properties;

	public class MPPTracker
	{
		public MPPTracker(int numberStrings, int numberInSerie, Guid moduleAreaID, Guid aWRID)
		{
			this.Strings = numberStrings;
			this.NumberInSeries = numberInSerie;
			this.ModuleAreaID = moduleAreaID;
			this.WRID = aWRID;
			// Each instance gets a fresh id, and IsEqual does not compare it.
			this.MppTrackerId = Guid.NewGuid();
			this.BezugsMPPs = new Gruppe();
		}

		public Guid MppTrackerId { get; set; }

		public Gruppe BezugsMPPs { get; set; }

        /// <summary>
        ///Gets  the BezugsText
        /// </summary>
		public string BezugsText
		{
			// Each entry is shown one higher and joined with slashes, so entries 0 and 2 give
			// "1/3", and an empty list gives an empty string.
			get
			{
				string text = string.Empty;
				for (int i = 0; i < this.BezugsMPPs.Count; i++)
				{
					text += this.BezugsMPPs[i] + 1;
					if (i != this.BezugsMPPs.Count - 1)
					{
						text += "/";
					}
				}

				return text;
			}
		}

		/// <summary>
		/// Rejects the value if conversion throws, if it is negative, or if it is above 100000 for
		/// strings or above 1000 for modules per string. Zero passes only when freeMppAllow is
		/// true. On success only the chosen count is stored.
		/// </summary>
		public bool NewWert(bool isStrang, object value, bool freeMppAllow)
		{
			int intValue;
			try
			{
				intValue = Convert.ToInt32(value);
				if (intValue < 0)
				{
					return false;
				}

				if (isStrang)
				{
					if (intValue > 100000)
					{
						return false;
					}
				}
				else
				{
					if (intValue > 1000)
					{
						return false;
					}
				}
			}
			catch
			{
				return false;
			}

			if (intValue == 0 && !freeMppAllow)
			{
				return false;
			}

			if (isStrang)
			{
				Strings = intValue;
			}
			else
			{
				NumberInSeries = intValue;
			}

			return true;
		}

		public bool IsFree
		{
			get
			{
				// True when either count is zero, since the module count is their product.
				return this.AnzahlModule == 0;
			}
		}

		public Guid ModuleAreaID { get; set; }

		public int MeteoID { get; set; }

		public int NumberInSeries { get; set; }

		public int Strings { get; set; }

		public Guid WRID { get; set; }

		public string GetDescription()
		{
			string text = this.Strings + "x" + this.NumberInSeries;
			if (IsFree)
			{
				text = Resources.RS_Frei;
			}

			return text;
		}

		public string GetHint()
		{
			string text = string.Format("{0} {1}", this.AnzahlModule, Resources.RS_Module);
			string text2 = string.Format(
				"{0}",
				this.Strings == 1 ? Resources.RS_String : Resources.RS_Strings);
			string text3 = string.Format("{0} {1} {2} {3} {4}", text, this.Strings, text2, this.NumberInSeries, Resources.RS_ModuleInReihe);
			if (IsFree)
			{
				text3 = Resources.RS_NichtBelegt;
			}

			return text3;
		}

		public string GetMPPText()
		{
			return string.Format("{0}: {1}", this.MPPBezeichner, this.GetDescription());
		}

		public string MPPBezeichner
		{
			get
			{
				return string.Format(
					"{0}{1}",
					Resources.RS_MPP,
					this.BezugsText);
			}
		}

		public int AnzahlModule
		{
			get
			{
				return this.Strings * this.NumberInSeries;
			}
		}

		public bool IsEqual(MPPTracker anMPP)
		{
			// BezugsText stands in for comparing the reference list, and MppTrackerId is not
			// compared.
			return this.NumberInSeries == anMPP.NumberInSeries &&
				this.Strings == anMPP.Strings &&
				this.BezugsText == anMPP.BezugsText &&
				this.WRID == anMPP.WRID &&
				this.ModuleAreaID == anMPP.ModuleAreaID;
		}

		public void SetBezugsMPP(int id, int idx)
		{
			// An index at or past the end appends instead of placing at idx, so with one entry,
			// idx 5 lands at position 1.
			if (this.BezugsMPPs.Count <= idx)
			{
				this.BezugsMPPs.Add(id);
			}
			else
			{
				this.BezugsMPPs[idx] = id;
			}
		}

		public bool SetMPP(string text, bool freeMPPAllowed)
		{
			// Reads back text such as WriteMPPs output, for example "2 <Strings> 10
			// <ModuleInReihe>". The first nonzero number becomes the string count and the next
			// becomes the series count. Parts whose ToInt throws are skipped.
			string[] parts = text.Split(new[] { ' ' });
			int newStrings = 0;
			int newInSeries = 0;
			bool hasChanged = false;

			foreach (string part in parts)
			{
				try
				{
					int number = part.ToInt();
					if (newStrings == 0)
					{
						newStrings = number;
					}
					else
					{
						if (newInSeries == 0)
						{
							newInSeries = number;
						}

						// Only a second number sets hasChanged. Later numbers keep it true without
						// replacing newInSeries.
						hasChanged = true;
					}
				}
				catch
				{
				}
			}

			// The not-assigned text clears both counts when free trackers are allowed.
			if (text == Resources.RS_NichtBelegt && freeMPPAllowed)
			{
				newStrings = 0;
				newInSeries = 0;
				hasChanged = true;
			}

			if (hasChanged)
			{
				// Returns false when the parsed values equal the current ones, so callers see no
				// change.
				if (this.Strings == newStrings && this.NumberInSeries == newInSeries)
				{
					return false;
				}

				this.Strings = newStrings;
				this.NumberInSeries = newInSeries;
			}

			return hasChanged;
		}

		public string WriteMPPs()
		{
			string complete;
			// Only a zero string count gives the not-assigned text here, unlike IsFree.
			if (this.Strings == 0)
			{
				complete = Resources.RS_NichtBelegt;
			}
			else
			{
				complete = string.Format(
					"{0} {1} {2} {3}",
					this.Strings,
					this.Strings == 1 ? Resources.RS_String : Resources.RS_Strings,
					this.NumberInSeries,
					Resources.RS_ModuleInReihe);
			}

			return complete;
		}
	}
}
