using System;
using System.ComponentModel;
using System.IO;
using System.Globalization;
using System.Security.Cryptography;
using System.Xml;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5 {
    /// <summary>
    /// Represents an individual NetworkLicenseCertificate. The constructor generates a new RSA keypair that is used in the XML.
    /// </summary>
    public class NetworkLicenseCertificate : ICloneable {
        internal const Int32 MaxSupportedVersion = 3;
        internal static readonly Byte[] PublicExponent = new Byte[] { 0x01, 0x00, 0x01 };

        internal RSAParameters KeyParameters;
        internal DateTime ExpirationDate;
        internal String LicenseId;
        internal String Licensee;
        internal Int32 maxMachines;
        internal String SignatureValue;
        internal Int32 FormatVersion;

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkLicenseCertificate"/> class. This generates a new RSA keypair.
        /// </summary>
        public NetworkLicenseCertificate() {
            Version = MaxSupportedVersion;

            Id = Guid.NewGuid().ToString("N");

            RSACryptoServiceProvider rsa = GenerateRSA(KeyParameters, null) as RSACryptoServiceProvider;
			
			try {
				KeyParameters = rsa.ExportParameters(true);
			}
			finally {
				if (rsa != null) {
					rsa.Dispose();
				}
			}

            Expires = DateTime.MinValue;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkLicenseCertificate"/> class.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public NetworkLicenseCertificate(XmlReader reader) {
            ReadFromXml(reader);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkLicenseCertificate"/> class.
        /// </summary>
        /// <param name="stream">The stream.</param>
        public NetworkLicenseCertificate(Stream stream) {
            if (stream == null) {
                throw new ArgumentNullException("stream");
            }

			using (XmlTextReader reader = new XmlTextReader(stream)) {
				reader.XmlResolver = null;
				ReadFromXml(reader);
			}
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkLicenseCertificate"/> class.
        /// </summary>
        /// <param name="filename">The filename.</param>
        public NetworkLicenseCertificate(String filename) {
            if (filename == null || filename.Length == 0) {
                throw new ArgumentNullException("filename");
            }

            using (XmlTextReader reader = new XmlTextReader(new FileStream(filename, FileMode.Open))) {
			    reader.XmlResolver = null;
			    ReadFromXml(reader);
            }
        }

        /// <summary>
        /// Gets or sets the id.
        /// </summary>
        /// <value>The id.</value>
        public String Id {
            get { return LicenseId; }
            private set { LicenseId = value; }
        }

        /// <summary>
        /// Gets or sets the name of the person to whom this Network License is issued.
        /// </summary>
        /// <value>The name of the person to whom this Network License is issued.</value>
        public String IssuedTo { 
            get { return Licensee; }
            set { Licensee = value; }
        }

        /// <summary>
        /// Gets or sets the number of maximum machines for which this Network License is valid.
        /// </summary>
        /// <value>The max machines.</value>
        public Int32 MaxMachines { 
            get { return maxMachines; }
            set { maxMachines = value; }
        }

        /// <summary>
        /// Gets or sets the expiry date of this Network License, if applicable. If no expiry date is specified, this License does not expire.
        /// </summary>
        /// <value>The expires.</value>
        public DateTime Expires { 
            get { return ExpirationDate; }

            set {
                if (value != DateTime.MinValue) {
                    value = value.ToUniversalTime();
                }

                ExpirationDate = value;
            }
        }

        /// <summary>
        /// Gets or sets the signature. Be careful when using this, it is used internally and setting this will likely corrupt the data in this license.
        /// </summary>
        /// <value>The signature.</value>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public String Signature {
            get { return SignatureValue; }
            set { SignatureValue = value; }
        }

        /// <summary>
        /// Gets the version.
        /// </summary>
        /// <value>The version.</value>
        public Int32 Version {
            get { return FormatVersion; }
            private set { FormatVersion = value; }
        }

        /// <summary>
        /// Returns a new network license certificate that expires on 1/1/2006
        /// </summary>
        /// <returns></returns>
        public static NetworkLicenseCertificate GetTestCertificate() {
			using (XmlReader reader = new XmlTextReader("<Nlm5><Version>3</Version><Expires>Mon, 01 Jan 2006 00:00:00 GMT</Expires><Id>Test Certificate</Id><IssuedTo>Test User</IssuedTo><Public><Address>iiEDrEseo46yc2JedsE8iSeTnYiCijfiZE+zNkmRDeLiz1rVEmxCKZzEjnDe8u9YtcR9tOtVDMXr4Zc6wAYyAw==</Address><Exponent>AQAB</Exponent></Public></Nlm5>", XmlNodeType.Element, null)) {
				return new NetworkLicenseCertificate(reader);
			}
        }

        /// <summary>
        /// Writes this object as an Nlm5 element into the specified XMLWriter.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="includePrivate">if set to <c>true</c> [include private].</param>
        public void WriteToXml(XmlWriter writer, Boolean includePrivate) {
            WriteToXml(writer, includePrivate, false);
        }

        /// <summary>
        /// Writes to XML.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="includePrivate">if set to <c>true</c> [include private].</param>
        /// <param name="forSigning">if set to <c>true</c> [for signing].</param>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public void WriteToXml(XmlWriter writer, Boolean includePrivate, Boolean forSigning) {
            if (writer == null) {
				throw new ArgumentNullException("writer");
            }

			writer.WriteStartElement("Nlm5");
            writer.WriteElementString("Version", Version.ToString());
			writer.WriteElementString("Id", Id);
			
			if (MaxMachines > 0) {
				writer.WriteElementString("MaxMachines", MaxMachines.ToString());
			}

			if (!forSigning && Signature != null) {
				writer.WriteElementString("Signature", Signature);
			}
			
			if (IssuedTo != null) {
				writer.WriteElementString("IssuedTo", IssuedTo);
			}
			
			if (ExpirationDate > DateTime.MinValue) {
				writer.WriteElementString("Expires", Expires.ToString("r"));
			}

			WriteRSA(writer, KeyParameters, "Public", includePrivate);
			writer.WriteEndElement();
        }

        /// <summary>
        /// Reads an instance of a NetworkLicenseCertificate from the XmlReader. This object will correctly support recalling ReadFromXml on the XmlReader
        /// to read another instance.
        /// </summary>
        /// <param name="reader">The reader.</param>
        public void ReadFromXml(XmlReader reader) {
            String str;
            if (reader == null) {
				throw new ArgumentNullException("reader");
            }

            reader.MoveToContent();

			String version = reader.ReadElementString("Version");

			if (version == null) {
				reader.Skip();
				return;
			}

			Version = Int32.Parse(version);

            if (Version > MaxSupportedVersion) {
                reader.Skip();
                return;
            }

			str = reader.ReadElementString("MaxMachines");
			MaxMachines = str == null ? 0 : Int32.Parse(str);

			str = reader.ReadElementString("Expires");

			if (str != null) {
				Expires = DateTime.Parse(str, null, DateTimeStyles.AdjustToUniversal);
			}

			Id = reader.ReadElementString("Id");

			if (Id == null || Id.Length == 0) {
				reader.Skip();
				return;
			}

			IssuedTo = reader.ReadElementString("IssuedTo");
			Signature = reader.ReadElementString("Signature");
			KeyParameters = new RSAParameters();

			if (reader.IsEmptyElement) {
				reader.Read();
				return;
			}

            reader.Read();
			while (!reader.NodeType.Equals(XmlNodeType.EndElement)) {
				reader.MoveToContent();

				if (reader.NodeType.Equals(XmlNodeType.Element)) {
					String node = reader.Name;

					if (node != null && node == "Public") {
						ReadRSA(reader, ref KeyParameters);
					}
					else {
                        reader.Skip();
					}
				}
				else {
                    reader.Read();
					break;
				}
			}
        }

        /// <summary>
        /// Converts the current instance into an XML string by calling WriteToXml.
        /// </summary>
        /// <param name="includePrivate">if set to <c>true</c> [include private].</param>
        /// <returns></returns>
        public String ToXmlString(Boolean includePrivate) {
			using (StringWriter writer = new StringWriter()) {
				using (XmlTextWriter textWriter = new XmlTextWriter(writer)) {
					WriteToXml(textWriter, includePrivate);
					textWriter.Flush();
				}

				return writer.ToString();
			}
        }

        /// <summary>
        /// Signs the specified message with a public-key signature using the private RSA key stored in the NetworkLicenseCertificate
        /// </summary>
        /// <param name="message">The message to sign.</param>
        public void Sign(NetworkLicenseMessage message) {
            if (message == null) {
				throw new ArgumentNullException("message");
            }

            if (Expires != DateTime.MinValue && Expires < DateTime.UtcNow) {
                throw new NetworkLicenseException("License expired on '{0}'.", IssuedTo);
            } 

            Byte[] data = message.GetMessageData();
            Byte[] signature = SignData(data);

            message.Signature = Convert.ToBase64String(signature);
        }

        private Byte[] SignData(Byte[] data) {
			Byte[] result;
			
			using (RSACryptoServiceProvider rsa = GenerateRSA(KeyParameters, Toolbox.GetCurrentContext()) as RSACryptoServiceProvider) {
				result = SignData(rsa, data);
			}

            return result;
        }

        /// <summary>
        /// Verifies the specified message with its accompanying signature using the public portion of the RSA key stored in the current NetworkLicenseCertificate.
        /// </summary>
        /// <param name="message">The message to verify.</param>
        public void Verify(NetworkLicenseMessage message) {
            if (message == null) {
				throw new ArgumentNullException("message");
            }

            if (message.Signature == null) {
                throw new NetworkLicenseException("Invalid signature.");
            }

            Byte[] data = message.GetMessageData();
            Byte[] signature = Convert.FromBase64String(message.Signature);

            VerifyData(data, signature);
        }

        private void VerifyData(Byte[] data, Byte[] signature) {
			RSACryptoServiceProvider rsa = GenerateRSA(KeyParameters, Toolbox.GetCurrentContext()) as RSACryptoServiceProvider;

			try {
				if (!VerifyData(rsa, data, signature)) {
					throw new NetworkLicenseException("Invalid signature.");
				}
			}
			finally {
				if (rsa != null) {
					rsa.Dispose();
				}
			}
        }

        /// <summary>
        /// Clones this instance. For an internal class only.
        /// </summary>
        /// <returns></returns>
        public NetworkLicenseCertificate Clone() {
            return MemberwiseClone() as NetworkLicenseCertificate;
        }

        /// <summary>
        /// Saves this object into the specified stream. This stream is available for saving a server certificate into isolated storage.
        /// </summary>
        /// <param name="stream">The stream.</param>
        public void Save(Stream stream) {
            using (XmlTextWriter writer = new XmlTextWriter(stream, new System.Text.UTF8Encoding())) {
			    writer.Formatting = Formatting.Indented;
				writer.IndentChar = '\t';
				writer.Indentation = 1;
				writer.WriteStartDocument();

				WriteToXml(writer, true, false);
            }
        }

        /// <summary>
        /// Saves this object into the specified file.
        /// </summary>
        /// <param name="filename">The filename.</param>
        public void Save(String filename) {
            Save(new FileStream(filename, FileMode.Create));
        }

        /// <summary>
        /// Convert an RSAParameters structure into an RSACryptoServiceProvider that has the context specified and the parameters specified.
        /// </summary>
        /// <param name="parms">The parms.</param>
        /// <param name="context">The context.</param>
        /// <returns></returns>
        private static Object GenerateRSA(RSAParameters parms, SecureLicenseContext context) {
            CspParameters cspParms = new CspParameters(1, "Microsoft Enhanced RSA and AES Cryptographic Provider", null);

            try {
                return CreateRSA(ref parms, cspParms, true, context);
            }
            catch (Exception failure) {
                cspParms.ProviderName = null;

                Object t = CreateRSA(ref parms, cspParms, false, context);
                if (t != null) {
                    return t;
                }

                cspParms.Flags = CspProviderFlags.UseMachineKeyStore;
                cspParms.ProviderName = "Microsoft Enhanced RSA and AES Cryptographic Provider";

                t = CreateRSA(ref parms, cspParms, false, context);
                if (t != null) {
                    return t;
                }

                cspParms.Flags = CspProviderFlags.UseMachineKeyStore;
                cspParms.ProviderName = null;

                t = CreateRSA(ref parms, cspParms, false, context);
                if (t != null) {
                    return t;
                }

                cspParms.Flags = CspProviderFlags.NoFlags;
                cspParms.KeyContainerName = "ZaltaVex Software";
                cspParms.ProviderName = null;

                t = CreateRSA(ref parms, cspParms, false, context);
                if (t != null) {
                    return t;
                }

                cspParms.Flags = CspProviderFlags.UseMachineKeyStore;
                cspParms.KeyContainerName = "ZaltaVex Software";

                t = CreateRSA(ref parms, cspParms, false, context);
                if (t != null) {
                    return t;
                }

                throw new SecureLicenseException("Cannot create an RSA key from stored certificate.", failure);
            }
        }

        /// <summary>
        /// Reads a single RSA key value from the specified reader.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="key">The key.</param>
        /// <returns></returns>
        private static Byte[] ReadRSAKey(XmlReader reader, String key) {
			String keyData = reader.ReadElementString(key);

			return keyData == null ? null : Convert.FromBase64String(keyData);
		}

        /// <summary>
        /// Reads an RSA key from the specified reader into an RSAParameters structure.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="parms">The parms.</param>
		private static void ReadRSA(XmlReader reader, ref RSAParameters parms) {
			parms.Modulus = ReadRSAKey(reader, "Address");
			parms.Exponent = PublicExponent;
			parms.D = ReadRSAKey(reader, "Index");
			parms.DP = ReadRSAKey(reader, "Primary");
			parms.DQ = ReadRSAKey(reader, "Secondary");
			parms.InverseQ = ReadRSAKey(reader, "Contact");
			parms.P = ReadRSAKey(reader, "Department");
			parms.Q = ReadRSAKey(reader, "Company");

            reader.Skip();
		}

        /// <summary>
        /// Signs the data passed with the RSACryptoServiceProvider, including the private key.
        /// </summary>
        /// <param name="rsaCsp">The RSA CSP.</param>
        /// <param name="data">The data.</param>
        /// <returns></returns>
        private static Byte[] SignData(RSACryptoServiceProvider rsaCsp, Byte[] data) {
            SHA1CryptoServiceProvider sha = new SHA1CryptoServiceProvider();
            try {
                Byte[] hash = sha.ComputeHash(data);
                return rsaCsp.SignHash(hash, Environment.OSVersion.Version.Major >= 5 ? "SHA1" : "1.3.14.3.2.26");
            } finally {
                if (sha != null) {
                    sha.Dispose();
                }
            }
        }

        /// <summary>
        /// Creates an RSA provider from the parameters passed, generating a new 1024-bit key pair when no modulus is given.
        /// </summary>
        /// <param name="key">The key parameters.</param>
        /// <param name="parms">The specific CSP parameters to use.</param>
        /// <param name="rethrow">if set to <c>true</c> [rethrow].</param>
        /// <param name="context">The license context to use. Can be null.</param>
        /// <returns></returns>
        private static Object CreateRSA(ref RSAParameters key, CspParameters parms, Boolean rethrow, SecureLicenseContext context) {
            try {
				RSACryptoServiceProvider result = new RSACryptoServiceProvider(key.Modulus == null ? 1024 : 384, parms);
				try {
					result.PersistKeyInCsp = false;
				}
				catch (CryptographicException) {
				}

				if (key.Modulus != null) {
					result.ImportParameters(key);
				}

				result.ExportParameters(false);

				return result;
            }
            catch (Exception failure) {
                if (context != null && context.ManifestTable != null && (context.ManifestTable["mustLog"] is Boolean)) {
                    context.LogError("LogError.Context", context, failure, ErrorSeverity.Fatal);
                }

                if (rethrow) {
                    throw;
                }
            }

            return null;
        }

        /// <summary>
        /// Verifies the data and signature using the RSA key information specified.
        /// </summary>
        /// <param name="rsaCsp">The RSA CSP object.</param>
        /// <param name="data">The data to check.</param>
        /// <param name="signature">The signature to verify.</param>
        /// <returns>Indicates whether the verification was successful.</returns>
        private static Boolean VerifyData(RSACryptoServiceProvider rsaCsp, Byte[] data, Byte[] signature) {
            SHA1CryptoServiceProvider sha = new SHA1CryptoServiceProvider();
            try {
                Byte[] hash = sha.ComputeHash(data);
                return rsaCsp.VerifyHash(hash, Environment.OSVersion.Version.Major >= 5 ? "SHA1" : "1.3.14.3.2.26", signature);
            }  finally {
                if (sha != null) {
                    sha.Dispose();
                }
            }
        }

        /// <summary>
        /// Writes RSA key information to the XML writer under an element with the name specified.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="parms">The parameters to write.</param>
        /// <param name="element">The element name to write them as.</param>
        /// <param name="includePrivate">if set to <c>true</c> [include private key].</param>
        private static void WriteRSA(XmlWriter writer, RSAParameters parms, String element, Boolean includePrivate) {
			writer.WriteStartElement(element);
			writer.WriteElementString("Address", Convert.ToBase64String(parms.Modulus));

			if (includePrivate && parms.P != null) {
				writer.WriteElementString("Index", Convert.ToBase64String(parms.D));
				writer.WriteElementString("Primary", Convert.ToBase64String(parms.DP));
				writer.WriteElementString("Secondary", Convert.ToBase64String(parms.DQ));
				writer.WriteElementString("Contact", Convert.ToBase64String(parms.InverseQ));
				writer.WriteElementString("Department", Convert.ToBase64String(parms.P));
				writer.WriteElementString("Company", Convert.ToBase64String(parms.Q));
			}

			writer.WriteEndElement();
		}
        object ICloneable.Clone() {
            return MemberwiseClone();
        }
    }
}
