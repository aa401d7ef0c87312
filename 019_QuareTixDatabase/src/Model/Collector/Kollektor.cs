/*
 * Holds the technical data of a solar collector on top of the shared Product data: areas,
 * dimensions, thermal coefficients and certification flags, most of them nullable so an unknown
 * value stays null rather than zero. CopyWithName lets the base class build the copy and then
 * clears two certification flags for user-defined copies. Equality and hashing extend the base
 * comparison with the collector fields. Gewicht and Drainback take part in neither, so collectors
 * that differ only there are equal.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Model.Common;
using NHibernate.Mapping.ByCode;

namespace QuareTix.Database.Model.Collector
{
	[Serializable]
	[ComVisible(true)]
	public class Kollektor : Product, IEquatable<Kollektor>
	{
		public virtual bool? SolarKeymark { get; set; } // nullable
		public virtual bool? TestReport { get; set; } 
		public virtual bool? SRCC { get; set; }

		public virtual double? Bruttoflaeche { get; set; }
		public virtual double? Bezugsflaeche { get; set; }
		public virtual Bezugsflaechenart Bezugsflaechenart { get; set; }

		public virtual double? Laenge { get; set; }
		public virtual double? Breite { get; set; }
		public virtual double? Hoehe { get; set; }
		public virtual double? Gewicht { get; set; }

		public virtual double? Kollektorvolumen { get; set; }
		public virtual double? SpezWaermekapazitaet { get; set; }
		public virtual double? Eta { get; set; }
		public virtual double? Verlustkoeff { get; set; }
		public virtual double? QuadVerlustkoeff { get; set; }

		public virtual bool? Drainback { get; set; }
		public virtual String Rahmenfarbe { get; set; }


		//Helpers
		public virtual String ReferenceAreaName
		{
			// Bezugsflaechenart must be set; when it is null this getter throws
			// NullReferenceException.
			get { return Bezugsflaechenart.Name; }
		}

		/// <summary>
		/// This property is left out of XML serialization, and this class always reports
		/// NotDefinied.
		/// </summary>
		[XmlIgnore]
		public virtual KollektorTyp KollektorTyp
		{
			get { return KollektorTyp.NotDefinied; }
		}


		public override Product CopyWithName(string nameOfCopy, bool userdefined)
		{
			// The cast assumes the base copy is a Kollektor instance; if the base returns any
			// other Product type, it throws InvalidCastException.
			var copy = (Kollektor) base.CopyWithName(nameOfCopy, userdefined);
			// For a user-defined copy, SolarKeymark and TestReport become false rather than null,
			// so the copy shows a known value but claims neither certification.
			if (userdefined)
			{
				copy.SolarKeymark = false;
				copy.TestReport = false;
			}
			return copy;
		}

		#region Equals

		/// <summary>
		/// Compares the base Product state first, then each collector field. Nullable fields match
		/// when both are null or both hold equal values, and Bezugsflaechenart and Rahmenfarbe go
		/// through static Equals, so nulls on either side are handled.
		/// </summary>
		public bool Equals(Kollektor other)
		{
			if (ReferenceEquals(null, other))
				return false;
			if (ReferenceEquals(this, other))
				return true;
			return base.Equals(other) &&
				other.Bezugsflaeche.Equals(Bezugsflaeche) &&
				Equals(other.Bezugsflaechenart, Bezugsflaechenart) &&
				other.Breite.Equals(Breite) &&
				other.Bruttoflaeche.Equals(Bruttoflaeche) &&
				other.Eta.Equals(Eta) &&
				other.Hoehe.Equals(Hoehe) &&
				other.Verlustkoeff.Equals(Verlustkoeff) &&
				other.QuadVerlustkoeff.Equals(QuadVerlustkoeff) &&
				other.Kollektorvolumen.Equals(Kollektorvolumen) &&
				other.Laenge.Equals(Laenge) &&
				Equals(other.Rahmenfarbe, Rahmenfarbe) &&
				other.SolarKeymark.Equals(SolarKeymark) &&
				other.SpezWaermekapazitaet.Equals(SpezWaermekapazitaet) &&
				other.SRCC.Equals(SRCC) &&
				other.TestReport.Equals(TestReport);
		}
	

		public override bool Equals(object obj)
		{
			if (ReferenceEquals(null, obj))
				return false;
			if (ReferenceEquals(this, obj))
				return true;
			// Unlike the exact-type check in the boiler lookup types, `as` also accepts subclasses
			// of Kollektor. Any other type becomes null, which Equals(Kollektor) answers with
			// false.
			return Equals(obj as Kollektor);
		}

		public override int GetHashCode()
		{
			// Starts from the Product hash and folds in the same fields Equals compares. A missing
			// nullable value or null reference contributes 0; for example, with base hash h and
			// Bezugsflaeche null, the first step yields h*397 ^ 0 = h*397.
			int hashCode = base.GetHashCode();
			hashCode = (hashCode*397) ^ (Bezugsflaeche.HasValue ? Bezugsflaeche.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Bezugsflaechenart != null ? Bezugsflaechenart.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Breite.HasValue ? Breite.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Bruttoflaeche.HasValue ? Bruttoflaeche.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Eta.HasValue ? Eta.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Hoehe.HasValue ? Hoehe.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Verlustkoeff.HasValue ? Verlustkoeff.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (QuadVerlustkoeff.HasValue ? QuadVerlustkoeff.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Kollektorvolumen.HasValue ? Kollektorvolumen.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Laenge.HasValue ? Laenge.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (Rahmenfarbe != null ? Rahmenfarbe.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (SolarKeymark.HasValue ? SolarKeymark.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (SpezWaermekapazitaet.HasValue ? SpezWaermekapazitaet.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (SRCC.HasValue ? SRCC.Value.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ (TestReport.HasValue ? TestReport.Value.GetHashCode() : 0);
			return hashCode;
		}
		#endregion 
	}
}
