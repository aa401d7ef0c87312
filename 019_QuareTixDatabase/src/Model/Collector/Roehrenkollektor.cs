/*
 * Holds the values of one Kollektor subtype: AnzahlRoehren, DickeDaemmung, AbdeckungGlasart,
 * Stillstandstemperatur, IamDiffus, and two series of nineteen values each, Iaml0 to Iaml18 and
 * Iamq0 to Iamq18. Each property is a virtual pass-through to a private field with no checks.
 * Equality requires base.Equals, then compares inherited Gewicht and every one of these
 * properties. GetHashCode folds the same set into the base hash, so the two methods must change
 * together. KollektorTyp and TSolCreatorClassID return fixed values and are left out of XML.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.Model.Collector
{
	[Serializable]
	[ComVisible(true)]
	public class Roehrenkollektor : Kollektor, IEquatable<Roehrenkollektor>
	{
		/// <summary>
		/// Each backing field holds null, or its type's default for AbdeckungGlasart, until a
		/// setter assigns it; the constructor sets none of them.
		/// </summary>
		private int? _anzahlRoehren;

		private double? _dickeDaemmung;

		private AbdeckungGlasart _abdeckungGlasart;

		private double? _stillstandstemperatur;

		private double? _iamDiffus;

		/// <summary>
		/// Iaml0 to Iaml18 form one series of nineteen optional values, indexed 0 to 18.
		/// </summary>
		private double? _iaml0;

		private double? _iaml1;

		private double? _iaml2;

		private double? _iaml3;

		private double? _iaml4;

		private double? _iaml5;

		private double? _iaml6;

		private double? _iaml7;

		private double? _iaml8;

		private double? _iaml9;

		private double? _iaml10;

		private double? _iaml11;

		private double? _iaml12;

		private double? _iaml13;

		private double? _iaml14;

		private double? _iaml15;

		private double? _iaml16;

		private double? _iaml17;

		private double? _iaml18;

		/// <summary>
		/// The Iamq series mirrors the Iaml series: the same nineteen indices, 0 to 18, each paired
		/// by name with the Iaml field of the same number.
		/// </summary>
		private double? _iamq0;

		private double? _iamq1;

		private double? _iamq2;

		private double? _iamq3;

		private double? _iamq4;

		private double? _iamq5;

		private double? _iamq6;

		private double? _iamq7;

		private double? _iamq8;

		private double? _iamq9;

		private double? _iamq10;

		private double? _iamq11;

		private double? _iamq12;

		private double? _iamq13;

		private double? _iamq14;

		private double? _iamq15;

		private double? _iamq16;

		private double? _iamq17;

		private double? _iamq18;

		/// <summary>
		/// Every property only reads or writes its field, so null, negative or out-of-range values
		/// are stored exactly as given; no limits are checked here.
		/// </summary>
		public virtual int? AnzahlRoehren
		{
			get
			{
				return this._anzahlRoehren;
			}
			set
			{
				this._anzahlRoehren = value;
			}
		}

		public virtual double? DickeDaemmung
		{
			get
			{
				return this._dickeDaemmung;
			}
			set
			{
				this._dickeDaemmung = value;
			}
		}

		/// <summary>
		/// AbdeckungGlasart is compared with object.Equals and tested against null in GetHashCode,
		/// so either side of a comparison may be null without an exception.
		/// </summary>
		public virtual AbdeckungGlasart AbdeckungGlasart
		{
			get
			{
				return this._abdeckungGlasart;
			}
			set
			{
				this._abdeckungGlasart = value;
			}
		}

		public virtual double? Stillstandstemperatur
		{
			get
			{
				return this._stillstandstemperatur;
			}
			set
			{
				this._stillstandstemperatur = value;
			}
		}

		public virtual double? IamDiffus
		{
			get
			{
				return this._iamDiffus;
			}
			set
			{
				this._iamDiffus = value;
			}
		}

		/// <summary>
		/// The properties are declared in index order 0 to 18, but Equals and GetHashCode visit
		/// them as 0, 1, 10 to 18, then 2 to 9. That order affects the hash value but not which
		/// objects compare equal.
		/// </summary>
		public virtual double? Iaml0
		{
			get
			{
				return this._iaml0;
			}
			set
			{
				this._iaml0 = value;
			}
		}

		public virtual double? Iaml1
		{
			get
			{
				return this._iaml1;
			}
			set
			{
				this._iaml1 = value;
			}
		}

		public virtual double? Iaml2
		{
			get
			{
				return this._iaml2;
			}
			set
			{
				this._iaml2 = value;
			}
		}

		public virtual double? Iaml3
		{
			get
			{
				return this._iaml3;
			}
			set
			{
				this._iaml3 = value;
			}
		}

		public virtual double? Iaml4
		{
			get
			{
				return this._iaml4;
			}
			set
			{
				this._iaml4 = value;
			}
		}

		public virtual double? Iaml5
		{
			get
			{
				return this._iaml5;
			}
			set
			{
				this._iaml5 = value;
			}
		}

		public virtual double? Iaml6
		{
			get
			{
				return this._iaml6;
			}
			set
			{
				this._iaml6 = value;
			}
		}

		public virtual double? Iaml7
		{
			get
			{
				return this._iaml7;
			}
			set
			{
				this._iaml7 = value;
			}
		}

		public virtual double? Iaml8
		{
			get
			{
				return this._iaml8;
			}
			set
			{
				this._iaml8 = value;
			}
		}

		public virtual double? Iaml9
		{
			get
			{
				return this._iaml9;
			}
			set
			{
				this._iaml9 = value;
			}
		}

		public virtual double? Iaml10
		{
			get
			{
				return this._iaml10;
			}
			set
			{
				this._iaml10 = value;
			}
		}

		public virtual double? Iaml11
		{
			get
			{
				return this._iaml11;
			}
			set
			{
				this._iaml11 = value;
			}
		}

		public virtual double? Iaml12
		{
			get
			{
				return this._iaml12;
			}
			set
			{
				this._iaml12 = value;
			}
		}

		public virtual double? Iaml13
		{
			get
			{
				return this._iaml13;
			}
			set
			{
				this._iaml13 = value;
			}
		}

		public virtual double? Iaml14
		{
			get
			{
				return this._iaml14;
			}
			set
			{
				this._iaml14 = value;
			}
		}

		public virtual double? Iaml15
		{
			get
			{
				return this._iaml15;
			}
			set
			{
				this._iaml15 = value;
			}
		}

		public virtual double? Iaml16
		{
			get
			{
				return this._iaml16;
			}
			set
			{
				this._iaml16 = value;
			}
		}

		public virtual double? Iaml17
		{
			get
			{
				return this._iaml17;
			}
			set
			{
				this._iaml17 = value;
			}
		}

		public virtual double? Iaml18
		{
			get
			{
				return this._iaml18;
			}
			set
			{
				this._iaml18 = value;
			}
		}

		public virtual double? Iamq0
		{
			get
			{
				return this._iamq0;
			}
			set
			{
				this._iamq0 = value;
			}
		}

		public virtual double? Iamq1
		{
			get
			{
				return this._iamq1;
			}
			set
			{
				this._iamq1 = value;
			}
		}

		public virtual double? Iamq2
		{
			get
			{
				return this._iamq2;
			}
			set
			{
				this._iamq2 = value;
			}
		}

		public virtual double? Iamq3
		{
			get
			{
				return this._iamq3;
			}
			set
			{
				this._iamq3 = value;
			}
		}

		public virtual double? Iamq4
		{
			get
			{
				return this._iamq4;
			}
			set
			{
				this._iamq4 = value;
			}
		}

		public virtual double? Iamq5
		{
			get
			{
				return this._iamq5;
			}
			set
			{
				this._iamq5 = value;
			}
		}

		public virtual double? Iamq6
		{
			get
			{
				return this._iamq6;
			}
			set
			{
				this._iamq6 = value;
			}
		}

		public virtual double? Iamq7
		{
			get
			{
				return this._iamq7;
			}
			set
			{
				this._iamq7 = value;
			}
		}

		public virtual double? Iamq8
		{
			get
			{
				return this._iamq8;
			}
			set
			{
				this._iamq8 = value;
			}
		}

		public virtual double? Iamq9
		{
			get
			{
				return this._iamq9;
			}
			set
			{
				this._iamq9 = value;
			}
		}

		public virtual double? Iamq10
		{
			get
			{
				return this._iamq10;
			}
			set
			{
				this._iamq10 = value;
			}
		}

		public virtual double? Iamq11
		{
			get
			{
				return this._iamq11;
			}
			set
			{
				this._iamq11 = value;
			}
		}

		public virtual double? Iamq12
		{
			get
			{
				return this._iamq12;
			}
			set
			{
				this._iamq12 = value;
			}
		}

		public virtual double? Iamq13
		{
			get
			{
				return this._iamq13;
			}
			set
			{
				this._iamq13 = value;
			}
		}

		public virtual double? Iamq14
		{
			get
			{
				return this._iamq14;
			}
			set
			{
				this._iamq14 = value;
			}
		}

		public virtual double? Iamq15
		{
			get
			{
				return this._iamq15;
			}
			set
			{
				this._iamq15 = value;
			}
		}

		public virtual double? Iamq16
		{
			get
			{
				return this._iamq16;
			}
			set
			{
				this._iamq16 = value;
			}
		}

		public virtual double? Iamq17
		{
			get
			{
				return this._iamq17;
			}
			set
			{
				this._iamq17 = value;
			}
		}

		public virtual double? Iamq18
		{
			get
			{
				return this._iamq18;
			}
			set
			{
				this._iamq18 = value;
			}
		}

		/// <summary>
		/// This property returns the same string for every instance. It has no setter and is
		/// excluded from XML, so it is neither written nor read back, and Equals and GetHashCode
		/// ignore it.
		/// </summary>
		[XmlIgnore]
		public string TSolCreatorClassID
		{
			get
			{
				return "Troehrenkollektor";
			}
		}

		/// <summary>
		/// Overrides the base KollektorTyp with a constant, so every instance reports
		/// KollektorTyp.Roehrenkollektor whatever its data. Having no setter, it is excluded from
		/// XML.
		/// </summary>
		[XmlIgnore]
		public override KollektorTyp KollektorTyp
		{
			get
			{
				return KollektorTyp.Roehrenkollektor;
			}
		}

		/// <summary>
		/// Returns false for null and true for the same reference. Otherwise base.Equals must hold
		/// before the properties of this class are compared at all.
		/// </summary>
		public virtual bool Equals(Roehrenkollektor other)
		{
			bool flag;
			if (ReferenceEquals(null, other))
			{
				flag = false;
			}
			else if (ReferenceEquals(this, other))
			{
				flag = true;
			}
			else
			{
				// Nullable Equals treats two nulls as equal and a null against a value as unequal.
				// Double.Equals treats NaN as equal to NaN, unlike ==. Example: two instances that
				// pass base.Equals and differ only in Iamq7, with 0.5 against null, fail at that
				// term, and the && chain stops there. Gewicht comes from the base class but is
				// compared here too. Any property added to this class must be added both here and
				// in GetHashCode so that equality and hashing stay in step.
				flag = (!base.Equals(other) ? false : object.Equals(other.AbdeckungGlasart, this.AbdeckungGlasart) && other.AnzahlRoehren.Equals(this.AnzahlRoehren) && other.DickeDaemmung.Equals(this.DickeDaemmung) && other.Gewicht.Equals(this.Gewicht) && other.IamDiffus.Equals(this.IamDiffus) && other.Iaml0.Equals(this.Iaml0) && other.Iaml1.Equals(this.Iaml1) && other.Iaml10.Equals(this.Iaml10) && other.Iaml11.Equals(this.Iaml11) && other.Iaml12.Equals(this.Iaml12) && other.Iaml13.Equals(this.Iaml13) && other.Iaml14.Equals(this.Iaml14) && other.Iaml15.Equals(this.Iaml15) && other.Iaml16.Equals(this.Iaml16) && other.Iaml17.Equals(this.Iaml17) && other.Iaml18.Equals(this.Iaml18) && other.Iaml2.Equals(this.Iaml2) && other.Iaml3.Equals(this.Iaml3) && other.Iaml4.Equals(this.Iaml4) && other.Iaml5.Equals(this.Iaml5) && other.Iaml6.Equals(this.Iaml6) && other.Iaml7.Equals(this.Iaml7) && other.Iaml8.Equals(this.Iaml8) && other.Iaml9.Equals(this.Iaml9) && other.Iamq0.Equals(this.Iamq0) && other.Iamq1.Equals(this.Iamq1) && other.Iamq10.Equals(this.Iamq10) && other.Iamq11.Equals(this.Iamq11) && other.Iamq12.Equals(this.Iamq12) && other.Iamq13.Equals(this.Iamq13) && other.Iamq14.Equals(this.Iamq14) && other.Iamq15.Equals(this.Iamq15) && other.Iamq16.Equals(this.Iamq16) && other.Iamq17.Equals(this.Iamq17) && other.Iamq18.Equals(this.Iamq18) && other.Iamq2.Equals(this.Iamq2) && other.Iamq3.Equals(this.Iamq3) && other.Iamq4.Equals(this.Iamq4) && other.Iamq5.Equals(this.Iamq5) && other.Iamq6.Equals(this.Iamq6) && other.Iamq7.Equals(this.Iamq7) && other.Iamq8.Equals(this.Iamq8) && other.Iamq9.Equals(this.Iamq9) && other.Stillstandstemperatur.Equals(this.Stillstandstemperatur));
			}
			return flag;
		}

		/// <summary>
		/// Null and same-reference cases are settled here, before any cast.
		/// </summary>
		public override bool Equals(object obj)
		{
			bool flag;
			if (ReferenceEquals(null, obj))
			{
				flag = false;
			}
			else if (ReferenceEquals(this, obj))
			{
				flag = true;
			}
			else
			{
				// The as cast yields null for any other type, and the typed overload answers null
				// with false. Instances of classes derived from Roehrenkollektor pass the cast and
				// are compared by these properties.
				flag = this.Equals(obj as Roehrenkollektor);
			}
			return flag;
		}

		/// <summary>
		/// Starts from the base hash. For each property that Equals compares, it multiplies the
		/// running value by 397 and XORs in that property's hash, using 0 for null. Multiplication
		/// binds tighter than ^. In an unchecked context the product wraps on overflow instead of
		/// throwing.
		/// </summary>
		public override int GetHashCode()
		{
			int result = base.GetHashCode();
			// Example: with a base hash of 1 and AbdeckungGlasart null, the result becomes 397 * 1
			// ^ 0 = 397. If AnzahlRoehren is 2, the next step gives 397 * 397 ^ 2 = 157609 ^ 2 =
			// 157611.
			result = 397 * result ^ (this.AbdeckungGlasart != null ? this.AbdeckungGlasart.GetHashCode() : 0);
			int? anzahlRoehren = this.AnzahlRoehren;
			// The int value serves as its own hash. Null and 0 both contribute 0, so they hash
			// alike even though Equals tells them apart, which is allowed for hash codes.
			result = 397 * result ^ (anzahlRoehren.HasValue ? anzahlRoehren.Value : 0);
			double? dickeDaemmung = this.DickeDaemmung;
			// Each double contributes its double.GetHashCode value. The terms follow the same
			// order as the && chain in Equals.
			result = 397 * result ^ (dickeDaemmung.HasValue ? dickeDaemmung.Value.GetHashCode() : 0);
			double? gewicht = this.Gewicht;
			result = 397 * result ^ (gewicht.HasValue ? gewicht.Value.GetHashCode() : 0);
			double? iamDiffus = this.IamDiffus;
			result = 397 * result ^ (iamDiffus.HasValue ? iamDiffus.Value.GetHashCode() : 0);
			double? iaml0 = this.Iaml0;
			result = 397 * result ^ (iaml0.HasValue ? iaml0.Value.GetHashCode() : 0);
			double? iaml1 = this.Iaml1;
			result = 397 * result ^ (iaml1.HasValue ? iaml1.Value.GetHashCode() : 0);
			double? iaml10 = this.Iaml10;
			result = 397 * result ^ (iaml10.HasValue ? iaml10.Value.GetHashCode() : 0);
			double? iaml11 = this.Iaml11;
			result = 397 * result ^ (iaml11.HasValue ? iaml11.Value.GetHashCode() : 0);
			double? iaml12 = this.Iaml12;
			result = 397 * result ^ (iaml12.HasValue ? iaml12.Value.GetHashCode() : 0);
			double? iaml13 = this.Iaml13;
			result = 397 * result ^ (iaml13.HasValue ? iaml13.Value.GetHashCode() : 0);
			double? iaml14 = this.Iaml14;
			result = 397 * result ^ (iaml14.HasValue ? iaml14.Value.GetHashCode() : 0);
			double? iaml15 = this.Iaml15;
			result = 397 * result ^ (iaml15.HasValue ? iaml15.Value.GetHashCode() : 0);
			double? iaml16 = this.Iaml16;
			result = 397 * result ^ (iaml16.HasValue ? iaml16.Value.GetHashCode() : 0);
			double? iaml17 = this.Iaml17;
			result = 397 * result ^ (iaml17.HasValue ? iaml17.Value.GetHashCode() : 0);
			double? iaml18 = this.Iaml18;
			result = 397 * result ^ (iaml18.HasValue ? iaml18.Value.GetHashCode() : 0);
			double? iaml2 = this.Iaml2;
			result = 397 * result ^ (iaml2.HasValue ? iaml2.Value.GetHashCode() : 0);
			double? iaml3 = this.Iaml3;
			result = 397 * result ^ (iaml3.HasValue ? iaml3.Value.GetHashCode() : 0);
			double? iaml4 = this.Iaml4;
			result = 397 * result ^ (iaml4.HasValue ? iaml4.Value.GetHashCode() : 0);
			double? iaml5 = this.Iaml5;
			result = 397 * result ^ (iaml5.HasValue ? iaml5.Value.GetHashCode() : 0);
			double? iaml6 = this.Iaml6;
			result = 397 * result ^ (iaml6.HasValue ? iaml6.Value.GetHashCode() : 0);
			double? iaml7 = this.Iaml7;
			result = 397 * result ^ (iaml7.HasValue ? iaml7.Value.GetHashCode() : 0);
			double? iaml8 = this.Iaml8;
			result = 397 * result ^ (iaml8.HasValue ? iaml8.Value.GetHashCode() : 0);
			double? iaml9 = this.Iaml9;
			result = 397 * result ^ (iaml9.HasValue ? iaml9.Value.GetHashCode() : 0);
			double? iamq0 = this.Iamq0;
			result = 397 * result ^ (iamq0.HasValue ? iamq0.Value.GetHashCode() : 0);
			double? iamq1 = this.Iamq1;
			result = 397 * result ^ (iamq1.HasValue ? iamq1.Value.GetHashCode() : 0);
			double? iamq10 = this.Iamq10;
			result = 397 * result ^ (iamq10.HasValue ? iamq10.Value.GetHashCode() : 0);
			double? iamq11 = this.Iamq11;
			result = 397 * result ^ (iamq11.HasValue ? iamq11.Value.GetHashCode() : 0);
			double? iamq12 = this.Iamq12;
			result = 397 * result ^ (iamq12.HasValue ? iamq12.Value.GetHashCode() : 0);
			double? iamq13 = this.Iamq13;
			result = 397 * result ^ (iamq13.HasValue ? iamq13.Value.GetHashCode() : 0);
			double? iamq14 = this.Iamq14;
			result = 397 * result ^ (iamq14.HasValue ? iamq14.Value.GetHashCode() : 0);
			double? iamq15 = this.Iamq15;
			result = 397 * result ^ (iamq15.HasValue ? iamq15.Value.GetHashCode() : 0);
			double? iamq16 = this.Iamq16;
			result = 397 * result ^ (iamq16.HasValue ? iamq16.Value.GetHashCode() : 0);
			double? iamq17 = this.Iamq17;
			result = 397 * result ^ (iamq17.HasValue ? iamq17.Value.GetHashCode() : 0);
			double? iamq18 = this.Iamq18;
			result = 397 * result ^ (iamq18.HasValue ? iamq18.Value.GetHashCode() : 0);
			double? iamq2 = this.Iamq2;
			result = 397 * result ^ (iamq2.HasValue ? iamq2.Value.GetHashCode() : 0);
			double? iamq3 = this.Iamq3;
			result = 397 * result ^ (iamq3.HasValue ? iamq3.Value.GetHashCode() : 0);
			double? iamq4 = this.Iamq4;
			result = 397 * result ^ (iamq4.HasValue ? iamq4.Value.GetHashCode() : 0);
			double? iamq5 = this.Iamq5;
			result = 397 * result ^ (iamq5.HasValue ? iamq5.Value.GetHashCode() : 0);
			double? iamq6 = this.Iamq6;
			result = 397 * result ^ (iamq6.HasValue ? iamq6.Value.GetHashCode() : 0);
			double? iamq7 = this.Iamq7;
			result = 397 * result ^ (iamq7.HasValue ? iamq7.Value.GetHashCode() : 0);
			double? iamq8 = this.Iamq8;
			result = 397 * result ^ (iamq8.HasValue ? iamq8.Value.GetHashCode() : 0);
			double? iamq9 = this.Iamq9;
			result = 397 * result ^ (iamq9.HasValue ? iamq9.Value.GetHashCode() : 0);
			double? stillstandstemperatur = this.Stillstandstemperatur;
			// Stillstandstemperatur is the last term. Because each step multiplies the previous
			// result, reordering the steps changes the value every instance returns.
			result = 397 * result ^ (stillstandstemperatur.HasValue ? stillstandstemperatur.Value.GetHashCode() : 0);
			return result;
		}

		/// <summary>
		/// XmlSerializer needs a public parameterless constructor to rebuild instances. This one
		/// assigns nothing, leaving every property at null or its default until set.
		/// </summary>
		public Roehrenkollektor()
		{
		}
	}
}
