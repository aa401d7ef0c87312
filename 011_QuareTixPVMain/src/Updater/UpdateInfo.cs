/*
 * A struct that bundles the outcome of an update check: a result value, success and availability
 * flags, info and download links, a message and a license validation code.
 */
using QuareTix.PV.Main.UpdateService;

namespace QuareTix.PV.Main.Updater
{
	public struct UpdateInfo
	{
		public UpdateResult Result;
		public bool Success;
		public bool NewReleaseAvailable;
		public bool NewDatabaseAvailable;
		public bool NewVersionAvailable;
		public string InfoUrl;
		public string ReleaseDownloadUrl;
		public string DatabaseDownloadUrl;
		public string Message;
		private LicenseValidationCode _licenseValidationCode;
		public LicenseValidationCode LicenseValidationCode
		{
			get => _licenseValidationCode;
			set => _licenseValidationCode = value;
		}
	}
}
