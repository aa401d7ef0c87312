/*
 * Derives power and current bounds for a backup generator from the consumer's maximum power and
 * the generator's continuous current. It also builds a product filter that, when active, passes
 * only those generator products whose phase count and rated voltage fit the AC grid held in
 * ModelClass.Instance. GetFilter returns a closure that lets non-generator products through and
 * sends each generator product through checkGeneratorAPS.
 */
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Netz;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.BackUpGenerator
{
	public class ZusatzgeneratorController : IZusatzgeneratorController
	{
		public ZusatzgeneratorController(ZusatzgeneratorModel zusatzgenerator, VerbrauchModel verbrauch)
		{
			_zusatzgenerator = zusatzgenerator;
			_Verbrauch = verbrauch;
		}

		readonly VerbrauchModel _Verbrauch;
		readonly ZusatzgeneratorModel _zusatzgenerator;

		/// <summary>
		/// The recommended band is 0.8 to 1.2 times the maximum consumption power, so 10 kW gives
		/// MinEmpLeistung 8 and MaxEmpLeistung 12.
		/// </summary>
		public double MaxEmpLeistung
		{
			get
			{
				return 1.2 * _Verbrauch.VerbrauchsleistungMaxkW;
			}
		}

		/// <summary>
		/// The hard bounds are 0.4 to 4 times the maximum consumption power, so 10 kW gives 4 to
		/// 40.
		/// </summary>
		public double MaxLeistung
		{
			get
			{
				return 4 * _Verbrauch.VerbrauchsleistungMaxkW;
			}
		}

		public double MaxStrom
		{
			get
			{
				return 1 * _zusatzgenerator.Dauerstrom;
			}
		}

		public double MinEmpLeistung
		{
			get
			{
				return 0.8 * _Verbrauch.VerbrauchsleistungMaxkW;
			}
		}

		public double MinLeistung
		{
			get
			{
				return 0.4 * _Verbrauch.VerbrauchsleistungMaxkW;
			}
		}

		/// <summary>
		/// The current range runs from 80 % to 100 % of Dauerstrom, so 50 A gives MinStrom 40 and
		/// MaxStrom 50.
		/// </summary>
		public double MinStrom
		{
			get
			{
				return 0.8 * _zusatzgenerator.Dauerstrom;
			}
		}


		/// <summary>
		/// The returned delegate captures isActive, so one filter instance keeps its mode for as
		/// long as it is used.
		/// </summary>
		public Func<IProduct, bool> GetFilter(bool isActive)
		{
			bool filterAktiv(IProduct p)
			{
				if (!isActive)
				{
					return true;
				}
				// Only generator products are checked, and every other product type passes
				// unchanged.
				if((p is Products_Generator) == false)
				{
					return true;
				}

				var product = p as Products_Generator;
				return checkGeneratorAPS(product);
			}

			return filterAktiv;
		}




		[SuppressMessage("Style Cop.Naming", "SA1305:FieldNamesMustNotUseHungarianNotation", Justification = "Alt")]
		[SuppressMessage("Style Cop.Maintainability", "SA1509:OpeningBracesMustNotBePrecededByBlankLine", Justification = "Alt")]
		[MethodImpl(MethodImplOptions.NoInlining)]
		bool checkGeneratorAPS(Products_Generator generator)
		{
			// The grid is read from the singleton on each call, so the filter uses the grid state
			// at the time it evaluates, not at the time GetFilter ran.
			ACNetzModel acNetz = ModelClass.Instance.ACNetz;
			bool retVal = false;

			// Phase mismatches are rejected first: a three-phase grid needs 3 phases, a
			// single-phase grid rejects more than 1, and a two-phase grid rejects 3.
			if ((generator.NumberOfPhases != 3) && (acNetz.IsDreiPhasig == true))
			{
				retVal = false;
			}
			else if ((generator.NumberOfPhases > 1) && (acNetz.IsEinPhasig == true))
			{
				retVal = false;
			}
			else if ((generator.NumberOfPhases == 3) && (acNetz.IsZweiPhasig == true))
			{
				retVal = false;
			}
			else if (acNetz.IsZweiPhasig == true)
			{
				// On a two-phase grid at NetzSpannung 230, a 2-phase generator must be rated at
				// 460, while a 1-phase generator passes at either 230 or 460.
				if ((generator.NumberOfPhases == 2) && (generator.AC_RatedVoltage != acNetz.NetzSpannung.Value * 2))
				{
					retVal = false;
				}
				else if ((generator.AC_RatedVoltage == acNetz.NetzSpannung.Value) || (generator.AC_RatedVoltage == acNetz.NetzSpannung.Value * 2))
				{
					retVal = true;
				}
				else
				{
					retVal = false;
				}
			}
			else
			{
				// Every other case needs the rated voltage to equal NetzSpannung exactly, because
				// the comparison is exact double equality.
				if (generator.AC_RatedVoltage == acNetz.NetzSpannung.Value)
				{
					retVal = true;
				}
				else
				{
					retVal = false;
				}
			}

			return retVal;
		}
	}
}
