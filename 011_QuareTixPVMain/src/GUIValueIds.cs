/*
 * Hands out fixed Guid values as named read-only static properties, one per entry, for other code
 * to use as identifiers. Each getter parses its own hexadecimal string into a new Guid on every
 * read, so there is no backing field, no shared state and no required order of calls. Because Guid
 * is a value type compared by value, two reads of the same property always compare equal. Reads
 * from several threads at once need no locking.
 */
using System;

namespace QuareTix.PV.Main
{
	/// <summary>
	/// Being static, the class cannot be instantiated; callers read every value through the class
	/// name, for example GUIVakueIds-style access as GUIValueIds.ProjektTitel, and no instance ever
	/// holds state.
	/// </summary>
	public static class GUIValueIds
	{
		/// <summary>
		/// Every property below follows the same pattern: a get accessor only, with no setter, so
		/// callers cannot replace a value at run time; the only way to change one is to edit its
		/// string here.
		/// </summary>
		public static Guid ProjektTitel
		{
			// The text is 32 hexadecimal digits in 8-4-4-4-12 groups separated by hyphens, a
			// layout the Guid(string) constructor accepts; upper-case letters parse the same as
			// lower-case, while ToString() later prints lower-case. A malformed string would throw
			// FormatException on the first read of that property, not when the class loads.
			get { return new Guid("B6750EA8-A386-4B61-B2C1-5FC6AE6DB715"); }
		}

		/// <summary>
		/// Editing any of these strings changes the value that every caller receives from then on,
		/// so anything that kept or compared against the earlier value would stop matching it.
		/// </summary>
		public static Guid Projektnummer
		{
			get { return new Guid("E39F52F3-5B32-434F-BBF1-48AE55D3016B"); }
		}

		public static Guid BearbeiterIn
		{
			get { return new Guid("3DFB27EC-32DA-48A8-BF0C-7EA4A277FE6E"); }
		}

		public static Guid InbetriebnahmeDatum
		{
			get { return new Guid("12FBCBBD-0CF7-45E7-9ADB-214D43AE9914"); }
		}

		public static Guid Projektbeschreibung
		{
			get { return new Guid("7B184E7D-C048-4549-A8D8-4802B92B9BD2"); }
		}

		public static Guid Projektabbildung
		{
			get { return new Guid("C7F8E496-123C-4A9D-9168-5C8665355EAF"); }
		}

		public static Guid KundenNr
		{
			get { return new Guid("85A6C909-95A4-4E40-A361-7BEC4E8E6294"); }
		}

		public static Guid Ansprechpartner
		{
			get { return new Guid("84628F51-0BEF-413D-B33B-D72B88E9778A"); }
		}

		/// <summary>
		/// Each new string must stay distinct from every other one in the class, because two
		/// properties sharing a string would return Guids that compare equal and could no longer be
		/// told apart.
		/// </summary>
		public static Guid Unternehmen
		{
			get { return new Guid("82AC7053-D135-4FC3-BA46-A0717DE87DBE"); }
		}

		public static Guid Telefon
		{
			get { return new Guid("1F655C18-3931-4797-BC29-38022BC45F69"); }
		}

		public static Guid Telefax
		{
			get { return new Guid("25CA5090-A540-4F03-9D33-BC29A122B615"); }
		}

		public static Guid Mail
		{
			get { return new Guid("344CA8F1-F472-44BC-8D0B-5F087B02CFB3"); }
		}

		public static Guid Plz
		{
			get { return new Guid("E463618A-38DA-469D-A155-50727D2F189E"); }
		}

		public static Guid Stadt
		{
			get { return new Guid("CE6763C4-A554-4A28-BC61-14713A846CC1"); }
		}

		public static Guid Bundesland
		{
			get { return new Guid("B446F46A-6236-447C-AB26-9538ECF27503"); }
		}

		public static Guid Anschrift
		{
			get { return new Guid("23C8C3AE-3839-44B1-9071-CEF981C5FC67"); }
		}

		public static Guid Staat
		{
			get { return new Guid("C1C18D74-4061-4A5B-B150-C639AA2575A4"); }
		}

		/// <summary>
		/// Anschrift, Staat and RoadAndNumber each parse their own string, so the three values
		/// compare unequal even though the names sit together.
		/// </summary>
		public static Guid RoadAndNumber
		{
			get { return new Guid("4E5407CD-5575-4F1C-BD04-4D38CCA45948"); }
		}

		/// <summary>
		/// MeteoFile and MeteoName3D, the last property in the class, are separate entries with
		/// different strings and therefore unequal values.
		/// </summary>
		public static Guid MeteoFile
		{
			get { return new Guid("95B7D438-4294-4446-A2E9-D47E3F4743CE"); }
		}

		public static Guid VerlusteDurchSpektrumsAbweichung
		{
			get { return new Guid("03C9DB90-2ED6-4527-9281-D8037E93BBE6"); }
		}

		public static Guid MismatchHersteller
		{
			get { return new Guid("2F372814-2515-4FE2-8F22-61870D539E3F"); }
		}

		public static Guid VerlusteInDioden
		{
			get { return new Guid("82E2C67F-B643-4F77-B0F8-DC0BAF93B7F6"); }
		}

		public static Guid Albedo
		{
			get { return new Guid("EEB0C992-0EEC-4664-97CC-B4E736A71E1E"); }
		}

		public static Guid Verschmuzung
		{
			get { return new Guid("3C7D50AE-E873-4436-84D6-34CC47B73EA1"); }
		}

		public static Guid Neigung
		{
			get { return new Guid("E328D33B-46B2-48E5-9C1C-489F75A435D3"); }
		}

		public static Guid Ausrichtung
		{
			get { return new Guid("346BCBDF-296D-49D2-89B2-EFFEA55F4145"); }
		}

		public static Guid Einbausituation
		{
			get { return new Guid("B3871DAA-EAF1-425A-89E3-5E4E9FCA2A3A"); }
		}

		public static Guid Modulanzahl
		{
			get { return new Guid("1C1F01C7-C036-407D-A780-5F1F0248CFDA"); }
		}

		/// <summary>
		/// The minimum and maximum factors here and their Relativ variants below make four separate
		/// values; reading the wrong member of a pair yields a Guid that compares unequal to the
		/// intended one without any error.
		/// </summary>
		public static Guid MinimalerDimensionierungsfaktor
		{
			get { return new Guid("D05B8872-3F33-477E-B560-D00BFC803888"); }
		}

		public static Guid MaximalerDimensionierungsfaktor
		{
			get { return new Guid("59A3E64A-575C-4F8B-89FB-78AB9AFB4505"); }
		}

		public static Guid MinimalerDimensionierungsfaktorRelativ
		{
			get { return new Guid("5E6E7E62-A717-431D-A348-A7C383926998"); }
		}

		public static Guid MaximalerDimensionierungsfaktorRelativ
		{
			get { return new Guid("72C5B02B-9654-4EFB-A7E3-9CBBF782FBCE"); }
		}

		/// <summary>
		/// The Rel and Abs pairs that follow each carry their own string, so RelMaxUmpp and
		/// AbsMaxUmpp, for instance, never compare equal.
		/// </summary>
		public static Guid RelMaxUmpp
		{
			get { return new Guid("2E6765E5-24F4-47BF-9611-DCD1F549EF2C"); }
		}

		public static Guid AbsMaxUmpp
		{
			get { return new Guid("6754A380-D33B-421B-B4FE-C3147F92B2EF"); }
		}

		public static Guid RelMinUmpp
		{
			get { return new Guid("7F72F97B-27AF-4935-9E64-8DC232F66826"); }
		}

		public static Guid AbsMinUmpp
		{
			get { return new Guid("4F50ABEC-AA7C-4851-8FCC-E44520CAEAE0"); }
		}

		public static Guid RelMaxStrom
		{
			get { return new Guid("502CF828-6294-43C0-BE3B-6B8B1E228AFD"); }
		}

		public static Guid AbsMaxStrom
		{
			get { return new Guid("28E20E8A-8261-49E6-B586-3B38AB6C3203"); }
		}

		/// <summary>
		/// The three temperature entries are independent values; nothing in this class links them
		/// beyond their names.
		/// </summary>
		public static Guid TemperaturMinMPP
		{
			get { return new Guid("CF507132-50A3-41CA-BE07-6B7191EFE67C"); }
		}

		public static Guid TemperaturMaxMPP
		{
			get { return new Guid("8C04E93E-A52B-4B74-A2D8-4D18711C66C8"); }
		}

		public static Guid TemperaturULeer
		{
			get { return new Guid("BF0BF784-A491-43F4-8969-3D0C274FBC10"); }
		}

		public static Guid Einstrahlung
		{
			get { return new Guid("29E8BF7E-B16C-4F71-ADB8-7A7373A575B8"); }
		}

		public static Guid AnzahlWRTypen
		{
			get { return new Guid("3C8CB8D3-8A61-4E66-B207-060CD02A85AB"); }
		}

		public static Guid Systemspannung
		{
			get { return new Guid("F043C5CE-F643-4EE8-A2A5-C0D9AD8E3BC4"); }
		}

		public static Guid Schieflastwert
		{
			get { return new Guid("4913DEDF-D5F8-4D23-BE0D-84DD879FE273"); }
		}

		public static Guid KabelquerschnittString
		{
			get { return new Guid("EF458871-46CA-4556-BA7D-85E7CAC11D57"); }
		}

		public static Guid KabelquerschnittDC
		{
			get { return new Guid("B3F1730C-36E3-41D8-AB74-93349D920EC0"); }
		}

		public static Guid KabelquerschnittAC
		{
			get { return new Guid("FBC5A1F3-FC80-49DC-AE75-0718623F007E"); }
		}

		public static Guid KabellaengeString
		{
			get { return new Guid("01E2D4A4-C1B8-490C-A6D2-16B2925A487A"); }
		}

		public static Guid KabellaengeDC
		{
			get { return new Guid("CEC825E4-A571-4C07-BFC7-BD3540EDD6B1"); }
		}

		public static Guid KabellaengeAC
		{
			get { return new Guid("687AEF93-5452-4C4D-A68F-B19E10A77965"); }
		}

		public static Guid Gesamtverlust
		{
			get { return new Guid("F20F74B9-B8A2-475E-81FE-582689F133F5"); }
		}

		public static Guid Netzspannung
		{
			get { return new Guid("4898EA28-6785-4630-B1C3-52400B1E2D8E"); }
		}

		public static Guid AnzahlPhasen
		{
			get { return new Guid("D4C19C47-E921-4BC9-B5FF-D03BB8C6BFAD"); }
		}

		public static Guid Deckungsrate
		{
			get { return new Guid("7269E26C-EC57-4A2D-9617-497129A48591"); }
		}

		public static Guid Verbrauch
		{
			get { return new Guid("0952417F-D1B7-4824-AA51-8B54439C6151"); }
		}

		public static Guid GewuenschteGeneratorleistung
		{
			get { return new Guid("1E8661F5-F9A8-469E-8A3F-84D0F7AB7434"); }
		}

		public static Guid ProzentualeVerschattung
		{
			get { return new Guid("5A7753FA-7B7F-4A25-B7A8-084814375DC8"); }
		}

		/// <summary>
		/// In numbered entries such as LeistungNachJahr1 and LeistungNachJahr2 the digit lives only
		/// in the name; the Guid values carry no ordering, and sorting them with CompareTo gives an
		/// order unrelated to the suffix.
		/// </summary>
		public static Guid LeistungNachJahr1
		{
			get { return new Guid("5764B678-B2A2-4457-8C1F-312074AD8A8F"); }
		}

		public static Guid LeistungNachJahr2
		{
			get { return new Guid("B7E3A8A5-EEB7-4223-B731-D03D172F4D62"); }
		}

		public static Guid Verlust1
		{
			get { return new Guid("9DD06568-609E-46DA-AD0A-141C39779E1A"); }
		}

		public static Guid Verlust2
		{
			get { return new Guid("4CAEA6AD-A062-4DF9-8CF8-886CA1AB9C99"); }
		}

		public static Guid Aufstaenderungswinkel
		{
			get { return new Guid("3087BB51-B216-41A7-B0F7-59FBF2DB5718"); }
		}

		public static Guid WinkelZumDach
		{
			get { return new Guid("EA687D1E-BF69-4F63-B58A-FA2EEAAC8429"); }
		}

		/// <summary>
		/// Time1 and Time2 follow the same rule: separate strings, unequal values, and no numeric
		/// relation between them.
		/// </summary>
		public static Guid Time1
		{
			get { return new Guid("C71CFD4E-3FFC-477B-9456-3E23FBD63C5D"); }
		}

		public static Guid Time2
		{
			get { return new Guid("A98A080C-B19F-4F06-A21F-F82DFA473C0A"); }
		}

		/// <summary>
		/// SOC1 through SOC4 are four independent values; code that loops over them must name each
		/// property, since nothing here groups them into an array or index.
		/// </summary>
		public static Guid SOC1
		{
			get { return new Guid("67DBEA79-3CBE-43E5-B1B0-C5592C4401AB"); }
		}

		public static Guid SOC2
		{
			get { return new Guid("A9587B35-C2A9-4901-82F4-143B5BBF38C4"); }
		}

		public static Guid SOC3
		{
			get { return new Guid("CD25EF85-7D69-47A4-BC36-30A5471BBC8C"); }
		}

		public static Guid SOC4
		{
			get { return new Guid("699C3D75-13F1-41C5-9D50-6CFEECB67631"); }
		}

		public static Guid Generatorstrom
		{
			get { return new Guid("FA2AD70E-3261-46A2-95F7-B5BEC7201BAB"); }
		}

		public static Guid Laststart
		{
			get { return new Guid("37E0D8A3-68E6-4004-B176-65A8D090668C"); }
		}

		public static Guid StartLastschwelle
		{
			get { return new Guid("E6DC0477-7E66-4748-ACA3-7D4AFCE1F8A3"); }
		}

		public static Guid StoppLastschwelle
		{
			get { return new Guid("543DE4D6-3A84-4F14-84AA-CF31C2F73548"); }
		}

		public static Guid AnzahlBatWR
		{
			get { return new Guid("1AA8CC42-9B1A-49F8-9A1F-A52CDE5BF55A"); }
		}

		public static Guid AnzahlBatt
		{
			get { return new Guid("99E8CAAA-150C-483B-8097-BA907E5C97DF"); }
		}

		public static Guid AutonomieZeitVorgabe
		{
			get { return new Guid("66B90C1B-E908-4344-B668-1E48631E79B0"); }
		}

		public static Guid Auslegungsfenster
		{
			get { return new Guid("ECB2CCA0-B92B-4ED0-A2D4-8924FAFBB260"); }
		}

		/// <summary>
		/// The seven properties ending in OffGrid share only that suffix in their names; their
		/// values are as unrelated as any others in the class.
		/// </summary>
		public static Guid KapitalzinsOffGrid
		{
			get { return new Guid("58CC0068-331A-4472-91BD-292E64AD4423"); }
		}

		public static Guid PreissteigerungOffGrid
		{
			get { return new Guid("D7C9A418-8420-4DAB-B894-1695E6A3B42F"); }
		}

		public static Guid ArbeitskostenOffGrid
		{
			get { return new Guid("FB927BEB-57F7-45F3-80F6-134445096B50"); }
		}

		public static Guid BrennstoffkostenOffGrid
		{
			get { return new Guid("8126D76F-E0E3-4611-A497-FC6C589D54E8"); }
		}

		public static Guid BetrachtungszeitraumOffGrid
		{
			get { return new Guid("72C9CFED-6F27-4E50-B233-9F354FF45C65"); }
		}

		public static Guid KabelkostenOffGrid
		{
			get { return new Guid("5C91C355-4456-4344-82B7-CEA8514E7C3A"); }
		}

		public static Guid SonstigeKostenOffGrid
		{
			get { return new Guid("36A6B0FF-85E0-4087-8ED2-934C48A621DF"); }
		}

		/// <summary>
		/// Despite the Has prefix, this property returns a Guid like every other member, not a
		/// bool, so it cannot be used as a condition.
		/// </summary>
		public static Guid HasManuelleLeistungsEingabe
		{
			get { return new Guid("1FC9F7A9-998C-40D4-90DD-9B6E8C727AF6"); }
		}

		public static Guid Leistungseingabe
		{
			get { return new Guid("A7F33E5F-3EDF-4F1F-B414-0A01C2625B7C"); }
		}

		public static Guid Lastabwurf
		{
			get { return new Guid("2794824B-8E75-499F-AFF0-AEBBF19A7999"); }
		}

		/// <summary>
		/// The Batterieschonbetrieb group pairs Time1 and Time2 with Stufe1 and Stufe2, and adds
		/// three SOC stages below; each combination has its own string and value.
		/// </summary>
		public static Guid BatterieschonbetriebTime1Stufe1
		{
			get { return new Guid("37D23D65-51DF-43D9-A75C-17691CEBF293"); }
		}

		public static Guid BatterieschonbetriebTime2Stufe1
		{
			get { return new Guid("57AB9D38-5A42-48DF-A7DD-81831E8A6968"); }
		}

		public static Guid BatterieschonbetriebTime1Stufe2
		{
			get { return new Guid("43CE131A-BB06-4ED7-983B-F71C06E5ECF0"); }
		}

		public static Guid BatterieschonbetriebTime2Stufe2
		{
			get { return new Guid("FBDF8472-0E5B-4860-AD0F-C2FF8F9A5A13"); }
		}

		public static Guid BatterieschonbetriebSOCStufe1
		{
			get { return new Guid("9356C2F2-2B16-4C3D-84B7-C2EAAABF4B94"); }
		}

		public static Guid BatterieschonbetriebSOCStufe2
		{
			get { return new Guid("E040956E-4CA3-404C-AD5E-9CE217AACA55"); }
		}

		public static Guid BatterieschonbetriebSOCStufe3
		{
			get { return new Guid("A430728B-0223-42A8-92B9-47B1B675ACEA"); }
		}

		/// <summary>
		/// Although named like an action, this is a property that only parses a fixed string;
		/// reading it performs no calculation.
		/// </summary>
		public static Guid CalculateLadeMax
		{
			get { return new Guid("7EADADD6-C535-4ABC-9FE6-ABB36E3777A9"); }
		}

		/// <summary>
		/// The leading letters of ILadeMaxProzent and SUseStandardLoadValues are part of the names
		/// only; both still return a Guid.
		/// </summary>
		public static Guid ILadeMaxProzent
		{
			get { return new Guid("66D0D975-3DEA-40CA-BA1E-A3F80A46545A"); }
		}

		public static Guid SUseStandardLoadValues
		{
			get { return new Guid("E2C53E06-7B8D-412D-B3B2-E85610F0A4AE"); }
		}

		/// <summary>
		/// TLade1 to TLade3, ULade1 to ULade3 and ULadeFloat are seven separate values; the
		/// matching digits in the T and U names do not make their Guids related.
		/// </summary>
		public static Guid TLade1
		{
			get { return new Guid("A7086C09-DFEF-44AC-B1EB-2D5F09352C93"); }
		}

		public static Guid TLade2
		{
			get { return new Guid("A77F8928-0FEF-43EF-9AF9-EF19A45CC223"); }
		}

		public static Guid TLade3
		{
			get { return new Guid("234C327B-48D4-461E-ADBE-9EC2639B6979"); }
		}

		public static Guid ULade1
		{
			get { return new Guid("DADD014A-65DD-4B55-8797-0E9C78FCD985"); }
		}

		public static Guid ULade2
		{
			get { return new Guid("CA09DF5D-C2DA-4CAD-B85B-ACFE3669DE23"); }
		}

		public static Guid ULade3
		{
			get { return new Guid("CE7F6395-6F48-4F2A-8B72-1E366743137B"); }
		}

		public static Guid ULadeFloat
		{
			get { return new Guid("6887BA48-A50C-483F-9E51-843DA1C397FB"); }
		}

		/// <summary>
		/// Zyklus2 and Zyklus3 are separate from ZyklusFull and ZyklusEqualisation further down,
		/// and all four compare unequal.
		/// </summary>
		public static Guid Zyklus2
		{
			get { return new Guid("91555990-202F-445D-BD26-5D63FB046A10"); }
		}

		public static Guid Zyklus3
		{
			get { return new Guid("F76B3FC1-00D0-403E-B191-ED51CDC2BA6E"); }
		}

		public static Guid Verschiebefaktor
		{
			get { return new Guid("831D0B3E-078B-4B54-A6BF-B51B5A4F6E5D"); }
		}

		public static Guid ProzentualeAbregelung
		{
			get { return new Guid("59E449C9-471B-4A53-AB2C-9F473956AF5B"); }
		}

		public static Guid CO2kWh
		{
			get { return new Guid("48B47C26-C6FD-424E-8306-AE6F37D15EC4"); }
		}

		public static Guid BatteryCompany
		{
			get { return new Guid("EAEF2793-B1E5-49DB-9E6E-8CEF40710713"); }
		}

		public static Guid BatterySystemName
		{
			get { return new Guid("CD3623D0-2BFA-4582-ADB3-A9ADE35813FE"); }
		}

		public static Guid NumberOfBatteriesParrallel
		{
			get { return new Guid("70B9B1CC-A5A4-477B-9EBF-CFFDC403EF5D"); }
		}

		public static Guid BatteryVoltage
		{
			get { return new Guid("9A135348-5D55-466C-8444-C8227BBC59FD"); }
		}

		public static Guid NominalPower
		{
			get { return new Guid("366C64C1-2A25-48E1-A3E1-CEF925027248"); }
		}

		public static Guid MaxCharge
		{
			get { return new Guid("861A98D9-43FD-4DE0-9241-3DE319B12EE9"); }
		}

		public static Guid MaxDischarge
		{
			get { return new Guid("961F59C6-EC99-4903-AA8D-E1B4DABA3AFA"); }
		}

		/// <summary>
		/// MaxSoc, MinSoc and SocMin each have a different string, so MinSoc and SocMin, despite
		/// their similar names, return values that compare unequal.
		/// </summary>
		public static Guid MaxSoc
		{
			get { return new Guid("AEF23C6A-51DE-4784-9496-E5B5577EA901"); }
		}

		public static Guid MinSoc
		{
			get { return new Guid("F6CE8EE2-B59A-473F-A65F-A09EEC0ED325"); }
		}

		public static Guid SocMin
		{
			get { return new Guid("77B09F56-12C1-4341-BF26-83BCD4BA3C71"); }
		}

		public static Guid SocBoostStart
		{
			get { return new Guid("159C7A2B-3DAE-4DFA-8CCE-430D32307758"); }
		}

		public static Guid SocBoostEnd
		{
			get { return new Guid("ABA20C1C-6CB2-45BC-9581-E351FDCE7A70"); }
		}

		public static Guid SocFloatStart
		{
			get { return new Guid("9CA057F5-FB75-4D37-BC86-813C48CA5DA8"); }
		}

		public static Guid SocFullEnd
		{
			get { return new Guid("C0CC9E4E-9849-414C-A99F-732DA6A7BCD3"); }
		}

		public static Guid SocEqualEnd
		{
			get { return new Guid("C74EF935-F4F4-4982-94BE-4DC68A846055"); }
		}

		/// <summary>
		/// The three Dauer entries and the two Zyklus entries after them are independent values
		/// with no link in this class.
		/// </summary>
		public static Guid DauerBoost
		{
			get { return new Guid("1606EAA3-0583-47C2-896A-FCB0093E9EB6"); }
		}

		public static Guid DauerFull
		{
			get { return new Guid("F1EA6FF2-5FD3-4E1E-BFE1-8C3AF7CB6ED9"); }
		}

		public static Guid DauerEqualisation
		{
			get { return new Guid("D0969C5F-9419-44BF-A750-451E85C29E72"); }
		}

		public static Guid ZyklusFull
		{
			get { return new Guid("7EE0F5FD-4ABE-42F1-BE7B-8C6B67EA3223"); }
		}

		public static Guid ZyklusEqualisation
		{
			get { return new Guid("74B5DFE3-47D1-4408-AB51-1769AE5905D7"); }
		}

		public static Guid AnzPVModuleGes
		{
			get { return new Guid("37D9F6E0-8D35-47E4-BCF5-A31E8BD15AAB"); }
		}

		public static Guid AnzPVModuleUnverschaltet
		{
			get { return new Guid("E0F39C66-46D2-4541-8294-7766015C66D0"); }
		}

		public static Guid AnzBelegterFL
		{
			get { return new Guid("FE8216F1-0F46-4F88-B6ED-9967329B1AD5"); }
		}

		/// <summary>
		/// A new entry should repeat this shape with a freshly generated string pasted in as text;
		/// calling Guid.NewGuid() inside the getter instead would return a different value on every
		/// read, so no two reads would ever match.
		/// </summary>
		public static Guid MeteoName3D
		{
			get { return new Guid("4170CE37-0345-4380-9A09-1AA1AC57D9BF"); }
		}
	}
}
