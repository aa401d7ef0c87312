/*
 * Restyles the deactivation panel into the same 220/514 two-column layout and re-fonts and moves
 * its heading, note, label and message controls by name. Once the panel is shown and changes are
 * allowed, it also removes the two prompt panels and a trailing theme label from the message.
 */
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using ZaltaVex.Licensing.v5;

namespace QuareTix.PV.LM
{
	public class DeactivateForm : DeactivationPanel
	{
		[MethodImpl(MethodImplOptions.NoInlining)]

		public DeactivateForm(ActivationLimit limit) : base(limit)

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
			Control headLine = parent.Controls.Find("headlabel", true).FirstOrDefault();
			if (headLine != null)
			{
				headLine.Font = FormsHelper.HeadlineFont;
				headLine.Location = new Point(20, 20);
				headLine.Width = 422;
			}

			Control noteLabel = parent.Controls.Find("notelabel", true).FirstOrDefault();
			if (noteLabel != null)
			{
				noteLabel.Font = FormsHelper.StandardFont;
				noteLabel.Location = new Point(23, 70);
				noteLabel.Width = 422;
			}

			Control label1 = parent.Controls.Find("label1", true).FirstOrDefault();
			if (label1 != null)
			{
				label1.Location = new Point(26, 170);
			}

			Control Message = parent.Controls.Find("Message", true).FirstOrDefault();
			if (Message != null)
			{
				Message.Font = FormsHelper.SmallFont;
				// The message starts at x 45, to the right of label1 at x 26, and spans 400 × 70
				// pixels.
				Message.Location = new Point(45, 165);
				Message.Size = new Size(400, 70);
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		protected override void PanelShown(bool safeToChange)
		{
			base.PanelShown(safeToChange);

			// Edits the form only when the base class reports it is safe, and searches the whole
			// form so the prompt panels are found wherever they sit.
			if (safeToChange)
			{
				Form form = FindForm();

				Control panelOne = form.Controls.Find("PromptPanel1", true).FirstOrDefault();
				if (panelOne != null)
				{
					// Each panel is removed through its own parent's collection, since it may be
					// nested anywhere in the form.
					panelOne.Parent.Controls.RemoveByKey("PromptPanel1");
				}

				Control panelTwo = form.Controls.Find("PromptPanel2", true).FirstOrDefault();
				if (panelTwo != null)
				{
					panelTwo.Parent.Controls.RemoveByKey("PromptPanel2");
				}

				Control message = form.Controls.Find("Message", true).FirstOrDefault();
				if (message != null)
				{
					// Requires Message to have at least four children, and removes the fourth only
					// when it is a ThemeLabel.
					if (message.Controls[3] is ThemeLabel)
					{
						message.Controls.RemoveAt(3);
					}
				}
			}
		}

		[MethodImpl(MethodImplOptions.NoInlining)]

		public void DisplayNames(Control c)

		{

			// Recursively labels each control with its Name or type name and borders every Panel,
			// handling children before their parent.
			if (c.Controls != null || c.Controls.Count > 0)

			{

				foreach (Control container in c.Controls)

				{

					DisplayNames(container);

				}

			}

			c.Text = c.Name == string.Empty ? c.GetType().ToString() : c.Name;

			Panel panel = c as Panel;

			if (panel != null)

			{

				panel.BorderStyle = BorderStyle.FixedSingle;

			}

		}
	}
}
