/*
 * Maps product-type ids to display names. Ids appear both as Guid properties and as string
 * constants, and ProductNameForProductType turns a Guid into a Resource string by testing it
 * against the properties in a fixed order.
 */
using System;

namespace QuareTix.PV.Contracts {
	public class DBProductTypeInfo {
		/// <summary>
		/// Each getter builds a new Guid on every call; since Guid is a value type compared by
		/// value, callers can test with Equals or == without caring about instances.
		/// </summary>
		public static Guid AllProductTypes { get { return new Guid(); } }
		public static Guid AllTariffsId { get { return new Guid("B2387730-5143-457d-8A79-25E25C1A112A"); } }
		public static Guid UtilityCompanyId { get { return new Guid("4C4A88F9-F92A-41DE-8885-A4B2D0C80436"); } }
		public static Guid DieselId { get { return new Guid("03DEFA1A-CC51-45E3-86D9-3DB6E26D1AF7"); } }
		public static Guid CecCertificateId { get { return new Guid("13BBD741-6145-47A2-A7C8-7A250EFE7B4E"); } }
		public static Guid GeneratorId { get { return new Guid("2394487E-7DA3-4DD9-9F23-69A7DCE0B9A1"); } }
		public static Guid PvInvBidirectionalId { get { return new Guid("D6D79834-50AF-4765-BA39-9AA43AED240D"); } }
		public static Guid PvBatterieSystemId { get { return new Guid("158F2AB5-07E6-4E3F-A4F3-3F3F99AAE908"); } }
		public static Guid PvBatterieId { get { return new Guid("21B5DC99-FE8A-4E6F-94B0-C94B7571C983"); } }
		public static Guid InvGridConId { get { return new Guid("23E05C7C-3D32-48D5-8BDC-38C49E647C59"); } }
		public static Guid PvModuleId { get { return new Guid("F26FE162-9C63-42DE-B3A4-4C3DE7E383CF"); } }
		public static Guid PvCompanyId { get { return new Guid("10E0946A-622A-439B-9D8C-48CB30C47601"); } }
		public static Guid PvCompanyId1 { get { return new Guid("87BFA269-E9B8-439D-8FFE-A3F82E349FF9"); } }
		public static Guid DemandTariffId { get { return new Guid("e049bf05-1c5d-47bc-8c81-f8efa21a0f7c"); } }
		public static Guid ProductionTariffId { get { return new Guid("b5701808-b932-473b-87be-173c1c372bd0"); } }

		#region GUIDS in STRINGS

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string InvGridCon = "E49CFC57-2127-4142-94C5-142D554DF494";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvCompany1 = "0910509d-b06a-4fd0-879d-5f421867f16d";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvCompany = "9f5dd392-597f-4569-b9cb-a65fea177167";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvModule = "441CCD2F-407E-4508-829E-5C88B57C7685";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string CecCertificate = "92717950-BCD7-4C1C-970B-FAC2AF063635";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvInvBidirectional = "73756A42-891A-4631-8F1A-F9567BE721CE";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvBatterie = "24D51568-8DAC-4897-9376-67E2F05E278F";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string PvBatterieSystem = "fbd5d16d-370e-443e-ba00-31a251b24b40";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string Generator = "b23d3c04-0ec7-48b1-8e3d-5b6161f8e22a";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string Diesel = "e83ee9fc-43f4-476c-938d-0a3f98c23ae4";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string MppTracker = "fafceb7c-151a-45cb-a9c1-ea95565b0c42";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string DemandTariff = "134fe57a-98f4-424b-b6e8-1b9b56be9fc6";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string ProductionTariff = "C3A2590B-EBF1-4F5C-9961-AA687C407CFF";

        /// <summary>
        /// GUID in string
        /// </summary>
		public const string UtilityCompany = "B0D4AFE2-060D-400D-B4BA-FFC06BBA811C";
		#endregion
		
        /// <summary>
        /// ProductNameForProductType
        /// </summary>
        /// <param name="id">Id</param>
        /// <returns>string</returns>
        public static string ProductNameForProductType(Guid id)
        {
			// Checks run top to bottom and the first match returns; Guid.Equals compares all 128
			// bits, and parsing a Guid string ignores letter case, so mixed-case literals still
			// match.
			if(id.Equals(PvModuleId))
				return Resource.RS_PVModule;
			// For example, PvCompanyId returns Resource.RS_Unternehmen, but PvCompanyId1 is a
			// separate id with no branch here and yields string.Empty.
			if(id.Equals(PvCompanyId))
				return Resource.RS_Unternehmen;
			if(id.Equals(InvGridConId))
				return Resource.RS_Wechselrichter;
			if(id.Equals(PvInvBidirectionalId))
				return Resource.RS_Batteriewechselrichter;
			if(id.Equals(PvBatterieId))
				return Resource.RS_Batterien;
			if(id.Equals(GeneratorId))
				return Resource.RS_Zusatzgeneratoren;
			// AllTariffsId, DemandTariffId and ProductionTariffId each get their own name, so the
			// tariff group and its two tariff kinds map to different strings.
			if(id.Equals(AllTariffsId))
				return Resource.RS_Tarife;
			if(id.Equals(DemandTariffId))
				return Resource.RS_Bezugstarif;
			if(id.Equals(ProductionTariffId))
				return Resource.RS_Einspeisetarif;
			if(id.Equals(PvBatterieSystemId))
				return Resource.RS_Batteriesystem;
			// Ids with no branch above, among them AllProductTypes, UtilityCompanyId, DieselId,
			// CecCertificateId and PvCompanyId1, return an empty string rather than null, so
			// callers must test for emptiness to detect an unknown type.
			return string.Empty;
		}
	}
}
