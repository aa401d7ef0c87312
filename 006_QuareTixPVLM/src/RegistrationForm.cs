/*
 * Restyles the licensing library's registration panel so it matches this program's layout. After
 * the base theme is applied, UpdateFromTheme fixes panel geometry and finds child controls by name
 * to set fonts, widths and positions. It also adds a support image read from the license file
 * resources. When the panel is shown, PanelShown moves the support panel into the form, and
 * DisplayNames labels and outlines controls so the layout can be inspected.
 */
using System.Linq;
using ZaltaVex.Licensing.v5;
using System.Windows.Forms;
using System.Drawing;
using System.Resources;
using QuareTix.PV.LM.Properties;

namespace QuareTix.PV.LM
{
    public class RegistrationForm : RegistrationPanel
    {
        public RegistrationForm(RegistrationLimit limit) : base(limit)
        {
        }

        /// <summary>
        /// The base theme runs first so that the fixed sizes below override it; if the order were
        /// swapped, the base call would apply its own layout afterwards.
        /// </summary>
        protected override void UpdateFromTheme()
        {
            base.UpdateFromTheme();

            {
                // The side panel is 220 wide and the body starts at x=220, so the two abut and
                // fill 734 by 421.
                this.SidePanel.Location = new Point(0, 0);
                this.SidePanel.Size = new Size(220, 421);
            }

            {
                this.BodyPanel.Location = new Point(220, 0);
                this.BodyPanel.Size = new Size(514, 421);
            }
            
            // Find with true searches all descendants of the body's parent by name; any name that
            // is not found is skipped.
            var parentControls = BodyPanel.Parent;

            var prObj = parentControls.Controls.Find("headline1", true).FirstOrDefault() as Label;
            if (prObj != null)
            {
                prObj.Font = FormsHelper.HeadlineFont;
                prObj.Text = ZaltaVex_Licensing_v5.UI_RegistrationTitle;
                // A width of 185 keeps the title clear of the support image placed at x=200.
                prObj.Width = 185;

            }

            //Add custom support image;
            PictureBox p = new PictureBox();
            // The image is read from the license file's resources under the key
            // "SupportInfoImage".
            p.Image = FormsHelper.GetImageFromResource(Limit.License.LicenseFile.Resources, "SupportInfoImage");
            p.AutoSize = true;
            p.Location = new Point(200, 17);
            prObj.Parent.Controls.Add(p);


            var noLabel = parentControls.Controls.Find("SNLabel", true).FirstOrDefault();
            if (noLabel != null)
            {
                noLabel.Font = FormsHelper.StandardFont;
                noLabel.Width = 420;

            }

            var freeButtonPanel = parentControls.Controls.Find("FreeButtonPanel", true).FirstOrDefault();
            if (freeButtonPanel != null)
            {
                freeButtonPanel.Location = new Point(0, 170);
            }

            var sp = parentControls.Controls.Find("supportInfo", true).FirstOrDefault();
            if (sp != null)
            {
                sp.Location = new Point(20, 0);
            }

            var foreConTrol = parentControls.Controls.Find("ProductCodesPanel", true).FirstOrDefault();
            if (foreConTrol != null)
            {
                foreConTrol.Width = 420;
            }

            var userConTrol = parentControls.Controls.Find("IDCodePanel", true).FirstOrDefault();
            if(userConTrol != null)
            {
                userConTrol.Width = 420;
            }

            var prompt = parentControls.Controls.Find("Prompt", true).FirstOrDefault();
            if(prompt != null)
            {
                prompt.Font = FormsHelper.StandardFont;
                prompt.Width = 420;
                // The cast requires the control named "Prompt" to be a PromptMaskedEdit; setting
                // SelectionStart to 0 puts the caret at the start of the input.
                var prompt2 = (PromptMaskedEdit) prompt;
                prompt2.SelectionStart = 0;
            }
        }

        protected override void PanelShown(bool safeToChange)
        {
            base.PanelShown(safeToChange);

            // The support panel is only moved when the base reports that changing the layout is
            // safe.
            if (safeToChange)
            {
                var form = this.FindForm();

                FormsHelper.MoveSupportPanel(BodyPanel, form, this.Limit.License.LicenseFile.Resources);
            }
        }


        /// <summary>
        /// The walk is depth first, so children are labelled before their parent. Unnamed controls
        /// show their type name, and named controls show their Name. PromptMaskedEdit is skipped so
        /// that its masked text is kept, and panels get a single border with zero margin and
        /// padding so their bounds are visible.
        /// </summary>
        public void DisplayNames(Control c)
        {
            // Recursive call if this control contains other controls (C1Sizer for example)
            if (c.Controls != null || c.Controls.Count > 0)
            {
                foreach (Control container in c.Controls)
                {
                    DisplayNames(container);
                }
            }
            if (c.Name == string.Empty)
            {
                c.Text = c.GetType().ToString();

            }
            else
            {
                if (!(c is PromptMaskedEdit))
                {
                    c.Text = c.Name;
                }
            }

            #region Set Control properties
            if (c is Panel panel)
            {
                panel.BorderStyle = BorderStyle.FixedSingle;
                panel.Margin = new Padding(0);
                panel.Padding = new Padding(0);

                return;
            }

            #endregion

        }

    }
}
