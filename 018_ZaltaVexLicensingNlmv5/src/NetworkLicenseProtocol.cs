// Types of the network licence protocol that this client uses and that were missing: the commands,
// the message, the WCF contracts and the monitor proxy, the service fault, and the limit that a
// network licence carries. Written from the calls in this part. There is no licence file here, so
// a limit's values (pool, certificate, port, discovery) are given when it is made.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using System.Xml;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5
{
	/// <summary>
	/// Commands travel as their names, written with ToString and read with Enum.Parse. Renaming a
	/// member therefore breaks exchange with the other side, while reordering only changes the
	/// numeric values (Connect is 0, Failure is 10).
	/// </summary>
	public enum NetworkLicenseCommand
	{
		Connect, RequestUse, Heartbeat, ReleaseUse, ReleaseConfirm, Checkout, Checkin, Disconnect, Boot, Success, Failure
	}

	/// <summary>Callback through which the licence server talks to the client.</summary>
	public interface INetworkLicenseClientCallback
	{
		/// <summary>
		/// One-way: the server's call returns without waiting for the client to process the bytes,
		/// so nothing the client does here reaches the server as a reply.
		/// </summary>
		[OperationContract(IsOneWay = true)]
		void OnMessage(byte[] encryptedMessage);
	}

	/// <summary>
	/// The callback contract makes this a duplex service, which needs a binding that can carry
	/// callbacks; Toolbox gives monitor addresses the net.tcp scheme and NetTcpBinding, since
	/// BasicHttpBinding cannot.
	/// </summary>
	[ServiceContract(Namespace = "urn:zaltavex:nlm5", CallbackContract = typeof(INetworkLicenseClientCallback))]
	public interface INetworkLicenseMonitor
	{
		/// <summary>
		/// A server error arrives as a FaultException carrying
		/// NetworkLicenseServiceExceptionDetails.
		/// </summary>
		[OperationContract]
		[FaultContract(typeof(NetworkLicenseServiceExceptionDetails))]
		byte[] Connect(byte[] message, int protocolVersion);

		[OperationContract]
		[FaultContract(typeof(NetworkLicenseServiceExceptionDetails))]
		byte[] HandleMessage(byte[] encryptedMessage);
	}

	[ServiceContract(Namespace = "urn:zaltavex:nlm5")]
	public interface INetworkLicenseDiscovery
	{
		[OperationContract]
		Uri[] GetEndpointAddresses(NlmEndpointType endpointType);
	}

	/// <summary>Duplex client of a licence server's monitor endpoint.</summary>
	public class NetworkLicenseMonitorClient : DuplexClientBase<INetworkLicenseMonitor>
	{
		/// <summary>
		/// Wrapping the callback in an InstanceContext lets the server's OnMessage calls reach it.
		/// The binding follows the address scheme through Toolbox.ResolveBinding.
		/// </summary>
		public NetworkLicenseMonitorClient(INetworkLicenseClientCallback callback, Uri address)
			: base(new InstanceContext(callback), Toolbox.ResolveBinding(address), new EndpointAddress(address))
		{
		}

		/// <summary>Sends the (signed, unencrypted) connect request and returns the server's answer.</summary>
		public NetworkLicenseMessage Connect(NetworkLicenseMessage message, int protocolVersion)
		{
			// ToData includes the signature. FromData parses the reply as plain XML and throws on
			// malformed XML or an unknown command name.
			return NetworkLicenseMessage.FromData(Channel.Connect(message.ToData(), protocolVersion));
		}

		public byte[] HandleMessage(byte[] encryptedMessage)
		{
			return Channel.HandleMessage(encryptedMessage);
		}
	}

	[DataContract(Namespace = "urn:zaltavex:nlm5")]
	public class NetworkLicenseServiceExceptionDetails
	{
		public NetworkLicenseServiceExceptionDetails(string errorId, object[] args)
		{
			ErrorId = errorId;
			// A null argument array becomes empty, and each argument becomes an invariant-culture
			// string, so 1.5 becomes "1.5" on every machine and a null argument becomes an empty
			// string.
			Arguments = Array.ConvertAll(args ?? new object[0], arg => Convert.ToString(arg, CultureInfo.InvariantCulture));
		}

		[DataMember]
		public string ErrorId { get; set; }

		[DataMember]
		public string[] Arguments { get; set; }
	}

	[Serializable]
	public class NetworkLicenseServiceException : NetworkLicenseException
	{
		public NetworkLicenseServiceException(NetworkLicenseServiceExceptionDetails details)
			: this(details, null)
		{
		}

		/// <summary>
		/// details must not be null. Its ErrorId serves both as the base exception's error id and
		/// as ServiceErrorId.
		/// </summary>
		public NetworkLicenseServiceException(NetworkLicenseServiceExceptionDetails details, Exception innerException)
			: base(details.ErrorId, innerException, ErrorSeverity.Error, details.Arguments)
		{
			ServiceErrorId = details.ErrorId;
		}

		protected NetworkLicenseServiceException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The key must match the one GetObjectData writes, or GetString throws when the
			// exception is deserialized.
			ServiceErrorId = info.GetString("ServiceErrorId");
		}

		public string ServiceErrorId { get; private set; }

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("ServiceErrorId", ServiceErrorId);
		}
	}

	/// <summary>
	/// A message between client and server: a command with named values. It travels as XML; after
	/// the connect exchange it is encrypted with the session key (Triple DES).
	/// </summary>
	public sealed class NetworkLicenseMessage
	{
		public NetworkLicenseMessage(NetworkLicenseCommand command)
		{
			Command = command;
			// A fresh GUID in N format (32 hex digits without hyphens) identifies each new
			// message.
			RequestId = Guid.NewGuid().ToString("N");
			Values = new Dictionary<string, string>();
		}

		/// <summary>
		/// Starts as a Failure message with its own request id; Read then overwrites Command and
		/// RequestId from the decrypted XML. A wrong key or damaged data normally ends in an
		/// exception from the decryption or from the XML parse.
		/// </summary>
		public NetworkLicenseMessage(byte[] encryptedMessage, byte[] key)
			: this(NetworkLicenseCommand.Failure)
		{
			using (TripleDES des = CreateCipher(key))
			using (ICryptoTransform decryptor = des.CreateDecryptor())
			{
				Read(decryptor.TransformFinalBlock(encryptedMessage, 0, encryptedMessage.Length));
			}
		}

		public NetworkLicenseCommand Command { get; private set; }
		public Dictionary<string, string> Values { get; private set; }
		public string IsolationKey { get; set; }
		public int ProcessId { get; set; }
		public Machine Machine { get; set; }
		public string RequestId { get; private set; }
		public string Signature { get; set; }

		/// <summary>The reason the server gives, for example when it boots the client.</summary>
		public string Reason
		{
			get
			{
				string reason;
				// Taken from the value under the key ReasonIndex; null when the message has none.
				return Values.TryGetValue("ReasonIndex", out reason) ? reason : null;
			}
		}

		public T GetValue<T>(string key, T defaultValue)
		{
			string text;
			// A missing key or null text gives defaultValue. For non-string types an empty text
			// does too: for example, "" as int fails to convert and returns the default.
			if (!Values.TryGetValue(key, out text) || text == null)
				return defaultValue;
			try
			{
				// RoundtripKind keeps the UTC or local kind of a time written in round-trip form.
				// Other types go through Convert.ChangeType, so "42" as int gives 42.
				if (typeof(T) == typeof(DateTime))
					return (T)(object)DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
				return (T)Convert.ChangeType(text, typeof(T), CultureInfo.InvariantCulture);
			}
			catch (FormatException)
			{
				// Only FormatException is caught, so "99999999999" as int still throws
				// OverflowException.
				return defaultValue;
			}
		}

		/// <summary>The bytes that a signature covers: the message without its signature.</summary>
		public byte[] GetMessageData()
		{
			// Write(false) gives the same bytes as ToData minus the Signature element, so any
			// change to Write changes what is signed and what is sent alike.
			return Write(false);
		}

		public byte[] ToEncryptedArray(byte[] key)
		{
			byte[] data = Write(true);
			using (TripleDES des = CreateCipher(key))
			using (ICryptoTransform encryptor = des.CreateEncryptor())
			{
				return encryptor.TransformFinalBlock(data, 0, data.Length);
			}
		}

		internal byte[] ToData()
		{
			return Write(true);
		}

		internal static NetworkLicenseMessage FromData(byte[] data)
		{
			var message = new NetworkLicenseMessage(NetworkLicenseCommand.Failure);
			message.Read(data);
			return message;
		}

		private static TripleDES CreateCipher(byte[] key)
		{
			// Key and IV both come from one SHA-256 hash of the given key: bytes 0 to 23 form the
			// 24-byte Triple DES key and bytes 24 to 31 the 8-byte IV. The same key therefore
			// always yields the same cipher settings on both sides.
			TripleDES des = TripleDES.Create();
			using (SHA256 sha = SHA256.Create())
			{
				byte[] hash = sha.ComputeHash(key);
				byte[] desKey = new byte[24];
				byte[] iv = new byte[8];
				Array.Copy(hash, desKey, 24);
				Array.Copy(hash, 24, iv, 0, 8);
				des.Key = desKey;
				des.IV = iv;
			}
			return des;
		}

		private byte[] Write(bool includeSignature)
		{
			using (var stream = new MemoryStream())
			{
				// The text is UTF-8 without a byte order mark. The writer is disposed before
				// stream.ToArray, so all its buffered output is in the stream.
				using (XmlWriter writer = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
				{
					writer.WriteStartElement("Message");
					writer.WriteElementString("Command", Command.ToString());
					writer.WriteElementString("RequestId", RequestId);
					// A null IsolationKey is written as an empty element and read back as an empty
					// string, not null.
					writer.WriteElementString("IsolationKey", IsolationKey ?? string.Empty);
					writer.WriteElementString("ProcessId", ProcessId.ToString(CultureInfo.InvariantCulture));
					if (Machine != null)
						Machine.WriteToXml(writer);
					writer.WriteStartElement("Values");
					foreach (KeyValuePair<string, string> pair in Values)
					{
						writer.WriteStartElement("Value");
						writer.WriteAttributeString("Key", pair.Key);
						// A null value is likewise written, and read back, as an empty text.
						writer.WriteString(pair.Value ?? string.Empty);
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
					if (includeSignature && Signature != null)
						writer.WriteElementString("Signature", Signature);
					writer.WriteEndElement();
				}
				return stream.ToArray();
			}
		}

		private void Read(byte[] data)
		{
			// Command and RequestId must be present: a missing one ends in a
			// NullReferenceException, and an unknown command name ends in an ArgumentException
			// from Enum.Parse. A missing ProcessId gives 0.
			var document = new XmlDocument();
			using (var stream = new MemoryStream(data))
				document.Load(stream);
			XmlElement root = document.DocumentElement;
			Command = (NetworkLicenseCommand)Enum.Parse(typeof(NetworkLicenseCommand), root["Command"].InnerText);
			RequestId = root["RequestId"].InnerText;
			IsolationKey = root["IsolationKey"] != null ? root["IsolationKey"].InnerText : null;
			ProcessId = root["ProcessId"] != null ? int.Parse(root["ProcessId"].InnerText, CultureInfo.InvariantCulture) : 0;
			XmlNode machine = root.SelectSingleNode("Machine");
			if (machine != null)
				Machine = new Machine(new XmlNodeReader(machine));
			// Values are set through the indexer, so a key that appears twice keeps its last
			// value.
			foreach (XmlElement value in root.SelectNodes("Values/Value"))
				Values[value.GetAttribute("Key")] = value.InnerText;
			Signature = root["Signature"] != null ? root["Signature"].InnerText : null;
		}
	}

	/// <summary>The limit of a licence that is taken from a licence pool on a network licence server.</summary>
	public class NetworkLicenseClientLimit : Limit, ISuperFormLimit
	{
		private NetworkLicenseClientMonitor monitor;

		public NetworkLicenseClientLimit(string licensePoolId, NetworkLicenseCertificate certificate, int port, bool autoDiscover)
		{
			LicensePoolId = licensePoolId;
			Certificate = certificate;
			// A port of zero or less falls back to NetworkLicenseClient.DefaultPort.
			ResolvedPort = port > 0 ? port : NetworkLicenseClient.DefaultPort;
			AutoDiscover = autoDiscover;
			CheckedOutUntil = DateTime.MinValue;
		}

		public string LicensePoolId { get; private set; }
		public NetworkLicenseCertificate Certificate { get; private set; }
		public int ResolvedPort { get; private set; }
		public bool AutoDiscover { get; private set; }
		public bool IsDisconnectedLicensePool { get; set; }
		public DateTime CheckedOutUntil { get; set; }
		public Uri LastSuccessfulAddress { get; set; }

		/// <summary>The monitor of this limit's connection, made on first use.</summary>
		public NetworkLicenseClientMonitor GetMonitor(SecureLicenseContext context)
		{
			// The lock makes concurrent first calls share one monitor instead of each creating its
			// own.
			lock (this)
			{
				if (monitor == null)
					monitor = new NetworkLicenseClientMonitor(this);
				return monitor;
			}
		}
	}
}
