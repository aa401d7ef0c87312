/*
 * Holds consumption series as lists of doubles, 8760 entries by default, and combines them per
 * load-shedding group. Verbrauchsliste derives annual, daily and monthly figures from its entries,
 * treating each entry as a mean value over its step within an 8760-hour year. Its + operator adds
 * two series after stretching the shorter one to the length of the longer one. VerbrauchGruppe
 * sums its three sources with that operator and caches the result in LastSummeW until one of the
 * sources is reassigned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;

namespace QuareTix.PV.Main.Consumption
{
	/// <summary>
	/// Groups three consumption sources under one load-shedding type, which is fixed at
	/// construction because its setter is private.
	/// </summary>
	public class VerbrauchGruppe
	{
		private Verbrauchsliste _einzelverbraucher;
		
		private Verbrauchsliste _lastprofil;

		private Consumption2Calc _importedLastprofil;

		/// <summary>
		/// Set by the three source setters and cleared when LastSummeW rebuilds the sum; editing
		/// the entries of a source list in place does not set it.
		/// </summary>
		private bool _hasChanged;

		/// <summary>
		/// Summierte Verbrauchsliste der Grupe. 
		/// Hintergrund: es muss abgefragt werden können, ob eine Verbrauchsgruppe vorhanden ist 
		/// Deshalb wenn es nicht zutrifft alles auf 0 gesetzt.
		/// </summary>
		private Verbrauchsliste _lastW;
		/// <summary>
		/// Set to true each time LastSummeW rebuilds the sum and never reset in this class.
		/// </summary>
		public bool SumHasChanged;
        
	    private VerbrauchModel.LastabwurfTypen _lastabwurfTyp;

		private Prio _prio;

		public bool IsKeinLastabwurf { get { return LastabwurfTyp == VerbrauchModel.LastabwurfTypen.KeinLastabwurf; } }

	    public bool IsLastabwurf1 { get { return LastabwurfTyp == VerbrauchModel.LastabwurfTypen.Lastabwurf1; } }

        public bool IsLastabwurf2 { get { return LastabwurfTyp == VerbrauchModel.LastabwurfTypen.Lastabwurf2; } }

		public VerbrauchGruppe(VerbrauchModel.LastabwurfTypen abwurfTyp)
		{
            // The sources are assigned through their setters, which sets HasChanged, so the first
            // read of LastSummeW computes a sum instead of returning the still unset _lastW.
            Prio = new Prio();
			Einzelverbraucher = new Verbrauchsliste(true);
			Lastprofil = new Verbrauchsliste(true);
			ImportedLastprofil = new Consumption2Calc();
            
		    LastabwurfTyp = abwurfTyp;
		}

		#region Properties


	    public VerbrauchModel.LastabwurfTypen LastabwurfTyp
	    {
	        get { return _lastabwurfTyp; }
	        private set { _lastabwurfTyp = value; }
	    }

	    public Verbrauchsliste Einzelverbraucher
		{
			get { return _einzelverbraucher; }
			set
			{
				_einzelverbraucher = value;
				_hasChanged = true;
			}
		}

		public Verbrauchsliste Lastprofil
		{
			get { return _lastprofil; }
			set
			{
				_lastprofil = value;
				_hasChanged = true;
			}
		}

		public Consumption2Calc ImportedLastprofil
		{
			get { return _importedLastprofil; }
			set
			{ 
				_importedLastprofil = value;
				_hasChanged = true;
			}
		}

		public Prio Prio
		{
			get { return _prio; }
			set { _prio= value; }
		}

		public bool HasChanged
		{
			get { return _hasChanged; }
			set { _hasChanged = value; }
		}
		
		public Verbrauchsliste LastSummeW
		{
			get
			{
				// The cached list is returned unchanged unless a source was reassigned since the
				// last rebuild.
				if (HasChanged)
				{
					// Adds left to right with the stretching + operator, so the result has the
					// length of the longest series; an empty operand may be filled with zeros in
					// place by that operator.
					_lastW = Einzelverbraucher + Lastprofil + ImportedLastprofil.Values;
					SumHasChanged = true;
					HasChanged = false;
				}
				return _lastW;
			}
		}
		#endregion

	}

	public class Verbrauchsliste : List<double>
	{
	    private int _noOfValues;
		
		public int NoOfValues
		{
			get { return _noOfValues; }
			private set { _noOfValues = value; }
		}

        private bool _isLeapYear;

        public bool IsLeapYear
        {
            get { return _isLeapYear; }
            set { _isLeapYear = value; }
        }
		
		public Verbrauchsliste(bool withInitialization) : this(withInitialization, 8760) { }

		/// <summary>
		/// base(noOfValues) only reserves capacity, so the list holds entries only when
		/// withInitialization is true; NoOfValues keeps the requested length either way.
		/// </summary>
		public Verbrauchsliste(bool withInitialization, int noOfValues) : base(noOfValues)
		{
			NoOfValues = noOfValues;
			if (withInitialization)
			{
				InitializeValuesWithNull(0, NoOfValues);
			}
		}

        /// <summary>
        /// Appends zeros rather than overwriting, so a non-empty list gets longer.
        /// </summary>
        private void InitializeValuesWithNull(int initializeValue, int noOfValues)
        {
            for (int i = 0; i < noOfValues; i++)
            {
                Add(initializeValue);
            }
        }

		public double JahreswertkWhNotRounded
		{
			get
			{
			    // Takes the mean entry, divides it by 1000 and scales it to 8760 hours, whatever
			    // the step count; e.g. 8760 entries of 1000 give 8760000/(1000*8760)*8760 = 8760.
			    // An empty list gives 0.
			    return (Count == 0 ? 0 : this.Sum() / (1000 * Count)) * 8760;
			}
		}

        public double JahreswertkWh
        {
            get { return AlsavexExtensionMethods.Round(JahreswertkWhNotRounded, 0); }
        }

        public double TagesDurchschnitt
		{
            get
            {
                // Divides the already rounded annual value; e.g. 3650 kWh gives 10 in both normal
                // and leap years.
                float noOfDays = IsLeapYear ? 366 : 365;
        	    return AlsavexExtensionMethods.Round(JahreswertkWh / noOfDays, 0);
            }
		}

        /// <summary>
        /// Liefert true, wenn der Jahreswert größer als 0 ist, andernfalls false.
        /// </summary>
        public bool Vorhanden
        {
            get
            {
                return JahreswertkWhNotRounded > 0;
            }
        }

        public string JahreswertGui
        {
		get { return string.Format("{0:N0} kWh", JahreswertkWh); }
		}

		public int MonatMitMaximalerLeistung
		{
			get
			{
				var monatsWerte = Monate;
				// Zero-based month index; on ties the first month is returned.
				return monatsWerte.IndexOf(monatsWerte.Max());
			}
		}

		/// <summary>
		/// Returns the longest run of consecutive entries that equal tmp once rounded to one
		/// decimal; e.g. 0,0,5,0,0,0 with tmp 0 gives 3.
		/// </summary>
		public int LaengstesIntervallInFolge(double tmp)
		{
			var laengstesIntervall = 0;
			var laengsteIntervallFolge = 0;

			for(int i = 0; i < Count; i++)
			{
				if (AlsavexExtensionMethods.Round(this[i], 1) == tmp)
				{
					laengstesIntervall = laengstesIntervall + 1;
				}
				else
				{
					laengsteIntervallFolge = Math.Max(laengsteIntervallFolge, laengstesIntervall);
					laengstesIntervall = 0;
				}
			}
			return Math.Max(laengsteIntervallFolge, laengstesIntervall);
		}

		/// <summary>
		/// Schlechtesterst Monat in Bezug auf Stromverbrauch / Stromverbrauch.
		/// </summary>
		/// <param name="monatsErtrag">The monats ertrag.</param>
		/// <returns></returns>
		public int SchlechtesterMonat(Verbrauchsliste monatsErtrag)
		{
			// Returns the index with the highest ratio of this entry to the matching monatsErtrag
			// entry, or 0 if no ratio is above zero.
			var QVerErtrMax = 0.0;
			var QVerErtrMaxNummer = 0;

			for (var i = 0; i < Count; i++)
			{
				var tmpVerErtr = this[i] / monatsErtrag[i];
				if (tmpVerErtr > QVerErtrMax)
				{
					  QVerErtrMax = tmpVerErtr;
					  QVerErtrMaxNummer = i;
				}					
			}
			return QVerErtrMaxNummer;
		}

		//Monats Summen von Stunden Angabe
		public Verbrauchsliste Monate
		{
			get
			{
				// With 8760 entries this is 1, so stunden equals the index; with 35040 entries it
				// is 4 and January closes at index 2976.
				double stepsPerHour = NoOfValues/8760;
				double monatswert = 0;
				var monType = new Verbrauchsliste(false);
				var ReglerMonatsgrenzen = ReglerKonvertMonateInStunden();

				for (var i = 0; i < Count; i++)
				{
					var stunden = i/stepsPerHour;
					// At a month boundary the sum so far is pushed before the current entry is
					// added, so the entry at the boundary starts the next month.
					if (ReglerMonatsgrenzen.IndexOf(stunden) > -1)
					{
						monType.Add(monatswert);
						monatswert = 0;
					}
					monatswert = monatswert + this[i];
				}
				return monType;
			}
		}

        /// <summary>
        /// Each entry is weighted by its step length in hours (8760/Count) and the monthly sums are
        /// scaled by 0.001; with 35040 entries each entry counts 0.25 hours.
        /// </summary>
        public List<double> MonateInkWh
        {
            get 
            { 
                List<double> monType = new List<double>(12);
				NoOfValues = Count;
                double stepsPerHour = 8760.0 / Count;
                double monatswert = 0;
                List<double> ReglerMonatsgrenzen = ReglerKonvertMonateInStunden();

                for (var i = 0; i < Count; i++)
                {
                    double stunden = i * stepsPerHour;
                    if (ReglerMonatsgrenzen.IndexOf(stunden) > -1)
                    {
                        monType.Add(monatswert);
                        monatswert = 0;
                    }
                    monatswert = monatswert + this[i] * stepsPerHour;
                }
				Verbrauchsliste monatsListekWh = new Verbrauchsliste(false);
				monType.ForEach(m => monatsListekWh.Add(m * 0.001));
				return monatsListekWh;
            }
        }

		/// <summary>
		/// Cumulative hours at the end of each month of a non-leap year: 744, 1416, up to 8760.
		/// </summary>
		private static List<double> ReglerKonvertMonateInStunden()
		{
			var tmp = 0;
			var ReglerMonatsgrenzen = new List<double>();
			for (var i = 1; i <= 12; i++)
			{
				tmp = tmp + DateTime.DaysInMonth(2009, i) * 24;
				ReglerMonatsgrenzen.Add(tmp);
			}
			// The loops reach at most index Count-1, so the last boundary is lowered to 8759; with
			// 8760 entries, December is then pushed at index 8759.
			ReglerMonatsgrenzen[ReglerMonatsgrenzen.Count - 1] = ReglerMonatsgrenzen[ReglerMonatsgrenzen.Count - 1] - 1;
			return ReglerMonatsgrenzen;
		}
		
		public double TagesDurchschnittFuerMonat(int monatsIdx)
		{
            // 2008 is used only for its 29-day February.
            var year = 2009;
            if (IsLeapYear)
            {
                year = 2008;
            }
			var days = DateTime.DaysInMonth(year, monatsIdx + 1);
			// Divides the raw Monate sum, not a kWh value.
			return Monate[monatsIdx] / days;
		}

		public void Normalize(double annualValue)
		{
			if (annualValue.Equals(0) || annualValue < 0) return;
            // Scales every entry so that JahreswertkWhNotRounded becomes annualValue; e.g. going
            // from 4000 to 5000 uses the factor 1.25. Zero or negative targets are ignored above.
            var normalizeFactor = annualValue / JahreswertkWhNotRounded;
		    for (var index = 0; index < Count; index++)
		    {
                this[index] = this[index] * normalizeFactor;
		    }
		}

		public Verbrauchsliste Copy()
		{
            // The copy keeps the value count and the leap-year flag, which the monthly sums and
            // daily averages read.
            var newVerbrauchsliste = new Verbrauchsliste(false, Count) { IsLeapYear = IsLeapYear };
            newVerbrauchsliste.AddRange(this);
            return newVerbrauchsliste;
		}

		public static Verbrauchsliste operator +(Verbrauchsliste first, Verbrauchsliste second)
		{
            // With one operand empty, a copy of the other is returned; if both are empty, the
            // caller's second list is first filled in place with 8760 zeros.
            if(first.Count == 0)
		 	{
                if(second.Count == 0)
                {
					second.InitializeValuesWithNull(0, 8760);
                }
				return second.Copy();
		 	}
             
			if(second.Count == 0)
		 	{
                if(first.Count == 0)
                {
					first.InitializeValuesWithNull(0, 8760);
                }
		 		return first.Copy();
		 	}

			var max = Math.Max(first.Count, second.Count);
			// Min and Max return null on equal counts, which selects the plain element-wise
			// branch.
			var min = Min(first, second);
			var max2 = Max(first, second);
			var ret = new Verbrauchsliste(true, max);
			
			//wenn die zwei gleich gross sind ist es kein Thema
			if (min != null)
			{
				var minCnt = min.Count;
				var minNew = new Verbrauchsliste(true, max);

				var diff = 0;
				// DivRem returns the quotient, used as the repeat count; e.g. 35040 and 8760 give
				// 4, so min[0] fills indices 0 to 3.
				var rest = Math.DivRem(max, minCnt, out diff);
				var delta = rest;
				var val = min[0] / delta;

				for (var i = 0; i < max; i++)
				{
					// The loop stops once the shorter list is used up; e.g. 8784 and 8760 give a
					// repeat count of 1, and the last 24 entries stay 0.
					if ((i / delta) >= minCnt)
						break;
					
					// Entries are repeated, not divided, so each step keeps the shorter series'
					// value.
					if (i % delta == 0)
					{ 
					  val = min[i / delta];
					}
					minNew[i] = val;
				}
				min = minNew;
			}
			else
			{
				min = first;
				max2 = second;
			}

			for (var i = 0; i < max; i++)
			{
				ret[i] = min[i] + max2[i];
			}
			return ret;
		}

		/// <summary>
		/// Returns the shorter list, or null when the counts are equal.
		/// </summary>
		public static Verbrauchsliste Min(Verbrauchsliste first, Verbrauchsliste secound)
		{
			Verbrauchsliste min = null;
			if (first.Count < secound.Count)
			{
				min = first;
			}
			if (first.Count > secound.Count)
			{
				min = secound;
			}
			return min;
		}

		/// <summary>
		/// Returns the longer list, or null when the counts are equal.
		/// </summary>
		public static Verbrauchsliste Max(Verbrauchsliste first, Verbrauchsliste secound)
		{
			var min = Min(first, secound);
			if (min == null)
				return null;
			return min == first ? secound : first;
		}
	}
}
