/*
 * Restyles the manual-activation panel into the same 220/514 two-column layout and regroups its
 * action buttons. UpdateFromTheme finds the generated controls by name, sets fonts and widths, and
 * drops two error labels. It also gathers an added open-link button and the copy-code and
 * copy-link buttons into a new row. That open-link button reads the activation code and recovery
 * link from text controls and builds a browser address from a format string.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

using ZaltaVex.Licensing.v5;
using QuareTix.PV.LM.Properties;

namespace QuareTix.PV.LM
{
	public class ActivateManuallyForm : ActivateManuallyPanel
	{
		[MethodImpl(MethodImplOptions.NoInlining)]

		public ActivateManuallyForm(ActivationLimit limit) : base(limit)

		{



		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		protected override void UpdateFromTheme()
		{
			base.UpdateFromTheme();

			SidePanel.Location = new Point(0, 0);
			SidePanel.Size = new Size(220, 421);
			BodyPanel.Location = new Point(220, 0);
			BodyPanel.Size = new Size(514, 421);

			Control parent = BodyPanel.Parent;
			// Each lookup searches the whole subtree under the body's parent and skips styling
			// when the control is missing.
			Label headLabel = parent.Controls.Find("headlabel", true).FirstOrDefault() as Label;
			if (headLabel != null)
			{
				headLabel.Font = FormsHelper.HeadlineFont;
				headLabel.Width = 422;
			}

			Label bodyLabel = parent.Controls.Find("bodylabel", true).FirstOrDefault() as Label;
			if (bodyLabel != null)
			{
				bodyLabel.Font = FormsHelper.StandardFont;
				bodyLabel.Width = 422;
				bodyLabel.Location = new Point(18, 63);
			}

			Control recoverylink = parent.Controls.Find("recoverylink", true).FirstOrDefault();
			if (recoverylink != null)
			{
				// A left-to-right flow panel places its children in the order they are added:
				// open-link, copy code, copy link. The three 130-wide buttons plus default 3-pixel
				// margins take 3 × 136 = 408 pixels, which fits in the 424-pixel width.
				FlowLayoutPanel recoverylinkPanel = new FlowLayoutPanel();
				recoverylinkPanel.FlowDirection = FlowDirection.LeftToRight;
				recoverylinkPanel.Location = new Point(20, 300);
				recoverylinkPanel.Width = 424;
				recoverylinkPanel.Height = 40;
				BodyPanel.Controls.Add(recoverylinkPanel);

				SkinnedButton onlineButton = new SkinnedButton() { Text = ZaltaVex_Licensing_v5.UI_OpenActivationLink };
				onlineButton.Focus();										
				onlineButton.Click += new EventHandler(onlineButton_Click);
				onlineButton.Size=new Size(130, 35);
				onlineButton.Location = new Point(20, 225);
				recoverylinkPanel.Controls.Add(onlineButton);

				Control btnCopyCode = recoverylink.Controls.Find("CopyCode", false).FirstOrDefault();
				if (btnCopyCode != null)
				{
					btnCopyCode.Size = new Size(130, 35);
					// Adding the existing button to the flow panel moves it out of recoverylink.
					recoverylinkPanel.Controls.Add(btnCopyCode);
				}

				Control btnCopyLink = recoverylink.Controls.Find("CopyLink", false).FirstOrDefault();
				if (btnCopyLink != null)
				{
					btnCopyLink.Size = new Size(130, 35);
					recoverylinkPanel.Controls.Add(btnCopyLink);
				}
			}

			Control panel = BodyPanel.Controls.Find("Panel", true).FirstOrDefault();
			if (panel != null)
			{
				Control labelError = panel.Controls.Find("Label1", false).FirstOrDefault();
				if (labelError != null)
				{
					labelError.Font = FormsHelper.StandardFont;
				}
				Control pictureError = panel.Controls.Find("PictureBox_error", false).FirstOrDefault();
				if (pictureError != null)
				{
					pictureError.Font = FormsHelper.StandardFont;
				}
				Control labelErrMsg = panel.Controls.Find("Label2", false).FirstOrDefault();
				if (labelErrMsg != null)
				{
					labelErrMsg.Font = FormsHelper.StandardFont;
					labelErrMsg.Width = 400;
					labelErrMsg.Location = new Point(20, labelErrMsg.Location.Y);
				}
				panel.Location = new Point(5, 105);
				// The error panel keeps Label1, the error picture and Label2, and drops Label3 and
				// Label4.
				panel.Controls.RemoveByKey("Label3");
				panel.Controls.RemoveByKey("Label4");
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		protected override void PanelShown(bool safeToChange)
		{
			base.PanelShown(safeToChange);

			if (safeToChange)
			{
				Form form = FindForm();
				FormsHelper.MoveSupportPanel(BodyPanel, form, Limit.License.LicenseFile.Resources);
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		private void onlineButton_Click(object sender, EventArgs e)
		{
			// Walks three levels above this panel, then searches that whole subtree, so the code
			// and link text controls need not be children of this panel.
			Control outerpanel = Parent.Parent.Parent;
			Control cdTxt = outerpanel.Controls.Find("CodeText", true).FirstOrDefault();
			if (cdTxt != null)
			{
				string code = cdTxt.Text;
				Control linkTxt = outerpanel.Controls.Find("RecoveryLinkText", true).FirstOrDefault();
				if (linkTxt != null)
				{
					string link = linkTxt.Text;

					// The configured setting is a format with three slots: {0} is the two-letter
					// UI language, {1} the code text and {2} the recovery link text.
					string format = Settings.Default.ProductActivationLink;
					string culture = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
					// A null or empty setting falls back to the built-in hosted template below.
					if (String.IsNullOrEmpty(format))
					{
						format = "https://activate.zaltavex.com/{0}/{1}/{2}"; //default to hosted site
					}
					string browserLink = String.Format(format, culture, code, link);
					// The finished address is passed to Process.Start, which opens it with the
					// system's default handler.
					Process.Start(browserLink);
				}
			}

		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		public void DisplayNames(Control c)

		{

			// Works like the other DisplayNames methods, but leaves the Text of PromptMaskedEdit
			// controls unchanged.
			if (c.Controls != null || c.Controls.Count > 0)

			{

				foreach (Control container in c.Controls)

				{

					DisplayNames(container);

				}

			}

			if (!(c is PromptMaskedEdit))

			{

				if (c.Name == String.Empty)

				{

					c.Text = c.GetType().ToString();

				}

				else

				{

					c.Text = c.Name;

				}

			}

			Panel panel = c as Panel;

			if (panel != null)

			{

				panel.BorderStyle = BorderStyle.FixedSingle;

			}

		}
	}
}
