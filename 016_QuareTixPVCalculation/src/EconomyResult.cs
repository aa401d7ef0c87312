/*
 * Holds the result values of an economic calculation as public fields; the constructor creates the
 * float list empty, so it starts non-null.
 */
using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
	public class EconomyResult
	{
		public float Amortisationszeit;

		public float Kapitalwert;

		public float Mindestlaufzeit;

		public float Rendite;

		public float Stromgestehungskosten;

		public List<float> Zahlungsfolgen;

		public EconomyResult()
		{
			Zahlungsfolgen = new List<float>();
		}
	}
}
