/*
 * Reports the time left on the current context's monitor dead-connection timeout and offers a
 * reconnect path and a close path. InitializePanel formats that time into the status text, and
 * LoadPanel wires up the reconnect button. HandleReconnect opens the "409_Locked" page and returns
 * OK from this panel only when that page returns OK. The close button is both the accept and
 * cancel button and returns OK directly.
 */
using System;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5;

public class ConnectionLostPanel : SplitPanel {
	internal ShadowLabel DetailLabel;
	internal ShadowLabel TitleLabel;
	internal ShadowLabel StatusLabel;
	internal SkinnedButton ReconnectButton;

	public ConnectionLostPanel(NetworkLicenseClientLimit limit) : base(limit) {
		InitializeComponent();
	}

	override protected void LoadPanel(SecureLicenseContext context) {
		base.LoadPanel(context);
		this.ReconnectButton.Image = Images.Reconnect;
		this.ReconnectButton.Click += BtnReconnect_Click;
	}

	private void InitializeComponent() {
		this.TitleLabel = new ShadowLabel();
		this.DetailLabel = new ShadowLabel();
		this.ReconnectButton = new SkinnedButton();
		this.StatusLabel = new ShadowLabel();
		this.BodyPanel.SuspendLayout();
		this.SuspendLayout();
		this.SidePanel.Location = new System.Drawing.Point(0, 0);
		this.SidePanel.Size = new System.Drawing.Size(170, 421);
		this.BodyPanel.Controls.Add(this.ReconnectButton);
		this.BodyPanel.Controls.Add(this.StatusLabel);
		this.BodyPanel.Controls.Add(this.DetailLabel);
		this.BodyPanel.Controls.Add(this.TitleLabel);
		this.BodyPanel.Location = new System.Drawing.Point(170, 0);
		this.BodyPanel.Size = new System.Drawing.Size(514, 421);
		this.TitleLabel.Location = new System.Drawing.Point(14, 16);
		this.TitleLabel.Name = "lblBottomInfo";
		this.TitleLabel.Size = new System.Drawing.Size(482, 34);
		this.TitleLabel.TabIndex = 1;
		this.TitleLabel.Text = "%sys_panel_connectionlost_title%";
		this.TitleLabel.ThemeKeys = new string[] { "%sys_connectionlost_title_theme%", "%sys_title_shadow_theme%" };
		this.DetailLabel.Location = new System.Drawing.Point(16, 50);
		this.DetailLabel.Name = "lblWarning";
		this.DetailLabel.Size = new System.Drawing.Size(482, 52);
		this.DetailLabel.TabIndex = 1;
		this.DetailLabel.Text = "%sys_panel_connectionlost_warning%";
		this.ReconnectButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left;
		this.ReconnectButton.Location = new System.Drawing.Point(16, 169);
		this.ReconnectButton.Name = "btnReconnect";
		this.ReconnectButton.ShowShadow = false;
		this.ReconnectButton.Size = new System.Drawing.Size(482, 36);
		this.ReconnectButton.TabIndex = 2;
		this.ReconnectButton.Text = "%sys_panel_connectionlost_retry_button_caption%";
		this.ReconnectButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
		this.ReconnectButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
		this.ReconnectButton.UseVisualStyleBackColor = true;
		this.StatusLabel.Location = new System.Drawing.Point(16, 114);
		this.StatusLabel.Name = "lblSitesInfo";
		this.StatusLabel.Size = new System.Drawing.Size(482, 52);
		this.StatusLabel.TabIndex = 1;
		this.StatusLabel.Text = "%sys_panel_connectionlost_waiting%";
		this.AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
		this.Name = "ConnectionLostPanel";
		this.BodyPanel.ResumeLayout(false);
		this.ResumeLayout(false);
	}

	protected override void InitializePanel() {
		System.Windows.Forms.Button button1 = base.AddBottomButton("%sys_panel_booted_close_button_caption%", 30);
		base.SuperForm.CancelButton = button1;
		base.SuperForm.AcceptButton = button1;
		button1.Click += AcceptButton_Click;
		var limit = Limit as NetworkLicenseClientLimit;
		var monitor = limit.GetMonitor(SuperForm.CurrentContext);
		var dcto = monitor.DeadConnectionTimeoutRemaining;
		// Under one minute the seconds are rounded up, so 0.2 s shows as 1. Otherwise the minutes
		// are rounded, so 90.5 s (about 1.51 min) shows as 2.
		var dctoFormatted = (dcto.TotalMinutes < 1) ? SR.GetString("Panel_ConnectionLost_TimeoutSeconds", Math.Ceiling(dcto.TotalSeconds)) : SR.GetString("Panel_ConnectionLost_TimeoutMinutes", Math.Round(dcto.TotalMinutes));
		this.DetailLabel.Text = SR.GetString("Panel_ConnectionLost_UI_Sites", $"{base.SuperForm.CurrentContext.Identity.GetFriendlyName()}");
		// A zero or negative remaining time selects the no-contacts text, which still receives the
		// formatted value.
		this.StatusLabel.Text = (dcto > TimeSpan.Zero) ? SR.GetString("Panel_ConnectionLost_UI_Warning", dctoFormatted) : SR.GetString("Panel_ConnectionLost_UI_NoContacts", dctoFormatted);
	}

	override protected void UpdateFromTheme() {
		base.UpdateFromTheme();
		this.TitleLabel.Font = base.SuperForm.TitleFont;
		this.DetailLabel.Font = base.SuperForm.NormalFont;
		this.StatusLabel.Font = base.SuperForm.NormalFont;
		this.ReconnectButton.Font = base.SuperForm.NormalFont;
	}

	protected virtual void HandleReconnect() {
		var limit = Limit as NetworkLicenseClientLimit;
		// Results other than OK are ignored, so this panel stays open after the page closes any
		// other way.
		ShowPage(limit as ISuperFormLimit, "409_Locked", delegate (FormResult x) {
			switch (x) {
				case FormResult.OK: {
					Return(FormResult.OK);
					break;
				}
			}
		}, true);
	}

	private void BtnReconnect_Click(object sender, EventArgs e) {
		HandleReconnect();
	}

	private void AcceptButton_Click(object sender, EventArgs e) {
		base.Return(FormResult.OK);
	}
}
