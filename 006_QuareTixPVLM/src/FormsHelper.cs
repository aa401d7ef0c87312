/*
 * Builds and restyles the licensing dialogs' footer UI: it lazily caches five shared fonts, turns
 * binary license resources into images, and swaps a bottom-docked support panel into a form. The
 * panel holds a mail link with a banner image and a phone label. Its hover and click handlers
 * recolor the link and open its mailto target. Before rebuilding, any old panel or link anywhere
 * under the form is detached and disposed, together with the link image. The last helper strips
 * every Click handler from a button through WinForms internals.
 */
using ZaltaVex.Licensing.v5;
using QuareTix.PV.LM.Properties;
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace QuareTix.PV.LM
{
    public static class FormsHelper
    {
        /// <summary>
        /// Backing fields for the lazily created fonts below; each stays null until its property is
        /// first read.
        /// </summary>
        private static System.Drawing.Font headLineFont;
        private static System.Drawing.Font biggerFont;
        private static System.Drawing.Font standardFont;
        private static System.Drawing.Font smallFont;
        private static System.Drawing.Font smallerFont;

        public static System.Drawing.Font HeadlineFont
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // The first read creates the font and later reads return that same instance, so
                // callers share it and must not dispose it; sizes step down 16, 14, 12, 10 and 8
                // points across the five properties.
                return FormsHelper.headLineFont ?? (FormsHelper.headLineFont = new System.Drawing.Font("Microsoft Sans Serif", 16F));
            }
        }

        public static System.Drawing.Font BiggerFont
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return FormsHelper.biggerFont ?? (FormsHelper.biggerFont = new System.Drawing.Font("Microsoft Sans Serif", 14F));
            }
        }

        public static System.Drawing.Font StandardFont
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return FormsHelper.standardFont ?? (FormsHelper.standardFont = new System.Drawing.Font("Microsoft Sans Serif", 12F));
            }
        }

        public static System.Drawing.Font SmallFont
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return FormsHelper.smallFont ?? (FormsHelper.smallFont = new System.Drawing.Font("Microsoft Sans Serif", 10F));
            }
        }

        public static System.Drawing.Font SmallerFont
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return FormsHelper.smallerFont ?? (FormsHelper.smallerFont = new System.Drawing.Font("Microsoft Sans Serif", 8F));
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static System.Drawing.Image GetImageFromResource(LicenseResourceCollection licenseResource, string resKey)
        {
            // The stream is left open because GDI+ needs the source stream to stay alive for as
            // long as the Image is used.
            MemoryStream memoryStream = new MemoryStream(licenseResource.GetBinary(resKey));
            return System.Drawing.Image.FromStream((Stream)memoryStream);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void MoveSupportPanel(System.Windows.Forms.Panel bodyPanel, Control superForm, LicenseResourceCollection licenseResource)
        {
            // Find searches all descendants of superForm, so a panel left from an earlier call is
            // found even when it sits inside bodyPanel.
            Panel panel1 = superForm.Controls.Find("SuppPanel", true).FirstOrDefault<Control>() as Panel;
            if (panel1 != null)
            {
                panel1.Parent.Controls.RemoveByKey("SuppPanel");
                // The panel is detached before disposal, so the later search for supLink no longer
                // sees a link that was inside it.
                FormsHelper.DisposeFooterControl(panel1);
            }
            Control control = superForm.Controls.Find("supLink", true).FirstOrDefault<Control>();
            if (control != null)
            {
                control.Parent.Controls.RemoveByKey("supLink");
                FormsHelper.DisposeFooterControl(control);
            }
            System.Windows.Forms.Panel panel2 = new System.Windows.Forms.Panel()
            {
                Name = "SuppPanel"
            };
            // If a second SuppPanel still exists after the single removal above, the method stops
            // and adds nothing.
            if (superForm.Controls.Find(panel2.Name, true).Any<Control>())
                return;
            panel2.BackColor = System.Drawing.Color.Transparent;
            panel2.Height = 50;
            panel2.Dock = DockStyle.Bottom;
            System.Windows.Forms.LinkLabel linkLabel1 = new System.Windows.Forms.LinkLabel()
            {
                Name = "supLink"
            };
            System.Windows.Forms.LinkLabel linkLabel2 = linkLabel1;
            // As in GetImageFromResource, this stream stays open for the banner image's lifetime;
            // DisposeFooterControl releases that image later.
            MemoryStream memoryStream = new MemoryStream(licenseResource.GetBinary("supBanner"));
            linkLabel2.Image = System.Drawing.Image.FromStream((Stream)memoryStream);
            linkLabel1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            linkLabel1.Padding = new Padding(10, 0, 0, 0);
            // The link sits at x 20 and is 260 wide, ending at 280, so the phone label placed at x
            // 264 overlaps it by 16 pixels.
            linkLabel1.Location = new System.Drawing.Point(20, 10);
            linkLabel1.Width = 260;
            linkLabel1.MouseEnter += new EventHandler(SupportLink_MouseEnter);
            linkLabel1.MouseLeave += new EventHandler(SupportLink_MouseLeave);
            linkLabel1.BackColor = System.Drawing.Color.Transparent;
            linkLabel1.Font = FormsHelper.SmallerFont;
            linkLabel1.Text = Resources.RS_SupportInfoServiceLabel;
            linkLabel1.LinkColor = System.Drawing.Color.Black;
            linkLabel1.Cursor = System.Windows.Forms.Cursors.Hand;
            linkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            linkLabel1.LinkClicked += new LinkLabelLinkClickedEventHandler(SupportLink_LinkClicked);
            System.Windows.Forms.LinkLabel linkLabel3 = linkLabel1;
            int start = 0;
            int length = linkLabel3.Text.Length;
            string linkData = "mailto:" + Resources.RS_SupportInfoEmailAdress;
            // One link spans the whole text, from 0 to Text.Length, so a click anywhere on it
            // yields the mailto string as LinkData.
            linkLabel3.Links.Add(start, length, (object)linkData);
            panel2.Controls.Add((System.Windows.Forms.Control)linkLabel3);
            Label label = new Label() { Name = "supPhone" };
            if (!panel2.Controls.Find(label.Name, false).Any<Control>())
            {
                label.Width = 180;
                label.BackColor = System.Drawing.Color.Transparent;
                label.Font = FormsHelper.SmallerFont;
                label.ForeColor = System.Drawing.Color.Black;
                label.Location = new System.Drawing.Point(264, 10);
                label.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
                label.Text = Resources.RS_SupportInfoPhoneNumber;
                panel2.Controls.Add((System.Windows.Forms.Control)label);
            }
            // The new panel goes into bodyPanel, not superForm; docking to the bottom pins it to
            // the bottom edge of bodyPanel.
            bodyPanel.Controls.Add((System.Windows.Forms.Control)panel2);
        }

        private static void DisposeFooterControl(Control c)
        {
            // Accepts either the link itself or a container holding a supLink descendant.
            System.Windows.Forms.LinkLabel link = (c as System.Windows.Forms.LinkLabel) ?? (c.Controls.Find("supLink", true).FirstOrDefault<Control>() as System.Windows.Forms.LinkLabel);
            // The image reference is taken before c is disposed, and the image is then disposed on
            // its own after c.
            System.Drawing.Image image = link != null ? link.Image : null;
            c.Dispose();
            if (image != null)
                image.Dispose();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void SupportLink_MouseLeave(object s, EventArgs ev)
        {
            ((System.Windows.Forms.LinkLabel)s).LinkColor = System.Drawing.Color.Black;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void SupportLink_MouseEnter(object s, EventArgs ev)
        {
            ((System.Windows.Forms.LinkLabel)s).LinkColor = System.Drawing.Color.FromArgb(226, 11, 20);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void SupportLink_LinkClicked(object s, LinkLabelLinkClickedEventArgs ev)
        {
            try
            {
                // Starting the mailto URI hands it to the system's default mail handler.
                System.Diagnostics.Process.Start(ev.Link.LinkData.ToString());
            }
            catch (Exception)
            {
                // Any failure to start the handler, such as no mail program being registered,
                // shows an error box; the dialog result is discarded.
                int num = (int)MessageBoxEx.Show(Resources.RS_NoMailApplicationFoundMessage, ZaltaVex_Licensing_v5.UI_ErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void ClearButtonClickHandlers(System.Windows.Forms.Button okButton)
        {
            // Looks up the private static key under which Control stores Click handlers, trying
            // both field names; if neither exists, the method returns and leaves the handlers in
            // place.
            FieldInfo obj1 = typeof(Control).GetField("EventClick", BindingFlags.Static | BindingFlags.NonPublic) ?? typeof(Control).GetField("ClickEvent", BindingFlags.Static | BindingFlags.NonPublic);
            if (!(obj1 != (FieldInfo)null))
                return;
            object obj2 = obj1.GetValue((object)okButton);
            EventHandlerList eventHandlerList = (EventHandlerList)okButton.GetType().GetProperty("Events", BindingFlags.Instance | BindingFlags.NonPublic).GetValue((object)okButton, (object[])null);
            // The list holds all Click subscribers as one combined delegate under that key, so
            // this removes every handler at once, not just one.
            eventHandlerList.RemoveHandler(obj2, eventHandlerList[obj2]);
        }
    }
}
