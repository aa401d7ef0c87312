/*
 * Restyles a licensing library's activation panel into a fixed two-column layout: a 220-pixel side
 * panel beside a 514-pixel body panel. UpdateFromTheme first calls the base theming, then finds
 * the generated child controls by name and resizes, moves, removes or re-fonts them. Each lookup
 * is skipped when its control is absent. The footer gets an "activate later" button and, unless
 * disabled, a cancel button that ends the process. ActivationForm keeps the cancel button, and
 * ActivationWithoutCancelForm turns it off through InsertCancelButton.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using ZaltaVex.Licensing.v5;
using QuareTix.PV.LM.Properties;

namespace QuareTix.PV.LM
{
	public class ActivationBaseForm : ActivationPanel
	{
		/// <summary>
		/// Read only inside UpdateFromTheme, so a change takes effect at the next theme update;
		/// defaults to true in the constructor.
		/// </summary>
		public bool InsertCancelButton { [MethodImpl(MethodImplOptions.NoInlining)] private get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

		[MethodImpl(MethodImplOptions.NoInlining)]

		public ActivationBaseForm(ActivationLimit limit) : base(limit)

		{

			InsertCancelButton = true;

		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		private void monitorLater_Click(object sender, EventArgs e)
		{
			HandleActivateLater();
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		private void cancel_Click(object sender, EventArgs e)
		{
			// Ends the whole process with exit code 0 rather than closing just this panel.
			Environment.Exit(0);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		protected override void UpdateFromTheme()
		{
			// Base theming runs first so the layout below overrides whatever sizes and positions
			// it set.
			base.UpdateFromTheme();

			// Called before any AddBottomButton call, so the buttons added below come after it in
			// the footer.
			ClearBottomControls();
			SidePanel.Location = new Point(0, 0);
			// Side panel width 220 plus body width 514 gives a 734-pixel-wide content area, with
			// the body starting where the side panel ends.
			SidePanel.Size = new Size(220, 421);
			BodyPanel.Location = new Point(220, 0);
			BodyPanel.Size = new Size(514, 421);

			if (InsertCancelButton)
			{
				Button cancel = AddBottomButton(ZaltaVex_Licensing_v5.UI_Cancel);

				// Cancel sits at x 575; the 150-wide activate-later button at x 417 ends at 567,
				// leaving an 8-pixel gap between them.
				cancel.Location = new Point(575, 2);
				cancel.Click += new EventHandler(cancel_Click);
			}

			Button monitorLater = AddBottomButton(ZaltaVex_Licensing_v5.UI_ActivateLater);

			monitorLater.Width = 150;
			monitorLater.Location = new Point(417, 2);
			monitorLater.Click += new EventHandler(monitorLater_Click);

			Control parent = BodyPanel.Parent;

			// Searching with true walks the whole subtree of the body's parent, not only its
			// direct children.
			Control tmp = parent.Controls.Find("Tmplink", true).FirstOrDefault();
			if (tmp != null)
			{
				tmp.Parent.Controls.Remove(tmp);
			}

			Label headerLabel = parent.Controls.Find("headerlabel", true).FirstOrDefault() as Label;
			if (headerLabel != null)
			{

				headerLabel.Font = FormsHelper.HeadlineFont;
				headerLabel.Width = 200;
				PictureBox pictureBox = new PictureBox();
				// Places the icon at x 215, just right of the header label narrowed to 200 pixels.
				pictureBox.Image = FormsHelper.GetImageFromResource(Limit.License.LicenseFile.Resources, "ButtonUsePurchaseCode32.png");
				pictureBox.AutoSize = true;
				pictureBox.Location = new Point(215, 19);
				headerLabel.Parent.Controls.Add(pictureBox);

			}

			Panel noteArea = parent.Controls.Find("note_area", true).FirstOrDefault() as Panel;
			if (noteArea != null)
			{
				// RemoveByKey removes the sibling named "Panel1" from noteArea's parent and does
				// nothing if no such child exists.
				noteArea.Parent.Controls.RemoveByKey("Panel1");

				// The guard guarantees that Controls[0] and Controls[1] exist before they are
				// indexed below.
				if (noteArea.Controls.Count > 1)
				{
					noteArea.Width = 430;
					noteArea.Controls[0].Width = 404;
					noteArea.Controls[0].Location = new Point(20, noteArea.Controls[0].Location.Y);
					noteArea.Controls[1].Width = 410;
					noteArea.Controls[1].Font = FormsHelper.SmallFont;
					noteArea.Controls[1].Location = new Point(20, noteArea.Controls[1].Location.Y);


					// Uses the limit found at ordinal 3 only when it is a TimeLimit; otherwise the
					// second note label keeps its text.
					TimeLimit instance = Limit.License.Limits.FindLimitByOrdinal(3) as TimeLimit;
					if (instance != null)
					{
						var Trial = instance.GetTimeMonitor();

						var TrialTimeRemainingThCalendar = Trial.TimeRemaining;
						// Remaining days are rounded to a whole number, e.g. 4.6 days shows as 5;
						// Math.Round rounds halves to even, so 2.5 shows as 2.
						noteArea.Controls[1].Text = String.Format(Resources.RS_TimeRemainingForActivation, Math.Round(TrialTimeRemainingThCalendar.TotalDays, 0));
					}

				}
			}

			Control centerContent = BodyPanel.Controls.Find("CenterContent", true).FirstOrDefault();
			if (centerContent != null)
			{
				centerContent.Height = 65;
				centerContent.Width = 424;
				centerContent.Location = new Point(17, 65);
			}

			if (noteArea != null)
			{
				noteArea.AutoSize = false;
				noteArea.Size = new Size(424, 90);
				noteArea.Location = new Point(0, 120);
				// Adding noteArea to BodyPanel moves it out of its previous container, because a
				// WinForms control has a single parent.
				BodyPanel.Controls.Add(noteArea);
			}

			Control AdvancedArea = parent.Controls.Find("AdvancedArea", true).FirstOrDefault();
			if (AdvancedArea != null)
			{
				AdvancedArea.Padding = new Padding(0);
				AdvancedArea.Margin = new Padding(0);
				AdvancedArea.Location = new Point(20, 191);
				AdvancedArea.Size = new Size(424, 85);


				Control label1 = AdvancedArea.Controls.Find("label1", false).FirstOrDefault();
				if (label1 != null)
				{
					label1.AutoSize = false;
					label1.Size = new Size(424, 30);
					label1.Padding = new Padding(0);
					label1.Margin = new Padding(0);
					label1.Location = new Point(-3, 20);
				}

				Control downloadlink = AdvancedArea.Controls.Find("downloadlink", false).FirstOrDefault();
				if (downloadlink != null)
				{
					downloadlink.Font = FormsHelper.SmallFont;
					downloadlink.Location = new Point(0, 53);
					downloadlink.Width = 424;
				}
			}

			// Passing false limits the search to BodyPanel's direct children, so a button nested
			// deeper is not found.
			SkinnedButton manualButton = BodyPanel.Controls.Find("manuallink", false).FirstOrDefault() as SkinnedButton;
			if (manualButton != null)
			{
				manualButton.Height = 30;
				manualButton.Width = 424;
				manualButton.Location = new Point(20, 290);
				manualButton.Font = FormsHelper.SmallFont;
				manualButton.Image = FormsHelper.GetImageFromResource(Limit.License.LicenseFile.Resources, "ButtonManual16.png");
				manualButton.ImagePadding = 3;
				// Existing click handlers are removed first, so a click runs only
				// manuallink_Click, which starts online activation.
				FormsHelper.ClearButtonClickHandlers(manualButton);
				manualButton.Click += new EventHandler(manuallink_Click);
			}

			// The offline button is only restyled; its click handlers stay as they were.
			SkinnedButton offlineButton = BodyPanel.Controls.Find("offlinelink", false).FirstOrDefault() as SkinnedButton;
			if (offlineButton != null)
			{
				offlineButton.Height = 30;
				offlineButton.Width = 424;
				offlineButton.Location = new Point(20, 330);
				offlineButton.Font = FormsHelper.SmallFont;
				offlineButton.Image = FormsHelper.GetImageFromResource(Limit.License.LicenseFile.Resources, "ButtonOffline16.png");
				offlineButton.ImagePadding = 4;
			}

			Control itemsError = parent.Controls.Find("ItemsError", true).FirstOrDefault();
			if (itemsError != null)
			{
				itemsError.Parent.Controls.RemoveByKey("Label1");
			}

			Control errorArea = parent.Controls.Find("ErrorArea", true).FirstOrDefault();
			if (errorArea != null)
			{
				errorArea.Parent.Controls.RemoveByKey("Label3");
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		private void manuallink_Click(object sender, EventArgs e)

		{

			HandleActivateOnline();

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

		public void DisplayNames(Control c)

		{

			// Recursively sets each control's Text to its Name, or to its type name when Name is
			// empty, and gives every Panel a single border; children are handled before their
			// parent.
			if (c.Controls != null || c.Controls.Count > 0)

			{

				foreach (Control container in c.Controls)

				{

					DisplayNames(container);

				}

			}

			c.Text = c.Name == String.Empty ? c.GetType().ToString() : c.Name;

			Panel panel = c as Panel;

			if (panel != null)

			{

				panel.BorderStyle = BorderStyle.FixedSingle;

			}

		}

	}

	public class ActivationForm : ActivationBaseForm
	{
		[MethodImpl(MethodImplOptions.NoInlining)]

		public ActivationForm(ActivationLimit limit) : base(limit)

		{



		}
	}

	public class ActivationWithoutCancelForm : ActivationBaseForm
	{
		[MethodImpl(MethodImplOptions.NoInlining)]

		public ActivationWithoutCancelForm(ActivationLimit limit) : base(limit)

		{

			// Runs after the base constructor has set the flag to true, so this subclass ends up
			// with false.
			InsertCancelButton = false;
		}
	}
}
