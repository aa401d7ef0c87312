/*
 * Shows why this client lost its network license. LoadPanel puts the identity's friendly name into
 * the warning and the monitor's lost-license reason into the detail label. A single close button
 * returns OK.
 */
using System;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5;

public class BootedPanel : SplitPanel {
	internal ShadowLabel MessageLabel;
	internal SkinnedPanel ContentPanel;
	internal ThemeLabel DetailLabel;
	internal ThemeLabel HeaderLabel;
	internal ShadowLabel TitleLabel;

	public BootedPanel(NetworkLicenseClientLimit limit) : base(limit) {
		InitializeComponent();
	}

	override protected void LoadPanel(SecureLicenseContext context) {
		base.LoadPanel(context);
		var limit = Limit as NetworkLicenseClientLimit;
		var monitor = limit.GetMonitor(context);
		MessageLabel.Text = SR.GetString("Panel_Booted_UI_Warning", SuperForm.CurrentContext.Identity.GetFriendlyName());
		DetailLabel.Text = monitor.LostLicenseReason.Reason;
	}

	private void InitializeComponent() {
		this.TitleLabel = new ShadowLabel();
		this.MessageLabel = new ShadowLabel();
		this.ContentPanel = new SkinnedPanel();
		this.HeaderLabel = new ThemeLabel();
		this.DetailLabel = new ThemeLabel();
		this.BodyPanel.SuspendLayout();
		this.ContentPanel.SuspendLayout();
		this.SuspendLayout();
		this.SidePanel.Location = new System.Drawing.Point(0, 0);
		this.SidePanel.Size = new System.Drawing.Size(170, 421);
		this.BodyPanel.Controls.Add(this.ContentPanel);
		this.BodyPanel.Controls.Add(this.MessageLabel);
		this.BodyPanel.Controls.Add(this.TitleLabel);
		this.BodyPanel.Location = new System.Drawing.Point(170, 0);
		this.BodyPanel.Size = new System.Drawing.Size(514, 421);
		this.TitleLabel.AutoEllipsis = true;
		this.TitleLabel.Location = new System.Drawing.Point(14, 16);
		this.TitleLabel.Name = "lblSplitFine";
		this.TitleLabel.Size = new System.Drawing.Size(482, 34);
		this.TitleLabel.TabIndex = 1;
		this.TitleLabel.Text = "%sys_panel_booted_instruction1%";
		this.TitleLabel.ThemeKeys = new string[] { "%sys_booted_title_theme%", "%sys_title_shadow_theme%" };
		this.TitleLabel.FontTheme = ThemeFont.Title;
		this.MessageLabel.Location = new System.Drawing.Point(16, 50);
		this.MessageLabel.Name = "lblSplitCoarse";
		this.MessageLabel.Size = new System.Drawing.Size(482, 55);
		this.MessageLabel.TabIndex = 1;
		this.MessageLabel.Text = "%sys_panel_server_window_caption%";
		this.MessageLabel.FontTheme = ThemeFont.Normal;
		this.ContentPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
		this.ContentPanel.Controls.Add(this.DetailLabel);
		this.ContentPanel.Controls.Add(this.HeaderLabel);
		this.ContentPanel.Location = new System.Drawing.Point(13, 109);
		this.ContentPanel.Name = "picEditors";
		this.ContentPanel.Rounded = true;
		this.ContentPanel.Size = new System.Drawing.Size(488, 280);
		this.ContentPanel.TabIndex = 3;
		this.HeaderLabel.Location = new System.Drawing.Point(15, 15);
		this.HeaderLabel.Name = "lblReasonHeader";
		this.HeaderLabel.Size = new System.Drawing.Size(458, 24);
		this.HeaderLabel.TabIndex = 1;
		this.HeaderLabel.Text = "%sys_panel_server_reason_header%";
		this.HeaderLabel.FontTheme = ThemeFont.Header;
		this.DetailLabel.Location = new System.Drawing.Point(15, 39);
		this.DetailLabel.Name = "lblReason";
		this.DetailLabel.Size = new System.Drawing.Size(458, 223);
		this.DetailLabel.TabIndex = 1;
		this.DetailLabel.FontTheme = ThemeFont.Normal;
		this.AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
		this.Name = "BootedPanel";
		this.BodyPanel.ResumeLayout(false);
		this.ContentPanel.ResumeLayout(false);
		this.ResumeLayout(false);
	}

	protected override void InitializePanel() {
		// This one button is both the accept and cancel button, so Enter and Escape also close the
		// panel with OK.
		System.Windows.Forms.Button btnCheckout = base.AddBottomButton("%sys_panel_booted_close_button_caption%", 30);
		base.SuperForm.CancelButton = btnCheckout;
		base.SuperForm.AcceptButton = btnCheckout;
		btnCheckout.Click += AcceptButton_Click;
	}

	private void AcceptButton_Click(object sender, EventArgs e) {
		base.Return(FormResult.OK);
	}
}
