/*
 * Rebuilds the trial panel's body into one top-down flow layout holding a logo, the heading and
 * message labels found anywhere in the parent container, and a label and input taken from a panel
 * named _customPanel. The two fields keep those last controls, so a later theme pass can add them
 * again once the custom panel has been emptied. PanelShown moves the support panel only when the
 * base reports it is safe.
 */
using System;
using System.Linq;
using ZaltaVex.Licensing.v5;
using QuareTix.PV.LM.Properties;
using Timer = System.Windows.Forms.Timer;
using System.Security.Permissions;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.LM
{
/// <summary>
/// Trial panel whose layout is replaced after each base theme update.
/// </summary>
public class TrialForm : TrialPanel
{
/// <summary>
/// Kept from the first pass so later passes can reuse the control after it has left _customPanel.
/// </summary>
private System.Windows.Forms.Control _savedLabel;
private System.Windows.Forms.Control _savedTextBox;
[MethodImpl(MethodImplOptions.NoInlining)] public
TrialForm(TrialLimit
limit) : base(limit
) {
}

[MethodImpl(MethodImplOptions.NoInlining)] public
void DisplayNames(Control
c) {
// Recurses first, so every descendant is relabelled before its parent.
foreach (Control o in c.Controls)
{
DisplayNames(o)
;
}

// A control with an empty Name shows its type name instead, e.g. "System.Windows.Forms.Panel".
c.Text=c.Name == string.Empty ? c.GetType().ToString() : c.Name;

Panel p = c as Panel;
if (p != null) p.BorderStyle = BorderStyle.FixedSingle;
}

[MethodImpl(MethodImplOptions.NoInlining)] protected override
void UpdateFromTheme(
) {
base.UpdateFromTheme();

// Side panel and body sit side by side: 220 plus 514 gives a 734-pixel-wide, 421-pixel-high area.
SidePanel.Location = new Point(0, 0);
SidePanel.Size = new Size(220, 421);
BodyPanel.Location = new Point(220, 0);
BodyPanel.Size = new Size(514, 421);

Control container = BodyPanel.Parent;

//check to see if the container title has been changed
string existingTitle = string.Empty;
if (ZaltaVex_Licensing_v5.UI_RegistrationTitle.Contains(""))
    existingTitle = ZaltaVex_Licensing_v5.UI_RegistrationTitle.Substring(0, ZaltaVex_Licensing_v5.UI_RegistrationTitle.IndexOf("", StringComparison.Ordinal));
if (container.Text.IndexOf(existingTitle, StringComparison.Ordinal) == -1)
    container.Text = string.Format(ZaltaVex_Licensing_v5.UI_RegistrationTitle, container.Text);

Label label = container.Controls.Find("lblHeading", true).FirstOrDefault() as Label;
Label label2 = container.Controls.Find("lblMessage", true).FirstOrDefault() as Label;

// Clears the body before the flow panel is added, so repeated theme updates don't stack copies.
BodyPanel.Controls.Clear();

FlowLayoutPanel container1 = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, Location = new System.Drawing.Point(100, 100), AutoSize = true };

PictureBox logo = new PictureBox { Image = FormsHelper.GetImageFromResource(Limit.License.LicenseFile.Resources, "ZaltaVexLogo.png"), AutoSize = true };
container1.Controls.Add(logo);

if (label != null)
{
    label.Width = 200;
    label.Height = 20;
    label.Font = FormsHelper.StandardFont;
    label.Margin = new Padding(0, 10, 0, 0);
    container1.Controls.Add(label);
};
if (label2 != null)
{
    label2.Width = 300;
    label2.Height = 20;
    label2.Font = FormsHelper.StandardFont;
    label2.Margin = new Padding(0);
    container1.Controls.Add(label2);
};

var panel = container.Controls.Find("_customPanel", true).FirstOrDefault() as Panel;
if(panel != null)
{
    //we found the custom panel...remove ourselves
    panel.Parent.Controls.RemoveByKey(this.Name);

    //now work with it.  Assume there are 2 controls, first is text box and second is label
    if (panel.Controls.Count > 1)
    {
        // Index 1 is taken before index 0, because adding a control to container1 moves it out of
        // the panel. Taking index 0 first would shift the label down to index 0.
        var linkLabel = panel.Controls[1] as Label;
        if (linkLabel != null)
        {
            linkLabel.Width = 350;
            linkLabel.Height = 20;
            linkLabel.Margin = new Padding(0, 50, 0, 0);
            linkLabel.Font = FormsHelper.SmallFont;
            _savedLabel = linkLabel;
            container1.Controls.Add(linkLabel);
        }

        {
        var textbox = panel.Controls[0];
        textbox.Width = 260;
        textbox.Margin = new Padding(4, 5, 0, 0);
        _savedTextBox = textbox;
        container1.Controls.Add(textbox);
        }
    }
}
else if (_savedLabel != null && _savedTextBox != null)
{
    //we have stored controls, use them
    container1.Controls.Add(_savedLabel);
    // Adding a control here detaches it from wherever it currently sits.
    container1.Controls.Add(_savedTextBox);
}

BodyPanel.Controls.Add(container1);

// Focus goes to the company text box if one exists anywhere in the container.
Control focusControl = container.Controls.Find("_companyTextBox", true).FirstOrDefault();
if (focusControl != null) focusControl.Focus();
}

[MethodImpl(MethodImplOptions.NoInlining)] protected override
void PanelShown(bool safeToChange) {
base.PanelShown(safeToChange
);
if (safeToChange)
{
var f = this.FindForm();
FormsHelper.MoveSupportPanel(base.BodyPanel, f, base.Limit.License.LicenseFile.Resources);
}
}}
}
