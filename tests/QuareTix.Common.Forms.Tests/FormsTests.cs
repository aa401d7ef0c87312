/*
 * Tests dialogs and drawing helpers of the common forms library on real WinForms controls. Modal
 * dialogs are driven through WhenShown, which hooks Application.Idle before the blocking call and
 * runs the test's actions on the dialog once it is visible. Before each test the constructor puts
 * a fixed palette into the GuiConfig singleton. Small stubs for languages, INI, company data and
 * the info presenter supply the values the checks expect.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using Xunit;

namespace QuareTix.Common.Forms.Tests {
	public class FormsTests {
		/// <summary>
		/// A fixed palette that is also handed straight to Compass.DrawCompass.
		/// </summary>
		private class Colors : IProgrammColors {
			public Color Hints { get { return Color.LightYellow; } }
			public Color BordersMainMenuFonts { get { return Color.Gray; } }
			public Color BottomPanelsBordersToolBars { get { return Color.Gainsboro; } }
			public Color BackGround { get { return Color.White; } }
			public Color HeadersAndDiagram { get { return Color.Navy; } }
			public Color RedFont { get { return Color.Red; } }
		}

		/// <summary>
		/// xUnit creates a new instance for each test, so the palette is set again before every
		/// test.
		/// </summary>
		public FormsTests() {
			GuiConfig.Instance.ProgrammColors = new Colors();
		}

		/// <summary>Runs the action on the first open form of type T once the modal loop is idle.</summary>
		private static void WhenShown<T>(Action<T> action) where T : Form {
			// Declared as null first so the lambda can refer to itself and unsubscribe. It keeps
			// waiting through idle events until a visible form of type T exists, then unsubscribes
			// before the action so the action runs only once.
			EventHandler idle = null;
			idle = (sender, e) => {
				T form = Application.OpenForms.OfType<T>().FirstOrDefault();
				if (form == null || !form.Visible)
					return;
				Application.Idle -= idle;
				action(form);
			};
			// Must be hooked before ShowDlg or ShowDialog, since those calls block until the
			// dialog closes.
			Application.Idle += idle;
		}

		/// <summary>
		/// Searches all nested controls; Single fails the test if the name is missing or occurs
		/// more than once.
		/// </summary>
		private static T Find<T>(Control root, string name) where T : Control {
			return (T)root.Controls.Find(name, true).Single();
		}

		[Fact]
		public void InputboxReturnsTheTextTypedWhenOkIsPressed() {
			// The third argument of ShowDlg becomes the description label. Clicking OK closes the
			// dialog and lets ShowDlg return.
			WhenShown<Inputbox>(form => {
				Assert.Equal("Describe the battery", Find<Label>(form, "inputboxDescriptionLabel").Text);
				Find<TextBox>(form, "inputboxPromptTextBox").Text = "Battery 2";
				Find<Button>(form, "inputboxOkButton").PerformClick();
			});

			InputboxResult result = Inputbox.ShowDlg("Battery 1", "Name", "Describe the battery");

			Assert.Equal(DialogResult.OK, result.DialogResult);
			// The result carries the typed text, not the value given as the first argument.
			Assert.Equal("Battery 2", result.Text);
		}
	
		/// <summary>
		/// Only German, English and Polish are enabled, so the dialog offers exactly three options,
		/// in that order.
		/// </summary>
		private class Features : ILanguage {
			public bool HasGermanLanguage { get { return true; } }
			public bool HasEnglishLanguage { get { return true; } }
			public bool HasFrenchLanguage { get { return false; } }
			public bool HasSpanishLanguage { get { return false; } }
			public bool HasItalianLanguage { get { return false; } }
			public bool HasPolishLanguage { get { return true; } }
		}

		/// <summary>
		/// Records the tag the language list writes back.
		/// </summary>
		private class Ini : IIniLanguage {
			public string LanguageTag { get; set; }
		}

		[Fact]
		public void LanguageDialogSetsTheLanguageChosen() {
			// The UI culture is saved and restored in finally, so any change from choosing a
			// language cannot leak into other tests.
			var culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
			var ini = new Ini { LanguageTag = "de" };
			var languages = new LanguageList(new Features(), ini);
			try {
				WhenShown<LanguageDialog>(form => {
					var options = form.Controls.Find("languageGroup", true).Single().Controls.OfType<RadioButton>().ToList();
					Assert.Equal(new[] { "Deutsch", "English", "Polski" }, options.Select(o => o.Text));
					// Tag "de" checks the first option; the test then picks Polski.
					Assert.True(options[0].Checked);
					options[2].Checked = true;
					Find<Button>(form, "okButton").PerformClick();
				});

				using (var dialog = new LanguageDialog(languages))
					Assert.Equal(DialogResult.OK, dialog.ShowDialog());

				// OK stores "pl" both as the chosen language and in the INI stub.
				Assert.Equal("pl", languages.ChosenLanguage);
				Assert.Equal("pl", ini.LanguageTag);
			}
			finally {
				System.Threading.Thread.CurrentThread.CurrentUICulture = culture;
			}
		}
	
		private class CompanyData : ICompany {
			public string Company { get { return "QuareTix"; } }
			public string Address1 { get { return "Street 1"; } }
			public string Address2 { get { return "12345 Town"; } }
			public string Address3 { get { return string.Empty; } }
			public string Phone { get { return "0"; } }
			public string Fax { get { return "1"; } }
			public string Email { get { return "info@quaretix.example"; } }
			public string Internet { get { return "quaretix.example"; } }
		}

		/// <summary>
		/// Activations counts Activate calls so the button click can be checked.
		/// </summary>
		private class Presenter : IInfoPresenter {
			public int Activations;
			public int ActiveTab { get; set; }
			public LicenseInfo RegistrationInfo { get; set; }
			public bool HasLicenseAgreement { get; set; }
			public bool HasKopierschutz { get { return true; } }
			public ICompany CompanyInfo { get { return new CompanyData(); } }
			public string ProgrammNameVersionRelease { get { return "QuareTix PV 8.0"; } }
			public string ProductName { get { return "QuareTix PV"; } }
			public Bitmap AppIcon { get { return new Bitmap(16, 16); } }
			public string CopyRightOtherModules { get { return "Modules"; } }
			public string ImageCompanyPath { get { return "missing.png"; } }
			public string LicensePath { get { return "missing.pdf"; } }
			public System.Collections.Generic.List<ProgrammFileInfo> FileList() {
				return new System.Collections.Generic.List<ProgrammFileInfo> { new ProgrammFileInfo { Name = "QuareTix.PV.exe", Version = "8.0", ChangedDate = "2026-01-01" } };
			}
			public void Activate() { Activations++; }
			public void ChangeRegistration() { }
			public void DeleteRegistration() { }
		}

		[Fact]
		public void InfoDialogShowsTheRegistrationAndOffersTheActionsItAllows() {
			var presenter = new Presenter {
				ActiveTab = 2,
				RegistrationInfo = new LicenseInfo { LicenseName = "Trial", Name = "Anna", SerialNumber = "S-1", IsActivatedText = "no", ValidToText = "until 2027" }
			};
			using (var form = new FormInfo()) {
				form.SetPresenter(presenter);
				form.Show();
				// The caption is "Info via " plus ProductName. The demo-name label shows
				// ProgrammNameVersionRelease, and the user label shows the serial number.
				Assert.Equal("Info via QuareTix PV", form.Text);
				Assert.Equal("QuareTix PV 8.0", Find<Label>(form, "lblValueDemoName").Text);
				Assert.Equal("S-1", Find<Label>(form, "lblValueUserFirma").Text);
				// The company box contains "Tel. " followed by the phone value.
				Assert.Contains("Tel. 0", Find<RichTextBox>(form, "txtCompany").Text);
				var activate = Find<Button>(form, "btnAktivieren");
				Assert.True(activate.Visible);
				Assert.True(Find<Button>(form, "btnReg").Visible);
				activate.PerformClick();
				// The click reaches the presenter exactly once.
				Assert.Equal(1, presenter.Activations);

				// A trial can be neither activated here nor have its registration deleted.
				presenter.RegistrationInfo.IsTrail = true;
				// The form is refreshed by passing the changed info to SetRegistrationValues,
				// which hides both buttons.
				form.SetRegistrationValues(presenter.RegistrationInfo);
				Assert.False(activate.Visible);
				Assert.False(Find<Button>(form, "btnReg").Visible);
			}
		}
	
		[Fact]
		public void CompassIsDrawnIntoThePanel() {
			using (var panel = new Panel { Width = 120, Height = 120 })
			using (var bitmap = new Bitmap(120, 120))
			using (var graphics = Graphics.FromImage(bitmap)) {
				graphics.Clear(Color.White);
				// The PaintEventArgs wrap the bitmap's graphics, so whatever DrawCompass paints
				// lands in the bitmap.
				Compass.DrawCompass(0.5f, panel, new PaintEventArgs(graphics, new Rectangle(0, 0, 120, 120)), new Colors());
				int drawn = 0;
				// Samples every second pixel in both directions, 60 × 60 = 3600 samples; more than
				// 50 of them must differ from white.
				for (int x = 0; x < 120; x += 2)
					for (int y = 0; y < 120; y += 2)
						if (bitmap.GetPixel(x, y).ToArgb() != Color.White.ToArgb())
							drawn++;
				Assert.True(drawn > 50);
			}
		}

		/// <summary>
		/// Exposes the protected OnDropDown so the test can raise the drop-down without a mouse.
		/// </summary>
		private class WideComboBox : ComboBox {
			public void OpenList() {
				OnDropDown(EventArgs.Empty);
			}
		}

		[Fact]
		public void ConfiguredComboBoxWidensItsListToTheLongestItem() {
			using (var form = new Form())
			using (var combo = new WideComboBox { Width = 60 }) {
				combo.Items.Add("short");
				combo.Items.Add("a considerably longer entry of the list");
				form.Controls.Add(combo);
				// ConfigureControl is applied to a 60-pixel combo that holds one long entry.
				GuiConfig.Instance.ConfigureControl(combo);
				form.Show();
				combo.OpenList();
				// After the drop-down the list is wider than 150 pixels, sized for the longest
				// item rather than the control's 60.
				Assert.True(combo.DropDownWidth > 150);
			}
		}
	}
}
