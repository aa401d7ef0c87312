/*
 * Holds a serializable production tariff model. The constructor fills in default location, payout
 * and tariff data, and derived properties turn PayoutDuration and InUseFrom into an end date.
 * FullYearPayout depends on CountryIso and on which TariffVm lists hold rows, and both
 * FullPayoutDurationInMonths and InUseUntil branch on it. TariffConcept and TariffValues are
 * separate data contracts for range-keyed value pairs.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.EconomyPVSOL {
	[DataContract(IsReference = true, Namespace = "")]
	public class ProductionTariffModel {
		public ProductionTariffModel() {
			InstallationType = Resources.RS_Gebaeudeanlage;
			Name = "NewTariff";
			// ID is a fixed value, so every new model carries the same ID, and the same
			// SelectableTariffs key, until ID is changed.
			ID = new Guid("f429ac60-50d1-4e4c-8df5-d13c657edc26");

			CountryId = new Guid("ada2c2c9-579c-4a5c-9828-7d413321930f");
			CountryName = "Germany";
			CountryIso = "DEU";
			City = "Hamburg";
			StateID = new Guid("0f7deb86-2107-490a-9ec9-d38e51cef952");
			StateName = "Hamburg";

			PayoutDuration = 20;
			PayoutValidity = new List<int>();
			ValidFrom = new DateTime(2011, 1, 1);
			// InUseFrom starts as today's date with no time of day, and the payout period is
			// counted from it.
			InUseFrom = GetDateTime();

			Zoning = true;
			NeedToSelectTariff = false;

			// The feed-in tariff starts with five rows in ascending Key order, the last with Value
			// 0. Each row and each TariffVm gets a new Guid on every construction. Because this
			// list is non-empty, FullYearPayout is true for "DEU".
			FeedInTariff = new PV.ViewModels.TariffVm() { ProductionTariffConceptId = Guid.NewGuid(), TariffConcept = ViewModels.ProductionTariffConcept.FeedIn, TariffUnit = "ct/kWh", IsExpense = false, RangeValues = new List<PV.ViewModels.ProductionTariffRangeValues>() {new PV.ViewModels.ProductionTariffRangeValues() {Id = Guid.NewGuid(), Range = 0, Key = 0, Value = 0.1301},new PV.ViewModels.ProductionTariffRangeValues() {Id = Guid.NewGuid(), Range = 0, Key = 10, Value = 0.1234},new PV.ViewModels.ProductionTariffRangeValues() {Id = Guid.NewGuid(), Range = 0, Key = 40, Value = 0.1101},new PV.ViewModels.ProductionTariffRangeValues() {Id = Guid.NewGuid(), Range = 0, Key = 1000, Value = 0.0901},new PV.ViewModels.ProductionTariffRangeValues() {Id = Guid.NewGuid(), Range = 0, Key = 10000, Value = 0} } };
			ConsumptionTariff = new PV.ViewModels.TariffVm() { ProductionTariffConceptId = Guid.NewGuid(), TariffConcept = ViewModels.ProductionTariffConcept.Consumption, TariffUnit = "ct/kWh", IsExpense = false, RangeValues = new List<PV.ViewModels.ProductionTariffRangeValues>() };
			GenerationTariff = new PV.ViewModels.TariffVm() { ProductionTariffConceptId = Guid.NewGuid(), TariffConcept = ViewModels.ProductionTariffConcept.Generation, TariffUnit = "EUR", IsExpense = false, RangeValues = new List<PV.ViewModels.ProductionTariffRangeValues>() };

			// Results is not a DataMember, so it is not serialized, and DataContractSerializer
			// does not run this constructor when it deserializes.
			Results = new IncentiveConcepts(0);
		}

		/// <summary>
		/// SelectableTariffs is a Dict<Guid, string> with a single entry. The Guid is the tariff ID and the string is the FullName ("Name - InstallationType").
		/// </summary>
		public Dictionary<Guid, string> SelectableTariffs {
			get {
				// A new dictionary is built on each read, so adding entries to it never changes
				// the model.
				return new Dictionary<Guid, string> {{this.ID, this.FullName}};
			}
		}

		[DataMember]
		public string City { get; set; }
		[DataMember]
		public string CountryName { get; set; }
		[DataMember]
		public Guid CountryId { get; set; }
		[DataMember]
		public string CountryIso { get; set; }
		[DataMember]
		public Guid ID { get; set; }
		[DataMember]
		public string InstallationType { get; set; }
		[DataMember]
		public string Name { get; set; }
		[DataMember]
		public int PayoutDuration { get; set; }
		[DataMember]
		public Guid StateID { get; set; }
		[DataMember]
		public string StateName { get; set; }
		[DataMember]
		public bool Zoning { get; set; }
		[DataMember]
		public DateTime ValidFrom { get; set; }
		[DataMember]
		public PV.ViewModels.TariffVm FeedInTariff { get; set; }
		[DataMember]
		public PV.ViewModels.TariffVm GenerationTariff { get; set; }
		[DataMember]
		public PV.ViewModels.TariffVm ConsumptionTariff { get; set; }

		public string FullName {
			get {
				return Name + @" - " + InstallationType;
			}
		}

		public IncentiveConcepts Results { get; set; }
		[DataMember]
		public DateTime InUseFrom { get; set; }
		public DateTime InUseUntil {
			get {
				DateTime result = new DateTime();

				if(FullYearPayout) {
					// With a full-year payout the period ends on the last day of its final month.
					// An April start with 249 months adds 248 months, which lands in December
					// twenty years later, so the result is December 31.
					result = InUseFrom.AddMonths(FullPayoutDurationInMonths - 1);
					return new DateTime(result.Year, result.Month, DateTime.DaysInMonth(result.Year, result.Month));
				} else {
					result = InUseFrom.AddYears(PayoutDuration);
					// This adds whole years, and rebuilding the date drops any time of day.
					// AddYears turns February 29 into February 28 when the target year is not a
					// leap year.
					return new DateTime(result.Year, result.Month, result.Day);
				}
			}
		}
		public int FullPayoutDurationInMonths {
			get {
				if(FullYearPayout) {
					// The rest of the start year is added in full. With PayoutDuration 20 and an
					// April start (month 4), this gives 240 + (12 - 3) = 249 months.
					return PayoutDuration * 12 + (12 - (InUseFrom.Month - 1) );
				} else
					return PayoutDuration * 12;
			}
		}
		public bool FullYearPayout {
			get {
				bool result;
				switch(CountryIso) {
					case "DEU":
						// This is false only when the feed-in list is empty and the consumption
						// list has rows.
						result = FeedInTariff.RangeValues.Count != 0 || !(ConsumptionTariff.RangeValues.Count > 0);
						return result;
					default:
						return false;
				}
			}
		}
		/// <summary>
		/// PayoutValidity and NeedToSelectTariff are not DataMembers, so they are not serialized.
		/// </summary>
		public List<int> PayoutValidity { get; set; }
		public bool NeedToSelectTariff { get; set; }

		public DateTime GetDateTime() {
			return new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
		}
	}

	[DataContract(IsReference = true, Namespace = "")]
	public class TariffConcept {
		public TariffConcept() {}

		[DataMember]
		public Guid ComponentId { get; set; }
		/// <summary>
		/// This is a public field, and it is still serialized because it carries DataMember. Its
		/// keys are doubles.
		/// </summary>
		[DataMember]
		public Dictionary<double, TariffValues> RangeValues;
		[DataMember]
		public TariffType Name { get; set; }
		[DataMember]
		public string Unit { get; set; }
		[DataMember]
		public bool Zoning { get; set; }
	}

	/// <summary>
	/// With no Namespace given, the contract uses the serializer's default namespace, unlike the
	/// two classes above.
	/// </summary>
	[DataContract(IsReference = true)]
	public class TariffValues {
		public TariffValues() {}

		[DataMember]
		public List<KeyValuePair<Double, Double>> ValuePairs;
	}
}
