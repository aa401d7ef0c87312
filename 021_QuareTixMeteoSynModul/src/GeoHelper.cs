/*
 * Converts coordinates between decimal degrees and text forms that pack degrees and minutes, and
 * maps two-letter country codes to three-letter ones. DecimalToGeoGrad builds compact digit
 * strings such as 4730, which the hemisphere wrappers suffix with N, S, E or W, and
 * StringToCoordinates reads such five-character strings back. GetDecimalToGradString writes a
 * degrees.minutes text such as 47.30 for the data file headers, and GradToDouble parses that form,
 * optionally with seconds, back to a decimal value.
 */
using System;
using System.Collections.Generic;
using System.Globalization;

namespace QuareTix.MeteoSynModul
{
    public class GeoHelper
    {
        /// <summary>
        /// Passes the absolute value on, so the sign only chooses the suffix: 47.5 gives 4730N and
        /// -7.5 gives 0730S; zero counts as N.
        /// </summary>
        public static string DecimalToBreitengrad(double geo)
        {
            if (geo>=0.0)
            {
               return DecimalToGeoGrad(geo)+ "N";
            }
            return DecimalToGeoGrad(geo*-1) + "S";
            
            
        }

        public static string DecimalToGeoGrad(double geo)
        {
            // Both wrappers pass a non-negative value; for a negative one Floor rounds away from
            // zero, so -7.5 would give 8.
            double grad = Math.Abs(Math.Floor(geo));
            // The fractional degree times 0.6 is the minutes divided by 100: a fraction of 0.5
            // gives 0.3, that is 30 minutes.
            double minuten = (geo - Math.Floor(geo)) * 0.6;

            string suffix, prefix, minute;
            // The decimal cast keeps at most 15 significant digits, then times 100 and Floor give
            // whole minutes, so 0.3 becomes 30 and any seconds are dropped.
            double secMinutes = (double)Math.Floor((decimal)minuten * 100);
            minute = secMinutes.ToString(CultureInfo.InvariantCulture);
            // suffix goes before the minutes and pads them to two digits, and prefix pads the
            // degrees: 7.5 gives 0, 7, nothing and 30, so 0730. Degrees of 100 or more take three
            // digits, so 123.5 gives 12330.
            suffix = secMinutes < 10 ? "0" : string.Empty;
            prefix = grad < 10 ? "0" : string.Empty;
            var geoGrad=prefix+grad + suffix + minute;
            return geoGrad;
        }

        /// <summary>
        /// Like DecimalToBreitengrad, with E for zero and positive values and W for negative ones:
        /// 8.25 gives 0815E and -8.25 gives 0815W.
        /// </summary>
        public static string DecimalToLaengengrad(double geo)
        {
            if (geo>=0.0)
            {
                return DecimalToGeoGrad(geo) + "E";
            }
            return DecimalToGeoGrad(geo*-1) + "W";
        }

        /// <summary>
        /// Produces the degrees.minutes text of the data file header: the first two decimal digits
        /// are read as hundredths of a degree, and times 0.6 they give the minutes. 47.5 gives
        /// 47.30, 8.25 gives 8.15, 47.1 gives 47.06 and -7.5 gives -7.30; digits after the second
        /// decimal are ignored, and the degrees are not padded.
        /// </summary>
        public static string GetDecimalToGradString(double coord)
        {
            // The small offset, away from zero, keeps a value such as 47.5 from reading as 47.4999;
            // the format always writes a decimal point, so list[1] exists.
            coord = coord + (coord < 0 ? -0.00001 : 0.00001);

            string[] list = coord.ToString("0.0###############", CultureInfo.InvariantCulture).Split('.');
            // Pads a single fraction digit so that Substring(0, 2) below has two characters to
            // read.
            if (list[1].Length == 1)
            {
                list[1] = list[1] + "0";
            }
            // Only the integer part of the product becomes the minutes: 55 gives 33, and 33 gives
            // 19.8, which is kept as 19.
            string[] mlist = (Convert.ToInt16(list[1].Substring(0, 2)) * 0.6).ToString(CultureInfo.InvariantCulture).Split('.');
            // Pads minutes below ten, so 6 becomes 06.
            if (mlist[0].Length == 1)
            {
                mlist[0] = "0" + mlist[0];
            }

            return string.Format("{0}.{1}", list[0], mlist[0]);

        }
        /// <summary>
        /// Parses the degrees.minutes text that GetDecimalToGradString writes, optionally with
        /// seconds after the minute digits: 47.30 gives 47 + 30/60 = 47.5, 47.3 is read as 47.30,
        /// and 47.3015 adds 15/3600 for about 47.5042. The input must contain a point, because
        /// list[1] is read without a check.
        /// </summary>
        public static double GradToDouble(string input)
        {

            string[] list = input.Split('.');
            // Degrees are taken as positive, and the sign comes at the end from a leading minus,
            // so -7.30 gives -7.5 and -0.30 still gives -0.5.
            double grad = Math.Abs(Convert.ToDouble(list[0], CultureInfo.InvariantCulture));
            if (list[1].Length == 1)
            {
                list[1] = list[1] + "0";
            }
            string minuten = list[1].Substring(0, 2);
            double minute = Convert.ToDouble(minuten) / 60;
            double sekunde = 0;
            // Every digit after the minute pair counts toward the seconds, so 47.30155 adds
            // 155/3600.
            if (list[1].Length > 2)
            {
                string sekunden = list[1].Substring(2, list[1].Length - 2);
                sekunde = Convert.ToDouble(sekunden) / 3600;
            }
            int vorzeichen = 1;
            if (input.StartsWith("-"))
            {
                vorzeichen = -1;
            }
            return vorzeichen * (grad + minute + sekunde);

        }

        /// <summary>
        /// Maps a two-letter country code to its three-letter form, such as CH to CHE and DE to
        /// DEU, and returns an empty string for any code not in the table. The lookup is
        /// case-sensitive, so ch finds nothing, and a null code makes TryGetValue throw
        /// ArgumentNullException. The table is rebuilt on every call, and adding the same key twice
        /// would make Add throw ArgumentException.
        /// </summary>
        public static string Iso2ToIso3(string iso2)
        {
            var dictionary = new Dictionary<string, string>();
            dictionary.Add("AW","ABW");
            dictionary.Add("AF","AFG");
            dictionary.Add("AO","AGO");
            dictionary.Add("AI","AIA");
            dictionary.Add("AX","ALA");
            dictionary.Add("AL","ALB");
            dictionary.Add("AD","AND");
            dictionary.Add("AN","ANT");
            dictionary.Add("AE","ARE");
            dictionary.Add("AR","ARG");
            dictionary.Add("AM","ARM");
            dictionary.Add("AS","ASM");
            dictionary.Add("AQ","ATA");
            dictionary.Add("TF","ATF");
            dictionary.Add("AG","ATG");
            dictionary.Add("AU","AUS");
            dictionary.Add("AT","AUT");
            dictionary.Add("AZ","AZE");
            dictionary.Add("BI","BDI");
            dictionary.Add("BE","BEL");
            dictionary.Add("BJ","BEN");
            dictionary.Add("BF","BFA");
            dictionary.Add("BD","BGD");
            dictionary.Add("BG","BGR");
            dictionary.Add("BH","BHR");
            dictionary.Add("BS","BHS");
            dictionary.Add("BA","BIH");
            dictionary.Add("BL","BLM");
            dictionary.Add("BY","BLR");
            dictionary.Add("BZ","BLZ");
            dictionary.Add("BM","BMU");
            dictionary.Add("BO","BOL");
            dictionary.Add("BR","BRA");
            dictionary.Add("BB","BRB");
            dictionary.Add("BN","BRN");
            dictionary.Add("BT","BTN");
            dictionary.Add("BV","BVT");
            dictionary.Add("BW","BWA");
            dictionary.Add("CF","CAF");
            dictionary.Add("CA","CAN");
            dictionary.Add("CC","CCK");
            dictionary.Add("CH","CHE");
            dictionary.Add("CL","CHL");
            dictionary.Add("CN","CHN");
            dictionary.Add("CI","CIV");
            dictionary.Add("CM","CMR");
            dictionary.Add("CD","COD");
            dictionary.Add("CG","COG");
            dictionary.Add("CK","COK");
            dictionary.Add("CO","COL");
            dictionary.Add("KM","COM");
            dictionary.Add("CV","CPV");
            dictionary.Add("CR","CRI");
            dictionary.Add("CU","CUB");
            dictionary.Add("CX","CXR");
            dictionary.Add("KY","CYM");
            dictionary.Add("CY","CYP");
            dictionary.Add("CZ","CZE");
            dictionary.Add("DE","DEU");
            dictionary.Add("DJ","DJI");
            dictionary.Add("DM","DMA");
            dictionary.Add("DK","DNK");
            dictionary.Add("DO","DOM");
            dictionary.Add("DZ","DZA");
            dictionary.Add("EC","ECU");
            dictionary.Add("EG","EGY");
            dictionary.Add("ER","ERI");
            dictionary.Add("EH","ESH");
            dictionary.Add("ES","ESP");
            dictionary.Add("EE","EST");
            dictionary.Add("ET","ETH");
            dictionary.Add("FI","FIN");
            dictionary.Add("FJ","FJI");
            dictionary.Add("FK","FLK");
            dictionary.Add("FR","FRA");
            dictionary.Add("FO","FRO");
            dictionary.Add("FM","FSM");
            dictionary.Add("GA","GAB");
            dictionary.Add("GB","GBR");
            dictionary.Add("GE","GEO");
            dictionary.Add("GG","GGY");
            dictionary.Add("GH","GHA");
            dictionary.Add("GI","GIB");
            dictionary.Add("GN","GIN");
            dictionary.Add("GP","GLP");
            dictionary.Add("GM","GMB");
            dictionary.Add("GW","GNB");
            dictionary.Add("GQ","GNQ");
            dictionary.Add("GR","GRC");
            dictionary.Add("GD","GRD");
            dictionary.Add("GL","GRL");
            dictionary.Add("GT","GTM");
            dictionary.Add("GF","GUF");
            dictionary.Add("GU","GUM");
            dictionary.Add("GY","GUY");
            dictionary.Add("HK","HKG");
            dictionary.Add("HM","HMD");
            dictionary.Add("HN","HND");
            dictionary.Add("HR","HRV");
            dictionary.Add("HT","HTI");
            dictionary.Add("HU","HUN");
            dictionary.Add("ID","IDN");
            dictionary.Add("IM","IMN");
            dictionary.Add("IN","IND");
            dictionary.Add("IO","IOT");
            dictionary.Add("IE","IRL");
            dictionary.Add("IR","IRN");
            dictionary.Add("IQ","IRQ");
            dictionary.Add("IS","ISL");
            dictionary.Add("IL","ISR");
            dictionary.Add("IT","ITA");
            dictionary.Add("JM","JAM");
            dictionary.Add("JE","JEY");
            dictionary.Add("JO","JOR");
            dictionary.Add("JP","JPN");
            dictionary.Add("KZ","KAZ");
            dictionary.Add("KE","KEN");
            dictionary.Add("KG","KGZ");
            dictionary.Add("KH","KHM");
            dictionary.Add("KI","KIR");
            dictionary.Add("KN","KNA");
            dictionary.Add("KR","KOR");
            dictionary.Add("KW","KWT");
            dictionary.Add("LA","LAO");
            dictionary.Add("LB","LBN");
            dictionary.Add("LR","LBR");
            dictionary.Add("LY","LBY");
            dictionary.Add("LC","LCA");
            dictionary.Add("LI","LIE");
            dictionary.Add("LK","LKA");
            dictionary.Add("LS","LSO");
            dictionary.Add("LT","LTU");
            dictionary.Add("LU","LUX");
            dictionary.Add("LV","LVA");
            dictionary.Add("MO","MAC");
            dictionary.Add("MF","MAF");
            dictionary.Add("MA","MAR");
            dictionary.Add("MC","MCO");
            dictionary.Add("MD","MDA");
            dictionary.Add("MG","MDG");
            dictionary.Add("MV","MDV");
            dictionary.Add("MX","MEX");
            dictionary.Add("MH","MHL");
            dictionary.Add("MK","MKD");
            dictionary.Add("ML","MLI");
            dictionary.Add("MT","MLT");
            dictionary.Add("MM","MMR");
            dictionary.Add("ME","MNE");
            dictionary.Add("MN","MNG");
            dictionary.Add("MP","MNP");
            dictionary.Add("MZ","MOZ");
            dictionary.Add("MR","MRT");
            dictionary.Add("MS","MSR");
            dictionary.Add("MQ","MTQ");
            dictionary.Add("MU","MUS");
            dictionary.Add("MW","MWI");
            dictionary.Add("MY","MYS");
            dictionary.Add("YT","MYT");
            dictionary.Add("NA","NAM");
            dictionary.Add("NC","NCL");
            dictionary.Add("NE","NER");
            dictionary.Add("NF","NFK");
            dictionary.Add("NG","NGA");
            dictionary.Add("NI","NIC");
            dictionary.Add("NU","NIU");
            dictionary.Add("NL","NLD");
            dictionary.Add("NO","NOR");
            dictionary.Add("NP","NPL");
            dictionary.Add("NR","NRU");
            dictionary.Add("NZ","NZL");
            dictionary.Add("OM","OMN");
            dictionary.Add("PK","PAK");
            dictionary.Add("PA","PAN");
            dictionary.Add("PN","PCN");
            dictionary.Add("PE","PER");
            dictionary.Add("PH","PHL");
            dictionary.Add("PW","PLW");
            dictionary.Add("PG","PNG");
            dictionary.Add("PL","POL");
            dictionary.Add("PR","PRI");
            dictionary.Add("KP","PRK");
            dictionary.Add("PT","PRT");
            dictionary.Add("PY","PRY");
            dictionary.Add("PS","PSE");
            dictionary.Add("PF","PYF");
            dictionary.Add("QA","QAT");
            dictionary.Add("RE","REU");
            dictionary.Add("RO","ROU");
            dictionary.Add("RU","RUS");
            dictionary.Add("RW","RWA");
            dictionary.Add("SA","SAU");
            dictionary.Add("SD","SDN");
            dictionary.Add("SN","SEN");
            dictionary.Add("SG","SGP");
            dictionary.Add("GS","SGS");
            dictionary.Add("SH","SHN");
            dictionary.Add("SJ","SJM");
            dictionary.Add("SB","SLB");
            dictionary.Add("SL","SLE");
            dictionary.Add("SV","SLV");
            dictionary.Add("SM","SMR");
            dictionary.Add("SO","SOM");
            dictionary.Add("PM","SPM");
            dictionary.Add("RS","SRB");
            dictionary.Add("ST","STP");
            dictionary.Add("SR","SUR");
            dictionary.Add("SK","SVK");
            dictionary.Add("SI","SVN");
            dictionary.Add("SE","SWE");
            dictionary.Add("SZ","SWZ");
            dictionary.Add("SC","SYC");
            dictionary.Add("SY","SYR");
            dictionary.Add("TC","TCA");
            dictionary.Add("TD","TCD");
            dictionary.Add("TG","TGO");
            dictionary.Add("TH","THA");
            dictionary.Add("TJ","TJK");
            dictionary.Add("TK","TKL");
            dictionary.Add("TM","TKM");
            dictionary.Add("TL","TLS");
            dictionary.Add("TO","TON");
            dictionary.Add("TT","TTO");
            dictionary.Add("TN","TUN");
            dictionary.Add("TR","TUR");
            dictionary.Add("TV","TUV");
            dictionary.Add("TW","TWN");
            dictionary.Add("TZ","TZA");
            dictionary.Add("UG","UGA");
            dictionary.Add("UA","UKR");
            dictionary.Add("UM","UMI");
            dictionary.Add("UY","URY");
            dictionary.Add("US","USA");
            dictionary.Add("UZ","UZB");
            dictionary.Add("VA","VAT");
            dictionary.Add("VC","VCT");
            dictionary.Add("VE","VEN");
            dictionary.Add("VG","VGB");
            dictionary.Add("VI","VIR");
            dictionary.Add("VN","VNM");
            dictionary.Add("VU","VUT");
            dictionary.Add("WF","WLF");
            dictionary.Add("WS","WSM");
            dictionary.Add("YE","YEM");
            dictionary.Add("ZA","ZAF");
            dictionary.Add("ZM","ZMB");
            dictionary.Add("ZW","ZWE");

           string result;
           // On a miss TryGetValue leaves result null, so an empty string is returned in its
           // place.
           bool ok = dictionary.TryGetValue(iso2, out result);
           if (!ok)
           {
               return string.Empty;
           }
           return result;
        }

        /// <summary>
        /// Reads the five-character form that DecimalToBreitengrad writes: two degree digits, two
        /// minute digits and a hemisphere letter. 4730N gives 47 + 30/60 = 47.5 and 0815W gives
        /// -8.25, and O counts like E.
        /// </summary>
        public static double StringToCoordinates(string coordinate)
        {

            // Both parts keep 999.0 for any length other than five, so such input returns 1998.0;
            // a three-digit longitude from DecimalToLaengengrad, such as 12330E, has six
            // characters and falls into this case.
            double koordinate_min=999.0, koordinate_deg=999.0;
            int hemisphere = 1;
            var dic=new Dictionary<string, int>();
            dic.Add("N", 1);
            dic.Add("S", -1);
            dic.Add("W", -1);
            dic.Add("E", 1);
            dic.Add("O", 1);

            if (coordinate.Length ==5)
            {
                 koordinate_deg =Convert.ToDouble(coordinate.Substring(0, 2));
                 koordinate_min = Convert.ToDouble(coordinate.Substring(2, 2)) / 60;
                  // A letter not in dic makes TryGetValue set hemisphere to 0, so the result is 0
                  // whatever the digits; the lookup is case-sensitive, so n counts as unknown.
                  dic.TryGetValue(coordinate.Substring(4,1),out hemisphere);

            }

            return hemisphere * (koordinate_deg + koordinate_min);
        }
    }
}
