using System;

using QuareTix.Common.UnitConversion.Internal;

namespace QuareTix.Common.UnitConversion
{
	/// <summary>
	/// Unit
	/// </summary>
	public partial class Unit
	{
		/// <summary>
		/// Meter.
		/// </summary>
		public static readonly Unit Meter = new Unit ( new Guid ( "7592985a-bf04-4134-ad3b-98df252aca75" ), "Meter", "m", 1, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Kelvin
		/// </summary>
		public static readonly Unit Kelvin = new Unit ( new Guid ( "848cced9-af91-4f6c-989f-89ed66c0a5c1" ), "Kelvin", "K", 1, 0, new Dimension ( @"Temperature,\", ',' ) );
		/// <summary>
		/// Zentimeter
		/// </summary>
		public static readonly Unit Zentimeter = new Unit ( new Guid ( "722e67ca-4636-4b21-a799-062a5ab9929c" ), "Zentimeter", "cm", 0.01, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Celsius
		/// </summary>
		public static readonly Unit Celsius = new Unit ( new Guid ( "8502d729-bb67-405d-9ad5-9ddf70e87386" ), "Celsius", "°C", 1, 273.15, new Dimension ( @"Temperature,\", ',' ) );
		/// <summary>
		/// Millimeter.
		/// </summary>
		public static readonly Unit Millimeter = new Unit ( new Guid ( "96355F13-0BFC-42e0-916A-332A72535D85" ), "Millimeter", "mm", 0.001, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Kilometer
		/// </summary>
		public static readonly Unit Kilometer = new Unit ( new Guid ( "81AF90A3-B11F-46a5-8DCE-5C05C4C9DF28" ), "Kilometer", "km", 1000, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Feet.
		/// </summary>
		public static readonly Unit Feet = new Unit ( new Guid ( "FB3A17E2-48D9-4eaf-93AC-160125BA8426" ), "Feet", "ft", 0.3048, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Inch
		/// </summary>
		public static readonly Unit Inch = new Unit ( new Guid ( "8D10A9DF-6895-454f-9B2E-7179875DE287" ), "Inch", "in", 0.0254, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Yard
		/// </summary>
		public static readonly Unit Yard = new Unit ( new Guid ( "33B9EBD5-851B-46e7-9749-7FB7F2A73656" ), "Yard", "yd", 0.9144, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Mile
		/// </summary>
		public static readonly Unit Mile = new Unit ( new Guid ( "BEF3FDE3-1D8C-4f15-B055-6FB081AA4196" ), "Mile", "mi", 1609.344, 0, new Dimension ( @"Lenght,\", ',' ) );
		/// <summary>
		/// Sekunde
		/// </summary>
		public static readonly Unit Sekunde = new Unit ( new Guid ( "DD2DEE48-01B9-40d5-BEA3-02DDA8C6A6AD" ), "Sekunde", "s", 1, 0, new Dimension ( @"Time,\", ',' ) );
		/// <summary>
		/// Minute
		/// </summary>
		public static readonly Unit Minute = new Unit ( new Guid ( "E6BB3E66-A0DD-42d4-AE32-D151F37140B0" ), "Minute", "min", 60, 0, new Dimension ( @"Time,\", ',' ) );
		/// <summary>
		/// Stunde
		/// </summary>
		public static readonly Unit Stunde = new Unit ( new Guid ( "bce78842-b597-45b9-858f-e660ae34ddcf" ), "Stunde", "h", 3600, 0, new Dimension ( @"Time,\", ',' ) );
		/// <summary>
		/// Wattstunden.
		/// </summary>
		public static readonly Unit Wattstunden = new Unit ( new Guid ( "03EC3A47-9EFF-43ae-A489-2BC367FF196C" ), "Wattstunden", "Wh", 3600, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Kilowattstunde
		/// </summary>
		public static readonly Unit Kilowattstunde = new Unit ( new Guid ( "533A29D0-A1C8-4246-8AFB-37EF1E0F086A" ), "Kilowattstunde", "kWh", 3.6e+6, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Megwattstunden
		/// </summary>
		public static readonly Unit Megwattstunden = new Unit ( new Guid ( "EB0AD745-2B52-4917-98E8-DBA37FD87FC9" ), "Megwattstunden", "MWh", 3.6e+9, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Gigawattstunden
		/// </summary>
		public static readonly Unit Gigawattstunden = new Unit ( new Guid ( "5F4153D2-7DB2-4d65-BCFF-20ADC1C74A35" ), "Gigawattstunden", "GWh", 3.6e+12, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Fahrenheit
		/// </summary>
		public static readonly Unit Fahrenheit = new Unit ( new Guid ( "B91904AC-5A45-44ba-82CA-49B3D4691C6C" ), "Fahrenheit", "°F", 0.55555555, 255.372222, new Dimension ( @"Temperature,\", ',' ) );
		/// <summary>
		/// Jahr
		/// </summary>
		public static readonly Unit Jahr = new Unit ( new Guid ( "5AF37B1C-EDFF-46e4-82F0-9902CD0CBC1A" ), "Jahr", "a", 3.1536e+7, 0, new Dimension ( @"Time,\", ',' ) );
		/// <summary>
		/// Tag
		/// </summary>
		public static readonly Unit Tag = new Unit ( new Guid ( "95017FEF-0111-47a7-8FBE-C890CAAFE2CB" ), "Tag", "d", 86400, 0, new Dimension ( @"Time,\", ',' ) );
		/// <summary>
		/// BTU
		/// </summary>
		public static readonly Unit BTU = new Unit ( new Guid ( "B90276FC-AA22-4270-9B06-81DCCF9F65D5" ), "BTU", "BTU", 1055.05585262, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Watt
		/// </summary>
		public static readonly Unit Watt = new Unit ( new Guid ( "9C7FE4A6-8B32-4ebd-9DFC-84E461028D3F" ), "Watt", "W", 1, 0, new Dimension ( @"Power,\", ',' ) );
		/// <summary>
		/// Kilowatt
		/// </summary>
		public static readonly Unit Kilowatt = new Unit ( new Guid ( "E440B72D-E673-450d-8EDE-7291EDE84927" ), "Kilowatt", "kW", 1000, 0, new Dimension ( @"Power,\", ',' ) );
		/// <summary>
		/// Megawatt
		/// </summary>
		public static readonly Unit Megawatt = new Unit ( new Guid ( "F1024573-6266-41c6-B21A-7AFF294A53D2" ), "Megawatt", "MW", 1e+6, 0, new Dimension ( @"Power,\", ',' ) );
		/// <summary>
		/// Quadratmeter.
		/// </summary>
		public static readonly Unit Quadratmeter = new Unit ( new Guid ( "5A10137D-5362-4cf0-BA0C-AE4111516C20" ), "Quadratmeter", "m²", 1, 0, new Dimension ( @"Surface,\", ',' ) );
		/// <summary>
		/// Schieflastwert
		/// </summary>
		public static readonly Unit Schieflastwert = new Unit ( new Guid ( "77D2AB8E-A21C-42d2-A468-7A7F3F4DF367" ), "Schieflastwert", "‰", 1000, 0, new Dimension ( @"Schieflastwert,\", ',' ) );
		/// <summary>
		/// VoltAmpere
		/// </summary>
		public static readonly Unit VoltAmpere = new Unit ( new Guid ( "01AE6F7F-8DF3-4838-8EC7-7A778ECFC137" ), "Volt-Ampère", "VA", 1, 0, new Dimension ( @"Scheinleistung,\", ',' ) );
		/// <summary>
		/// Prozent
		/// </summary>
		public static readonly Unit Prozent = new Unit ( new Guid ( "077694A4-29F6-4e1d-9E5E-4E662350E7A7" ), "Prozent", "%", 0.01, 0, new Dimension ( @"Percentage,\", ',' ) );
		/// <summary>
		/// Kilowattstunde pro m²
		/// </summary>
		public static readonly Unit KiloWattstundeProQM = new Unit ( new Guid ( "D114DE31-1B02-4a15-907A-11604794E6E2" ), "Kilowattstunde pro m²", "kWh/m²", 3.6e+6, 0, new Dimension ( @"Radiation/Surface,\", ',' ) );
		/// <summary>
		/// Wattstunde pro m²
		/// </summary>
		public static readonly Unit WattstundeProQM = new Unit ( new Guid ( "E248557C-0A44-4647-9365-89D3AE74E824" ), "Wattstunden pro m²", "Wh/m²", 3600, 0, new Dimension ( @"Radiation/Surface,\", ',' ) );
		/// <summary>
		/// Grad
		/// </summary>
		public static readonly Unit Grad = new Unit ( new Guid ( "6DB9D815-6B73-4a8b-B993-B7FBB5115C63" ), "Grad", "°", 0.017453293, 0, new Dimension ( @"Angle,\", ',' ) );
		/// <summary>
		/// Radiant
		/// </summary>
		public static readonly Unit Radiant = new Unit ( new Guid ( "40037FCA-B45C-4da0-B834-E8A3940A1CC6" ), "Radiant", "rad", 1, 0, new Dimension ( @"Angle,\", ',' ) );
		/// <summary>
		/// Watt pro Quadratemeter.
		/// </summary>
		public static readonly Unit WattProQM = new Unit ( new Guid ( "27AA2137-D2CB-4a16-B11F-B6C105194DE7" ), "Watt pro m²", "W/m²", 1, 0, new Dimension ( @"Radiation/Surface,\", ',' ) );
		/// <summary>
		/// Strom
		/// </summary>
		public static readonly Unit Strom = new Unit ( new Guid ( "AA41BF0D-E97D-42fe-A259-C6F3DF2C5F9B" ), "Strom", "I", 1, 0, new Dimension ( @"Electric Current,\", ',' ) );
		/// <summary>
		/// Volt
		/// </summary>
		public static readonly Unit Volt = new Unit ( new Guid ( "B6E381CB-4B62-44e1-9BF3-FCBF0B9CA075" ), "Volt", "V", 1, 0, new Dimension ( @"Voltage,\", ',' ) );
		/// <summary>
		/// Anteil pro Vol
		/// </summary>
		public static readonly Unit AnteilProVolt = new Unit ( new Guid ( "90DD5548-D668-4f6b-8E72-31DC8D17F8A7" ), "Percentage / Volt", "1/V", 1, 0, new Dimension ( @"Voltage Factor,\", ',' ) );
		/// <summary>
		/// Prozent pro 100V
		/// </summary>
		public static readonly Unit ProzentPro100V = new Unit ( new Guid ( "DCBD4C2D-7F8F-42d8-8D94-59F756BB3F16" ), "% / 100V", "%/100V", 1, 0, new Dimension ( @"Voltage Factor pro 100V,\", ',' ) );
		/// <summary>
		/// Strom pro Grad
		/// </summary>
		public static readonly Unit StromProGrad = new Unit ( new Guid ( "F6F71498-5963-41df-ADC6-3891A9E6DBC6" ), "Strom / °", "A/°", 0, 0, new Dimension ( @"Electric Current Coeffcient per °,\", ',' ) );
		/// <summary>
		/// Spannungskoeffizienz - mV
		/// </summary>
		public static readonly Unit Spannungskoeffizient_ = new Unit ( new Guid ( "A8D9BD79-73BF-4d73-A529-4DC4930E1F44" ), "V/1000", "mV", 0.001, 0, new Dimension ( @"Voltage,\", ',' ) );
		/// <summary>
		/// Stromkoeffizient
		/// </summary>
		public static readonly Unit Stromkoeffizient = new Unit ( new Guid ( "0C4B40A7-1439-40be-9D44-BC16780E2A0E" ), "mA/1000", "mA", 0.001, 0, new Dimension ( @"Electric Current,\", ',' ) );
		/// <summary>
		/// Volt pro Grad
		/// </summary>
		public static readonly Unit VoltProGrad = new Unit ( new Guid ( "E8F8D085-9175-4879-BC27-96E581CE7401" ), "Volt/Grad", "V/°", 1, 0, new Dimension ( @"Voltage,\", ',' ) );
		/// <summary>
		/// ProKelvin
		/// </summary>
		public static readonly Unit ProKelvin = new Unit ( new Guid ( "09E5A018-8C81-40fe-AAEE-BA09B956E826" ), "/Kelvin", "/Kelvin", 1, 0, new Dimension ( @"Inverse Temperature,\", ',' ) );
		/// <summary>
		/// Prozent pro Kelvin
		/// </summary>
		public static readonly Unit ProzentProKelvin = new Unit ( new Guid ( "06B565BA-A177-4b67-AA26-EAD80A3AE6D0" ), "%/Kelvin", "%/Kelvin", 100, 0, new Dimension ( @"Percentage pro Kelvin,\", ',' ) );
		/// <summary>
		/// Kapazität in Joule
		/// </summary>
		public static readonly Unit KapazitaetJoule = new Unit ( new Guid ( "4A96654B-A895-417e-AC5F-538EC19D8D1B" ), "Joule", "J", 1, 0, new Dimension ( @"Capacity,\", ',' ) );
		/// <summary>
		/// Kilogramm
		/// </summary>
		public static readonly Unit Kilogramm = new Unit ( new Guid ( "430127b6-7f43-40a9-a361-3cb95cd0db01" ), "Kilogramm", "kg", 1, 0, new Dimension ( @"Mass,\", ',' ) );
		/// <summary>
		/// Wattsekunde pro Kilowattstunde
		/// </summary>
		public static readonly Unit WattsekundeProKilowatt = new Unit ( new Guid ( "8BB40E12-6E18-4C9E-9415-9E34B9311A50" ), "Wattsekunde/Kilowattstunde", "Ws/kWh", 1, 0, new Dimension ( @"Energy consumption/Energy delivered,\", ',' ) );
		/// <summary>
		/// Wattsekunde
		/// </summary>
		public static readonly Unit Wattsekunde = new Unit ( new Guid ( "86AEAE8A-27B2-4E44-8424-D8F041D45720" ), "Wattsekunde", "Ws", 1, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Wattsekunde/m²
		/// </summary>
		public static readonly Unit WattsekundeProQM = new Unit ( new Guid ( "A9BAF3DE-49CB-4e41-8BAB-8812B4EBFC4B" ), "Wattsekunde/m²", "Ws/m²", 1, 0, new Dimension ( @"Insulation,\", ',' ) );
		/// <summary>
		/// Watt Peak
		/// </summary>
		public static readonly Unit WattPeak = new Unit ( new Guid ( "65DBCFA8-0CD8-4842-8860-7B641F5F7F2C" ), "Watt Peak", "Wp", 1, 0, new Dimension ( @"Power,\", ',' ) );
		/// <summary>
		/// Kilowatt Peak
		/// </summary>
		public static readonly Unit KilowattPeak = new Unit ( new Guid ( "83EE3DF2-5019-468d-BC4A-C2BDB3F6094E" ), "Kilowatt Peak", "kWp", 1000, 0, new Dimension ( @"Power,\", ',' ) );
		/// <summary>
		/// Liter
		/// </summary>
		public static readonly Unit Liter = new Unit ( new Guid ( "B5F558CA-005E-41bc-9F6C-48E70C870588" ), "Liter", "l", 0.001, 0, new Dimension ( @"Volume,\", ',' ) );
		/// <summary>
		/// Cubic meter.
		/// </summary>
		public static readonly Unit Kubikmeter = new Unit ( new Guid ( "D5FFD2B9-70D4-4214-8EF1-E106B8A45B29" ), "Cubic meter", "m³", 1, 0, new Dimension ( @"Volume,\", ',' ) );
		/// <summary>
		/// Meter Kelvin pro Watt.
		/// </summary>
		public static readonly Unit MeterKelvinProWatt = new Unit ( new Guid ( "0FB9C643-379A-40e7-BE51-0D929E5C5781" ), "Meter Kelvin/Watt", "m·K/W", 1, 0, new Dimension ( @"Thermal resistivity,\", ',' ) );
		/// <summary>
		/// Watt pro Meter
		/// </summary>
		public static readonly Unit WattProMeter = new Unit ( new Guid ( "A50A2C3F-2D7B-430f-AC22-23B5DAA39D72" ), "Watt/Meter", "W/m", 1, 0, new Dimension ( @"Heat Coefficient,\", ',' ) );

		/// <summary>
		/// Kilogramm pro Kubikmeter.
		/// </summary>
		public static readonly Unit KilogrammProKubikmeter = new Unit ( new Guid ( "33A33AF2-EC11-48df-B969-6D5933B842EB" ), "Kilogramm per Cubic meter", "kg/m³", 1, 0, new Dimension ( @"Heat capacity,\", ',' ) );
		/// <summary>
		/// Watt pro Meterkelvin
		/// </summary>
		public static readonly Unit WattProMeterKelvin = new Unit ( new Guid ( "C68009E2-B2C6-470f-B138-D153A9EE3C02" ), "Watt/Meter Kelvin", "W/m·K", 1, 0, new Dimension ( @"Heat Coefficient,\", ',' ) );
		/// <summary>
		/// Joule Kubikmeter Kelvin
		/// </summary>
		public static readonly Unit JouleProKubikmeterKelvin = new Unit ( new Guid ( "C8FEA209-9D0D-4594-BF31-1D5E114D828C" ), "Joule/Cubic meter Kelvin", "J/m³K", 1, 0, new Dimension ( @"Wärmekapazität,\", ',' ) );
		/// <summary>
		/// Mega Joule Kubikmeter Kelvin
		/// </summary>
		public static readonly Unit MegaJouleProKubikmeterKelvin = new Unit ( new Guid ( "B2F0B415-F5FF-4a95-AE8F-8821D5D11CD3" ), "Megajoule/Cubic meter Kelvin", "MJ/m³K", 1e+6, 0, new Dimension ( @"Wärmekapazität,\", ',' ) );
		/// <summary>
		/// Kubikmeter pro Stunde
		/// </summary>
		public static readonly Unit KubikmeterProStunde = new Unit ( new Guid ( "7C637FAB-E6DD-4B54-A253-131303AB8791" ), "Kubikmeter/Stunde", "m³/h", 0.00027777778, 0, new Dimension ( @"Flow volume,\", ',' ) );
		/// <summary>
		/// Square Feet
		/// </summary>
		public static readonly Unit SquareFeet = new Unit ( new Guid ( "5B6BC9C4-50C6-4d5f-86D0-BFE5E123BC87" ), "Square feet", "sq ft", 0.09290304, 0, new Dimension ( @"Surface,\", ',' ) );
		/// <summary>
		/// Pfund
		/// </summary>
		public static readonly Unit Pfund = new Unit ( new Guid ( "955607BE-3AD6-4ab2-98FE-140A87293194" ), "Pfund", "lb", 0.453592292, 0, new Dimension ( @"Mass,\", ',' ) );
		/// <summary>
		/// Kubikmeter pro Sekunde
		/// </summary>
		public static readonly Unit KubikmeterProSekunde = new Unit ( new Guid ( "2FCD96B8-F874-4E88-BED1-AD6460A6D405" ), "Kubikmeter/Sekunde", "m³/s", 1, 0, new Dimension ( @"Flow volume,\", ',' ) );
		/// <summary>
		/// Liter pro Tag
		/// </summary>
		public static readonly Unit LiterProTag = new Unit ( new Guid ( "454A0A47-AE09-4e0a-8ABB-36327169C33E" ), "Liter/Tag", "l/d", 1.1574e-08, 0, new Dimension ( @"Flow volume,\", ',' ) );
		/// <summary>
		/// US-Gallone
		/// </summary>
		public static readonly Unit Gallone = new Unit ( new Guid ( "32350AFA-50EC-416d-B30E-67DC888F01BB" ), "US-Gallone", "US-gal", 0.003785411784, 0, new Dimension ( @"Volume,\", ',' ) );
		/// <summary>
		/// Liter pro Stunde
		/// </summary>
		public static readonly Unit LiterProStunde = new Unit ( new Guid ( "1B1F467F-B3A4-48d0-A29E-AE0C27DF9C81" ), "Liter/Stunde", "l/h", 2.77777778e-07, 0, new Dimension ( @"Flow volume,\", ',' ) );
		/// <summary>
		/// Joule
		/// </summary>
		public static readonly Unit Joule = new Unit ( new Guid ( "757BA9BF-E8D5-48b0-9E14-D619D6222CBC" ), "Joule", "J", 1, 0, new Dimension ( @"Energy,\", ',' ) );
		/// <summary>
		/// Kilowattstunde pro Kilometer
		/// </summary>
		public static readonly Unit ProKilowattstunde = new Unit ( new Guid ( "73762ED8-6FA7-479c-82E2-0CC6D9232C29" ), "Kilowattstunde/Kilometer", "kWh/km", 2.77777777e-07, 0, new Dimension ( @"Fuel efficiency,\", ',' ) );
		/// <summary>
		/// Dimensionlos
		/// </summary>
		public static readonly Unit Dimensionlos = new Unit ( new Guid ( "F7E209C1-E0FA-48f7-884F-C154C0A1DA75" ), "Dimensionlos", "", 1, 0, new Dimension ( @"Dimensionless,\", ',' ) );
		/// <summary>
		/// JouleProQmKelvin
		/// </summary>
		public static readonly Unit JouleProQmKelvin = new Unit ( new Guid ( "2B360103-A41B-4fe7-BF20-53C9EF45C67B" ), "Joule pro m²*K", "J/m²*K", 1, 0, new Dimension ( @"Heat insulation,\", ',' ) );
		/// <summary>
		/// WattProQmKelvin
		/// </summary>
		public static readonly Unit WattProQmKelvin = new Unit ( new Guid ( "30E8395D-C503-4fa2-A8F8-83936587FAC3" ), "Watt pro m²*K", "W/m²*K", 1, 0, new Dimension ( @"Heat transfer coefficient,\", ',' ) );
		/// <summary>
		/// WattProQmQKelvin
		/// </summary>
		public static readonly Unit WattProQmQKelvin = new Unit ( new Guid ( "0DD5F13B-110F-48e1-A7C0-FFE382E674F4" ), "Watt pro m²*K²", "W/m²*K²", 1, 0, new Dimension ( @"Conductivity,\", ',' ) );
		/// <summary>
		/// Ampersekunde
		/// </summary>
		public static readonly Unit Ampersekunde = new Unit ( new Guid ( "F922742D-F779-4788-96C8-B05E84B7452C" ), "Ampersekunde", "A·s", 1, 0, new Dimension ( @"Electric flow,\", ',' ) );
		/// <summary>
		/// Amperestunde
		/// </summary>
		public static readonly Unit Amperserstunde = new Unit ( new Guid ( "D7AF1B83-A136-4b88-88E2-BCC0AEDC7AFA" ), "Amperestunde", "Ah", 3600, 0, new Dimension ( @"Electric flow,\", ',' ) );
	}
}
