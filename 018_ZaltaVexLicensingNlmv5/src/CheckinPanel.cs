/*
 * Asks the user to confirm checking the license back in. The cancel button returns Cancel, and the
 * check-in button runs HandleCheckin, which asks the current context's monitor to check in and
 * returns OK on success. A failure leaves the panel open and shows the exception: a
 * NetworkLicenseException as a warning, anything else as an error.
 */
using System;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5;

public class CheckinPanel : SplitPanel {
	internal ShadowLabel DetailLabel;
	internal ShadowLabel TitleLabel;

	public CheckinPanel(NetworkLicenseClientLimit limit) : base(limit) {
		InitializeComponent();
	}

	override protected void LoadPanel(SecureLicenseContext context) { }

	private void InitializeComponent() {
		this.TitleLabel = new ShadowLabel();
		this.DetailLabel = new ShadowLabel();
		this.BodyPanel.SuspendLayout();
		this.SuspendLayout();

		this.SidePanel.Location = new System.Drawing.Point(0, 0);
		this.SidePanel.Size = new System.Drawing.Size(170, 421);
		this.BodyPanel.Controls.Add(this.DetailLabel);
		this.BodyPanel.Controls.Add(this.TitleLabel);
		this.BodyPanel.Location = new System.Drawing.Point(170, 0);
		this.BodyPanel.Size = new System.Drawing.Size(514, 421);

		this.TitleLabel.Location = new System.Drawing.Point(14, 16);
		this.TitleLabel.Name = "lblBottomInfo";
		this.TitleLabel.Size = new System.Drawing.Size(482, 34);
		this.TitleLabel.TabIndex = 1;
		this.TitleLabel.Text = "%sys_panel_checkin_instruction1%";
		this.TitleLabel.ThemeKeys = new string[] { "%sys_checkin_title_theme%", "%sys_title_shadow_theme%" };
		this.DetailLabel.Location = new System.Drawing.Point(16, 50);
		this.DetailLabel.Name = "lblSplitHorizontalCoarse";
		this.DetailLabel.Size = new System.Drawing.Size(482, 98);
		this.DetailLabel.TabIndex = 1;
		this.DetailLabel.Text = "%sys_panel_checkin_instruction2%";

		this.AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
		this.Name = "CheckinPanel";
		this.BodyPanel.ResumeLayout(false);
		this.ResumeLayout(false);
	}

	protected override void InitializePanel() {
		System.Windows.Forms.Button button1 = base.AddBottomButton("%ass_button_cancel_checkin%", 30);
		base.SuperForm.CancelButton = button1;
		button1.Click += CancelButton_Click;
		button1 = base.AddBottomButton("%sys_panel_checkin_checkin_button_caption%");
		base.SuperForm.AcceptButton = button1;
		button1.Click += DoCheckin;
	}

	override protected void UpdateFromTheme() {
		base.UpdateFromTheme();
		this.TitleLabel.Font = base.SuperForm.TitleFont;
		this.DetailLabel.Font = base.SuperForm.NormalFont;
	}

	protected virtual void HandleCheckin() {
		var limit = Limit as NetworkLicenseClientLimit;
		var monitor = limit.GetMonitor(SuperForm.CurrentContext);
		// Return runs only after Checkin completes without throwing, so a failed check-in never
		// reports OK to the caller.
		try {
			monitor.Checkin(true);
			Return(FormResult.OK);
		} catch (NetworkLicenseException x) {
			ShowException(null, x, null, MessageBoxExOptions.Warning, System.Windows.Forms.MessageBoxButtons.OK);
		} catch (Exception x) {
			ShowException(null, x, null, MessageBoxExOptions.Error, System.Windows.Forms.MessageBoxButtons.OK);
		}
	}

	private void CancelButton_Click(object sender, EventArgs e) {
		base.Return(FormResult.Cancel);
	}

	private void DoCheckin(object sender, EventArgs e) {
		HandleCheckin();
	}
}
