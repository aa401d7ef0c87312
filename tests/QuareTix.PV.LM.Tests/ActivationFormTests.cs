/*
 * Drives pages of the licensing wizard inside a shown SuperForm by pressing their buttons, then
 * checks the error key the page leaves in its ErrorText label or the result the wizard ends with.
 * Each test builds its own wizard over a new SecureLicenseContext, shows it, places the page with
 * ShowPanel and disposes the wizard at the end.
 */
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.LM;
using Xunit;
using ZaltaVex.Licensing.v5;

namespace QuareTix.PV.LM.Tests {
	public class ActivationFormTests {
		/// <summary>
		/// Searches every nested level below root, so a control that the restyled pages moved into
		/// an inner panel is still found; an absent name gives null, and the caller's cast or Text
		/// access then throws.
		/// </summary>
		private static Control Find(Control root, string name) {
			return root.Controls.Find(name, true).FirstOrDefault();
		}

		[Fact]
		public void ManualLinkActivatesOnlineWithTheCodeEnteredAndTheActivationIsRefused() {
			using (var wizard = new SuperForm(new SecureLicenseContext())) {
				var page = new ActivationForm(new ActivationLimit());
				wizard.Show();
				wizard.ShowPanel(page);

				// The restyled page keeps Cancel and Activate Later and adds the support footer.
				Assert.NotNull(Find(page, "SuppPanel"));
				var manual = (Button)Find(page.BodyPanel, "manuallink");

				// The purchase code box is still empty here, so the click stops at the
				// missing-code check before any activation is tried.
				manual.PerformClick();
				Assert.Equal("E_MissingPurchaseCode", Find(page, "ErrorText").Text);

				// With a code entered, the same link gets past that check; the refusal key then
				// comes from the activation itself, and the wizard must still be visible
				// afterwards.
				Find(page, "PurchaseCodeText").Text = "QTX-1234";
				manual.PerformClick();
				Assert.Equal("E_ActivationRefused", Find(page, "ErrorText").Text);
				Assert.True(wizard.Visible);
			}
		}

		[Fact]
		public void TrialWithCompanyEnteredPassesTheCompanyCheckAndIsRefused() {
			using (var wizard = new SuperForm(new SecureLicenseContext())) {
				var page = new TrialForm(new TrialLimit());
				wizard.Show();
				wizard.ShowPanel(page);

				// The restyled page moves the company box into its own layout in the body panel.
				Find(page.BodyPanel, "_companyTextBox").Text = "Solar GmbH";
				// Single throws unless the trial page's bottom panel holds exactly one button, so
				// an extra button added there fails this test.
				Find(page, "BottomPanel").Controls.OfType<Button>().Single().PerformClick();
				Assert.Equal("E_TrialExpired", Find(page, "ErrorText").Text);
			}
		}

		[Fact]
		public void ActivateLaterEndsTheWizardWithoutLicence() {
			using (var wizard = new SuperForm(new SecureLicenseContext())) {
				var page = new ActivationWithoutCancelForm(new ActivationLimit());
				wizard.Show();
				wizard.ShowPanel(page);
				var buttons = Find(page, "BottomPanel").Controls.OfType<Button>().ToList();
				// The page without Cancel must leave one button in its bottom panel; pressing it
				// has to end the wizard with Cancel both as FormResult and as DialogResult.
				Assert.Single(buttons);
				buttons[0].PerformClick();
				Assert.Equal(FormResult.Cancel, wizard.Result);
				Assert.Equal(DialogResult.Cancel, wizard.DialogResult);
			}
		}
	}
}
