/*
 * Collects an expiry date and a free-text note for checking a license out. LoadPanel presets the
 * expiry to three days ahead, and the accept button passes both values to the monitor's Checkout
 * through HandleCheckout. Success returns OK, while a NetworkLicenseException is shown as a
 * warning and any other exception as an error, leaving the panel open for another try.
 */
using System;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5;

public class CheckoutPanel : SplitPanel {
	internal ShadowLabel DetailLabel;
	internal SkinnedPanel ContentPanel;
	internal ShadowLabel TitleLabel;
	internal System.Windows.Forms.DateTimePicker ExpiryPicker;
	internal System.Windows.Forms.TextBox NoteTextBox;
	internal ThemeLabel NoteLabel;
	internal ThemeLabel ExpiryLabel;

	public CheckoutPanel(NetworkLicenseClientLimit limit) : base(limit) {
		InitializeComponent();
	}

	override protected void LoadPanel(SecureLicenseContext context) {
		base.LoadPanel(context);
		// The default uses local time, so a panel loaded at 10:00 on a Monday starts the picker at
		// 10:00 on Thursday.
		this.ExpiryPicker.Value = DateTime.Now.AddDays(3.0);
	}

	private void InitializeComponent() {
		this.DetailLabel = new ShadowLabel();
		this.TitleLabel = new ShadowLabel();
		this.ContentPanel = new SkinnedPanel();
		this.ExpiryPicker = new System.Windows.Forms.DateTimePicker();
		this.NoteTextBox = new System.Windows.Forms.TextBox();
		this.NoteLabel = new ThemeLabel();
		this.ExpiryLabel = new ThemeLabel();
		this.BodyPanel.SuspendLayout();
		this.ContentPanel.SuspendLayout();
		this.SuspendLayout();
		this.SidePanel.Location = new System.Drawing.Point(0, 0);
		this.SidePanel.Size = new System.Drawing.Size(170, 421);
		this.BodyPanel.Controls.Add(this.ContentPanel);
		this.BodyPanel.Controls.Add(this.DetailLabel);
		this.BodyPanel.Controls.Add(this.TitleLabel);
		this.BodyPanel.Location = new System.Drawing.Point(170, 0);
		this.BodyPanel.Size = new System.Drawing.Size(514, 421);
		this.TitleLabel.Location = new System.Drawing.Point(14, 16);
		this.TitleLabel.Name = "lblBottomInfo";
		this.TitleLabel.Size = new System.Drawing.Size(482, 34);
		this.TitleLabel.TabIndex = 1;
		this.TitleLabel.Text = "%sys_panel_checkout_instruction1%";
		this.TitleLabel.ThemeKeys = new string[] { "%sys_checkout_title_theme%", "%sys_title_shadow_theme%" };
		this.DetailLabel.Location = new System.Drawing.Point(16, 50);
		this.DetailLabel.Name = "lblSplitVerticalCoarse";
		this.DetailLabel.Size = new System.Drawing.Size(482, 98);
		this.DetailLabel.TabIndex = 1;
		this.DetailLabel.Text = "%sys_panel_checkout_instruction2%";
		this.ContentPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
		this.ContentPanel.Controls.Add(this.ExpiryPicker);
		this.ContentPanel.Controls.Add(this.NoteTextBox);
		this.ContentPanel.Controls.Add(this.NoteLabel);
		this.ContentPanel.Controls.Add(this.ExpiryLabel);
		this.ContentPanel.Location = new System.Drawing.Point(13, 150);
		this.ContentPanel.Name = "picEditors";
		this.ContentPanel.Rounded = true;
		this.ContentPanel.Size = new System.Drawing.Size(488, 219);
		this.ContentPanel.TabIndex = 2;
		this.ExpiryPicker.Location = new System.Drawing.Point(15, 35);
		this.ExpiryPicker.Name = "dtExpires";
		this.ExpiryPicker.Size = new System.Drawing.Size(200, 23);
		this.ExpiryPicker.TabIndex = 3;
		this.NoteTextBox.Location = new System.Drawing.Point(15, 91);
		this.NoteTextBox.Multiline = true;
		this.NoteTextBox.Name = "txtLostLicenseHint";
		this.NoteTextBox.Size = new System.Drawing.Size(458, 111);
		this.NoteTextBox.TabIndex = 2;
		this.ExpiryLabel.AutoSize = true;
		this.ExpiryLabel.Location = new System.Drawing.Point(15, 15);
		this.ExpiryLabel.Name = "lblExpires";
		this.ExpiryLabel.Size = new System.Drawing.Size(218, 15);
		this.ExpiryLabel.TabIndex = 1;
		this.ExpiryLabel.Text = "%ass_editing_license_lostdate_uitext%";
		this.ExpiryLabel.FontTheme = ThemeFont.Small;
		this.NoteLabel.AutoSize = true;
		this.NoteLabel.Location = new System.Drawing.Point(15, 70);
		this.NoteLabel.Name = "lblHint";
		this.NoteLabel.Size = new System.Drawing.Size(209, 15);
		this.NoteLabel.TabIndex = 1;
		this.NoteLabel.Text = "%ass_editing_license_losthint_uitext%";
		this.NoteLabel.FontTheme = ThemeFont.Small;
		this.AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
		this.Name = "CheckoutPanel";
		this.BodyPanel.ResumeLayout(false);
		this.ContentPanel.ResumeLayout(false);
		this.ContentPanel.PerformLayout();
		this.ResumeLayout(false);
	}

	protected override void InitializePanel() {
		System.Windows.Forms.Button button1 = base.AddBottomButton("%sys_panel_checkout_cancel_button_caption%", 30);
		base.SuperForm.CancelButton = button1;
		button1.Click += CancelButton_Click;
		button1 = base.AddBottomButton("%ass_button_lost_license%");
		base.SuperForm.AcceptButton = button1;
		button1.Click += DoCheckout;
	}

	override protected void UpdateFromTheme() {
		base.UpdateFromTheme();
		this.TitleLabel.Font = base.SuperForm.TitleFont;
		this.DetailLabel.Font = base.SuperForm.NormalFont;
	}

	protected virtual void HandleCheckout() {
		var limit = Limit as NetworkLicenseClientLimit;
		var monitor = limit.GetMonitor(SuperForm.CurrentContext);
		try {
			// The picker's Value is passed as it is, so it includes the time of day carried over
			// from LoadPanel's default.
			monitor.Checkout(this.ExpiryPicker.Value, this.NoteTextBox.Text);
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

	private void DoCheckout(object sender, EventArgs e) {
		HandleCheckout();
	}
}
