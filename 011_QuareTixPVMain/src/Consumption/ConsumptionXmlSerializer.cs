/*
 * Converts a consumption profile to and from an XElement. Metadata becomes child elements, and the
 * values are stored as raw doubles, GZip-compressed and Base64-encoded in "data". The two
 * extension methods mirror each other, so element names and the byte layout must match on both
 * sides. On reading, the number of decompressed bytes is capped at NoOfValues × 8.
 */
namespace QuareTix.PV.Main.Consumption
{
    using System;
    using System.IO;
    using System.IO.Compression;
    using System.Xml.Linq;
    using QuareTix.Common;

    public static class ConsumptionXmlSerializer
    {

        /// <summary>
        /// Each double takes 8 bytes; buffer sizes are derived from this in both directions.
        /// </summary>
        private const int BYTESPERDOUBLE = 8;

        #region Methods

        public static XElement Consumption2CalcToXml(
            this Consumption2Calc anObj)
        {
            using (MemoryStream memStream = new MemoryStream())
            {
                //1.) Compress the Data
                //compression
                double[] rawData = anObj.Values.ToArray();
                int rawLength = rawData.Length * BYTESPERDOUBLE;
                byte[] buffer = new byte[rawLength];

                // BlockCopy copies the doubles' in-memory bytes, so the byte order is the
                // machine's own. The reader reverses this with the same BlockCopy.
                Buffer.BlockCopy(rawData, 0, buffer, 0, rawLength);

                using (GZipStream zipStream = new GZipStream(memStream, CompressionMode.Compress))
                {
                    zipStream.Write(buffer, 0, buffer.Length);
                    // Closing flushes the last compressed block into memStream. ToArray still
                    // works on a closed MemoryStream.
                    zipStream.Close();
                }

                //2.) Build the XML
                byte[] InBuf = memStream.ToArray();

                // "values" holds the NoOfValues property, not the data, and it is not checked
                // against the array length.
                XElement XmlCons = new XElement("consumption",
                    new XElement("version", anObj.Version),
                    new XElement("updated", anObj.UpdatedAt.ToInvariantDate()),
                    new XElement("total", anObj.TotalConsumption),
                    new XElement("values", anObj.NoOfValues),
                    new XElement("noOfDays", anObj.NoOfDays),
                    new XElement("name", anObj.Name),
                    new XElement("userdefined", anObj.IsUserDefined.ToInvString()),
                    new XElement("intervall", anObj.Intervall.ToString()),
                    new XElement("id", anObj.Id.ToString()),
                    new XElement("data", Convert.ToBase64String(InBuf))
                    );
                return XmlCons;
            }
        }

        public static Consumption2Calc XmlToConsumption2Calc(this XElement xElement)
        {
            Consumption2Calc cons = new Consumption2Calc();

            // A missing element makes Element return null, and reading .Value then throws
            // NullReferenceException.
            cons.Version = xElement.Element("version").Value.ToInt();
            cons.UpdatedAt = xElement.Element("updated").Value.ToDateTime();
            cons.TotalConsumption = xElement.Element("total").Value.ToDouble();
            cons.NoOfValues = xElement.Element("values").Value.ToInt();
            cons.NoOfDays = xElement.Element("noOfDays").Value.ToInt();
            cons.Name = xElement.Element("name").Value;
            cons.IsUserDefined = xElement.Element("userdefined").Value.ToBool();
            cons.Intervall = xElement.Element("intervall").Value.ToInt();
            cons.Id = new Guid(xElement.Element("id").Value);
            cons.Values = new Verbrauchsliste(false);


            // Counts above 268,435,455 (int.MaxValue / 8) are rejected so the byte length fits an
            // int.
            if (cons.NoOfValues < 0 || cons.NoOfValues > int.MaxValue / BYTESPERDOUBLE)
            {
                throw new InvalidDataException("The number of consumption values is out of range.");
            }

            byte[] InBuf = Convert.FromBase64String(xElement.Element("data").Value);
            using (MemoryStream outms = new MemoryStream(InBuf, 0, InBuf.Length))
            {
                using (GZipStream gzStream = new GZipStream(outms, CompressionMode.Decompress))
                using (MemoryStream decompressed = new MemoryStream())
                {
                    long expectedLength = (long)cons.NoOfValues * BYTESPERDOUBLE;
                    byte[] chunk = new byte[81920];
                    int bytesRead;
                    // Reads in 80 KB chunks until the expected byte count is reached or the stream
                    // ends. Each read is limited to the bytes still missing, so surplus data is
                    // ignored.
                    while (decompressed.Length < expectedLength && (bytesRead = gzStream.Read(chunk, 0, (int)Math.Min(chunk.Length, expectedLength - decompressed.Length))) > 0)
                    {
                        decompressed.Write(chunk, 0, bytesRead);
                    }
                    // Only whole doubles are converted: 20 bytes give 2 values, and a short stream
                    // yields fewer values than NoOfValues. GetBuffer may be longer than Length, so
                    // the copy is bounded by valueCount.
                    int valueCount = (int)(decompressed.Length / BYTESPERDOUBLE);
                    double[] converted = new double[valueCount];
                    Buffer.BlockCopy(decompressed.GetBuffer(), 0, converted, 0, valueCount * BYTESPERDOUBLE);

                    foreach (double values in converted)
                    {
                        cons.Values.Add(values);
                    }
                }

                return cons;
            }

        }

        #endregion

    }
}
