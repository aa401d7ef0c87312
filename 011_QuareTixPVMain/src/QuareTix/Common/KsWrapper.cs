using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;


namespace QuareTix.Common
{
	/// <summary>Encapsulates the Common\dll\Ks.dll unmanaged code.</summary>
	public class KsWrapper
	{
		#region private members
		private const string dll = @".\dll\ks.dll";
		private string domain;
		#endregion

		#region public declarations

		#region public methods

		[DllImport(dll, EntryPoint = "Registered_Modul")]
		public static extern bool isRegistered_Modul(int Modul);

		/// <summary>Initializes a new instance of the <see cref="KsWrapper" /> class.</summary>
		/// <param name="domain">The domain.</param>
		public KsWrapper(string domain)
		{
			this.Domain = domain;
		}

		/// <summary>Gets the locale dir.</summary>
		public StringBuilder GetLocaleDir()
		{
			// Get the current directory
			string dir = Path.GetDirectoryName(typeof(KsWrapper).Assembly.Location);

			// Turn the directory into a stringbuilder.
			return new StringBuilder(Path.Combine(dir, @"del\locale\de"));
		}


		/// <summary>Gets the registration data.</summary>
		public string GetRegistrationData()
		{
			StringBuilder rd = new StringBuilder(1000);
			// The domain and the interface language are handed to the library before the
			// registration data is read.
			StringBuilder dom = new StringBuilder(this.Domain);

			// Setz den Domainnamen für den LicenceChecker
			addDomain(dom, this.GetLocaleDir());

			// Setz die Sprache fürs Dialogfenster
			setLang(this.GetThreeLetterIsoLanguage());

			getRegistrationData(out rd);
			return rd.ToString();
		}

		public string GetSerialNumber()
		{
			string registrationData = this.GetRegistrationData();
			// The pattern looks for "SN", any four characters, then four hyphen-separated groups
			// of four digits, such as "1234-5678-9012-3456".
			Regex regex1 = new Regex(@"SN....(\d\d\d\d-\d\d\d\d-\d\d\d\d-\d\d\d\d)");
			Match finalMatch = regex1.Match(registrationData);
			// The whole match is returned, including the "SN" prefix and the four characters after
			// it; with no match the result is an empty string.
			return finalMatch.ToString();
		}

		/// <summary>Gets the three letter iso language.</summary>
		public StringBuilder GetThreeLetterIsoLanguage()
		{
			string threeLetterISOLanguageName = Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName;
			if (threeLetterISOLanguageName.Equals("deu", StringComparison.OrdinalIgnoreCase))
			{
				// German is passed as the two-letter "de"; every other language keeps its
				// three-letter ISO name.
				threeLetterISOLanguageName = "de";
			}
			// The capacity of 1000 sets the size of the buffer the native call receives.
			return new StringBuilder(threeLetterISOLanguageName, 1000);
		}

		/// <summary>
		/// Zeigt den Registrierungsdialog
		/// </summary>
		public void ShowDialog()
		{
			StringBuilder dom = new StringBuilder(this.Domain);

			// Pfad zu den Sprachdateien
			addDomain(dom, this.GetLocaleDir());
			// Here the language goes straight to the dialog call rather than through setLang.
			dialog(this.GetThreeLetterIsoLanguage());
		}

		public bool IsRegistered()
		{
			// Get the executing file name.
			string fileName = Path.GetFileName( System.Environment.GetCommandLineArgs()[0] );

			// KS chokes on a blank exe name.
			if ( fileName == string.Empty )
			{
				// A blank executable name is reported as unregistered without calling into the
				// library.
				return false;
			}

			// Convert to a string builder.  
			StringBuilder exeName = new StringBuilder(fileName, 1000);
			return isRegistered(exeName);
		}
		#endregion

		#region private methods

		#region unmanaged methods
		[DllImport(dll)]
		private static extern void addDomain(StringBuilder domain, StringBuilder path);
		[DllImport(dll)]
		private static extern void dialog(StringBuilder Lang);
		[DllImport(dll)]
		private static extern void getRegistrationData(out StringBuilder data);
		[DllImport(dll)]
		private static extern bool isRegistered(StringBuilder exeName);
		[DllImport(dll)]
		private static extern void setLang(StringBuilder Lang);
		#endregion

		#endregion

		#region private properties

		/// <summary>Gets or sets the domain.</summary>
		/// <value>The domain.</value>
		private string Domain
		{
			get { return this.domain; }
			set { this.domain = value; }
		}
		#endregion

		#endregion

	}

}
