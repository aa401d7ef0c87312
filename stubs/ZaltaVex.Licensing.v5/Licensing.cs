// Plain stand-in for the ZaltaVex licensing library's core (ZaltaVex.Licensing.v5; no registry serves
// it). Written from the calls of 006 and 018. It holds no licence: every validation is refused,
// the time left is zero, and a reload request is answered with Cancel.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.Serialization;
using System.Security.Principal;

namespace ZaltaVex.Licensing.v5 {
	public enum ValidationResult { Success, LicenseRequired, Retry, Canceled, Finish }

	public enum FormResult { OK, Cancel, Retry, Abort, Ignore, Continue }

	public enum ErrorSeverity { Error, Warning, Fatal }

	public enum ThemeFont { Title, Header, Normal, Small }

	public enum MessageBoxExOptions { Warning, Error }

	/// <summary>A limit of a licence. The stand-in licence holds nothing but the limit it was made for.</summary>
	public class Limit {
		public Limit() {
			License = new License(this);
		}

		public License License { get; private set; }

		public int Ordinal { get; set; }
	}

	public class ActivationLimit : Limit {
	}

	public class TrialLimit : Limit {
	}

	public class RegistrationLimit : Limit {
	}

	public class TimeLimit : Limit {
		public TimeMonitor GetTimeMonitor() {
			return new TimeMonitor();
		}
	}

	/// <summary>No trial time is left under the stand-in.</summary>
	public class TimeMonitor {
		public TimeSpan TimeRemaining {
			get { return TimeSpan.Zero; }
		}
	}

	public interface ISuperFormLimit {
	}

	public class License {
		internal License(Limit owner) {
			LicenseFile = new LicenseFile();
			Limits = new LimitCollection(owner);
		}

		public LicenseFile LicenseFile { get; private set; }
		public LimitCollection Limits { get; private set; }
	}

	public class LicenseFile {
		public LicenseFile() {
			Resources = new LicenseResourceCollection();
		}

		public LicenseResourceCollection Resources { get; private set; }
	}

	/// <summary>Resources of the licence file. There is no licence file: every image is a blank placeholder.</summary>
	public class LicenseResourceCollection {
		public byte[] GetBinary(string name) {
			using (var bitmap = new Bitmap(16, 16))
			using (var stream = new MemoryStream()) {
				bitmap.Save(stream, ImageFormat.Png);
				return stream.ToArray();
			}
		}
	}

	public class LimitCollection {
		private readonly List<Limit> limits = new List<Limit>();

		internal LimitCollection(Limit owner) {
			limits.Add(owner);
		}

		public Limit FindLimitByOrdinal(int ordinal) {
			return limits.Find(limit => limit.Ordinal == ordinal);
		}
	}

	public class LicenseValidationRequestInfo {
	}

	public class LicenseIdentity {
		public string GetFriendlyName() {
			return Environment.UserName;
		}
	}

	/// <summary>The context of one licence validation; a licence is always required.</summary>
	public class SecureLicenseContext {
		private readonly ValidationRecord record = new ValidationRecord("Validation", null);

		public SecureLicenseContext() : this(null) {
		}

		public SecureLicenseContext(Type featureType) {
			FeatureType = featureType;
			Identity = new LicenseIdentity();
			ManifestTable = new Hashtable();
			Snapshot = new Hashtable();
		}

		public Type FeatureType { get; private set; }
		public LicenseIdentity Identity { get; private set; }
		public Hashtable ManifestTable { get; private set; }
		/// <summary>Environment values of the validation (such as "EndpointAddress").</summary>
		public Hashtable Snapshot { get; private set; }

		public DateTime Now {
			get { return DateTime.UtcNow; }
		}

		public Type GetFeatureType() {
			return FeatureType;
		}

		public LicenseValidationRequestInfo GetValidationInfo() {
			return new LicenseValidationRequestInfo();
		}

		public ValidationRecord GetValidationRecord() {
			return record;
		}

		public Hashtable GetSnapshot() {
			return Snapshot;
		}

		public bool RequiresLicense() {
			return true;
		}

		public void LogError(string errorId, object source, Exception exception, ErrorSeverity severity) {
			record.AddError(errorId, source, exception, severity);
		}
	}

	/// <summary>Errors gathered while a licence is validated.</summary>
	public class ValidationRecord {
		private readonly List<ValidationRecord> errors = new List<ValidationRecord>();

		public ValidationRecord(string errorId, object source) {
			ErrorId = errorId;
			Source = source;
		}

		public string ErrorId { get; private set; }
		public object Source { get; private set; }
		public Exception Exception { get; private set; }
		public ErrorSeverity Severity { get; private set; }
		public object[] Arguments { get; private set; }

		public IList<ValidationRecord> Errors {
			get { return errors.AsReadOnly(); }
		}

		public void AddError(string errorId, object source, Exception exception, ErrorSeverity severity, params object[] args) {
			errors.Add(new ValidationRecord(errorId, source) { Exception = exception, Severity = severity, Arguments = args });
		}

		public void AddError(ValidationRecord record) {
			errors.Add(record);
		}
	}

	[Serializable]
	public class SecureLicenseException : Exception {
		public SecureLicenseException() {
		}

		public SecureLicenseException(string errorId, Exception innerException) : this(errorId, innerException, ErrorSeverity.Error, null) {
		}

		public SecureLicenseException(string errorId, Exception innerException, ErrorSeverity severity, object[] args)
			: base(SR.GetString(errorId, args ?? new object[0]), innerException) {
			ErrorId = errorId;
			Severity = severity;
		}

		protected SecureLicenseException(SerializationInfo info, StreamingContext context) : base(info, context) {
			ErrorId = info.GetString("ErrorId");
		}

		public string ErrorId { get; private set; }
		public ErrorSeverity Severity { get; private set; }

		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue("ErrorId", ErrorId);
		}

		public ValidationRecord ToRecord() {
			var record = new ValidationRecord(ErrorId, this);
			record.AddError(ErrorId, this, this, Severity);
			return record;
		}
	}

	/// <summary>
	/// The licence manager. There is no licence and no licensing user interface here: nothing handles
	/// a validation request, failures are only recorded, and a reload is answered with Cancel.
	/// </summary>
	public static class SecureLicenseManager {
		private static readonly object syncRoot = new object();
		private static readonly List<ValidationRecord> failures = new List<ValidationRecord>();

		public static object SyncRoot {
			get { return syncRoot; }
		}

		/// <summary>The records of refused validations, newest last.</summary>
		public static IList<ValidationRecord> Failures {
			get { lock (syncRoot) return failures.ToArray(); }
		}

		public static bool HandlesValidationRequest(Type licenseType, object instance) {
			return false;
		}

		public static void RaiseForbidden(ValidationRecord record) {
			lock (syncRoot) failures.Add(record);
		}

		public static void RaiseValidationFailed(SecureLicenseContext context, ValidationRecord record) {
			lock (syncRoot) failures.Add(record);
		}

		public static FormResult RaiseReload(SecureLicenseContext context, Limit limit, string pageId) {
			return FormResult.Cancel;
		}

		public static void RaiseLicenseReload(Limit limit, string pageId, object instance, Type licenseType, LicenseValidationRequestInfo info, object state) {
			lock (syncRoot) failures.Add(new ValidationRecord(pageId, limit));
		}
	}

	public delegate bool AsyncValidationMethod(Uri address, SecureLicenseContext context);

	/// <summary>Runs a validation on a worker thread and reports its end through the completed handler.</summary>
	public class AsyncValidationRequest {
		public AsyncValidationRequest(AsyncValidationMethod method, SecureLicenseContext context, bool start, object[] args, EventHandler completed) {
			Status = ValidationResult.Retry;
			System.Threading.WaitCallback run = state => {
				try {
					Status = method(args != null && args.Length > 0 ? args[0] as Uri : null, context) ? ValidationResult.Finish : ValidationResult.LicenseRequired;
				}
				catch (Exception ex) {
					context.LogError("AsyncValidation", this, ex, ErrorSeverity.Error);
					Status = ValidationResult.LicenseRequired;
				}
				if (completed != null)
					completed(this, EventArgs.Empty);
			};
			if (start)
				System.Threading.ThreadPool.QueueUserWorkItem(run);
		}

		public ValidationResult Status { get; private set; }
	}
}
