/*
 * Reads a binary file of fixed-layout PV module records and turns each record into a
 * Pvsol20PvModul. The constructor only stores the path. Read opens the file when enumeration
 * begins and yields one module per record, so the stream stays open until the caller finishes or
 * disposes the enumerator. Text fields go through TrimField and six-byte reals through ReadReal48,
 * and the reads must stay in this exact order because each one advances the stream.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB.Version20
{
    public class Binary20Reader
    {
        private string FileName { get; set; }

        public Binary20Reader(string fileName)
        {
            this.FileName = fileName;
        }

        public IEnumerable<Pvsol20PvModul> Read()
        {
            // Open throws for a missing file instead of creating it; the file is only read.
            using (var fileStream = new FileStream(this.FileName, FileMode.Open,
                                       FileAccess.Read))
            {
                var binaryReader = new BinaryReader(fileStream, Encoding.ASCII);
                // A two-byte unsigned count leads the file, so at most 65535 records are read; a
                // count of zero yields an empty sequence.
                ushort recordCount = binaryReader.ReadUInt16();
                for (int recordIndex = 0; recordIndex < recordCount; recordIndex++)
                {
                    Pvsol20PvModul module = new Pvsol20PvModul();
                    string headerText;

                    // With ASCII encoding each char takes one byte, so the fixed field widths here
                    // (256, 101, 51) are byte counts.
                    headerText = new string(binaryReader.ReadChars(256));

                    headerText = this.TrimField(headerText);

                    // The Guid constructor throws if the trimmed text is not a GUID, which ends
                    // the enumeration.
                    module.Id = new Guid(headerText);
                    module.Kennung = this.TrimField(new string(binaryReader.ReadChars(101)));
                    module.VersionDatensatz = binaryReader.ReadInt16();
                    module.HerstellerId = new Guid(this.TrimField(new string(binaryReader.ReadChars(51))));
                    module.Typ = this.TrimField(new string(binaryReader.ReadChars(51)));

                    // The manufacturer name is the part of Kennung before Typ, minus one separator
                    // character: Kennung "ABC X100" with Typ "X100" gives index 4, and Remove(3)
                    // leaves "ABC". If Typ is absent, empty or at position 0, HerstellerName stays
                    // unset.
                    var typeIndex = module.Kennung.IndexOf(module.Typ);

                    if (typeIndex > 0)
                    {
                        module.HerstellerName = module.Kennung.Remove(typeIndex - 1); ;
                    }

                    module.P_Nenn = this.ReadReal48(binaryReader.ReadBytes(6))*1000;

                    module.ETAstc = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.hoehe = this.ReadReal48(binaryReader.ReadBytes(6))*1000;
                    module.breite = this.ReadReal48(binaryReader.ReadBytes(6))*1000;

                    module.ShortCircuitCurrent = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.OpenCircuitVoltage = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.UocTempDelta = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.dIscdT = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.Umpp = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.Impp = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.UmaxSys = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.TTeillast_str = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.TTeillast_temp = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.TTeillast_i0 = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.TTeillast_u0 = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.TTeillast_impptl = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.TTeillast_umpptl = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.alpha = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.epsilon = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.ModMasse = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.ModKap = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.Winkelk = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.EtaPerDegree = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.toleranzpositiv = this.ReadReal48(binaryReader.ReadBytes(6));
                    module.toleranznegativ = this.ReadReal48(binaryReader.ReadBytes(6));

                    module.zelltyp = binaryReader.ReadInt16();

                    module.dUocdTinProz = binaryReader.ReadBoolean();
                    module.dIscdTinProz = binaryReader.ReadBoolean();
                    module.lieferbar = binaryReader.ReadBoolean();
                    module.IstStandardteillastverhalten = binaryReader.ReadBoolean();
                    module.NurTrafoWR = binaryReader.ReadBoolean();

                    module.ErhoehunLeerlaufProzent = binaryReader.ReadDouble();


                    module.Tiefe = this.ReadReal48(binaryReader.ReadBytes(6))*1000;

                    module.Rahmenbreite = this.ReadReal48(binaryReader.ReadBytes(6));

                    // Only a positive frame width is scaled, so zero and negative values keep
                    // their decoded value.
                    if (module.Rahmenbreite > 0)
                    {
                        module.Rahmenbreite = module.Rahmenbreite*1000;
                    }


                    module.AnzahlZellen = binaryReader.ReadInt32();
                    module.AnzahlDioden = binaryReader.ReadInt32();
                    module.IstZellverschaltungSenkrecht = binaryReader.ReadBoolean();
                    module.VersionDB = binaryReader.ReadInt16();
                    // The remaining 178 bytes of each record are skipped so the next record starts
                    // at the right offset.
                    binaryReader.ReadBytes(178);
                    yield return module;
                }
            }
        }

        private string TrimField(string c)
        {
            // Drops the first character, then every NUL, then surrounding whitespace; a field
            // "\x05X100\0\0" becomes "X100". An empty string makes Remove throw.
            return c.Remove(0, 1).Replace("\0", string.Empty).Trim();
        }

        private double ReadReal48(byte[] c)
        {
            // Decodes a six-byte real: byte 0 is the exponent biased by 129, bytes 1 to 5 hold the
            // mantissa with an implied leading 1, and the top bit of byte 5 is the sign; an
            // exponent byte of 0 means zero.
            if (c[0] == 0)
            {
                return 0;
            }
            double e = c[0] - 129;
            double f = 0;
            // Each pass adds a byte and divides by 256, so byte 1 ends up least significant; then
            // the low seven bits of byte 5 are added and the whole is divided by 128.
            for (int g = 1; g < 5; g++)
            {
                f += c[g];
                f *= 0.00390625;
            }
            f += (c[5] & 127);
            f *= 0.0078125;
            f += 1;
            if ((c[5] & 128) == 128)
            {
                f = -f;
            }
            // Example: bytes 130,0,0,0,0,0 give e = 1 and f = 1, so the result is 2; with byte 5
            // set to 128 it is -2.
            f = f*Math.Pow(2, e);
            return f;
        }
    }
}
