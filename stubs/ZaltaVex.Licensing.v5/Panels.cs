// Plain stand-in for the wizard ("SuperForm") of the ZaltaVex licensing library and its pages (no
// registry serves it). Written from the calls of 006 and 018: each page builds the named controls
// that 006 looks up, takes the user's input, checks it, and then refuses, as there is no licence
// and no licence server. Texts come from the absent string table (SR): they show their keys.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZaltaVex.Licensing.v5 {
	/// <summary>The wizard window that hosts one page at a time.</summary>
	public class SuperForm : Form {
		private readonly Panel pageHost;

		public SuperForm(SecureLicenseContext context) {
			Context = context;
			Text = SR.GetString("UI_Title");
			ClientSize = new Size(734, 471);
			NormalFont = new Font(FontFamily.GenericSansSerif, 9f);
			TitleFont = new Font(FontFamily.GenericSansSerif, 14f, FontStyle.Bold);
			Skin = new Skin();
			Result = FormResult.Cancel;
			// Pages sit three levels below the form: frame, host, page.
			var frame = new Panel { Name = "Frame", Dock = DockStyle.Fill };
			pageHost = new Panel { Name = "PageHost", Dock = DockStyle.Fill };
			frame.Controls.Add(pageHost);
			Controls.Add(frame);
		}

		public SecureLicenseContext Context { get; private set; }

		public SecureLicenseContext CurrentContext {
			get { return Context; }
		}

		public Font NormalFont { get; private set; }
		public Font TitleFont { get; private set; }
		public Skin Skin { get; private set; }
		public FormResult Result { get; private set; }
		public SplitPanel CurrentPanel { get; private set; }

		/// <summary>Shows a page: it is set up, loaded, themed and told that it is shown.</summary>
		public void ShowPanel(SplitPanel panel) {
			pageHost.Controls.Clear();
			CurrentPanel = panel;
			panel.Dock = DockStyle.Fill;
			pageHost.Controls.Add(panel);
			panel.Initialize();
			panel.LoadPanel(Context);
			panel.UpdateFromTheme();
			panel.PanelShown(true);
		}

		public void Return(FormResult result) {
			Result = result;
			DialogResult = result == FormResult.OK || result == FormResult.Continue ? DialogResult.OK : DialogResult.Cancel;
			Close();
		}
	}

	/// <summary>A wizard page: a side panel, a body panel and a row of buttons at the bottom.</summary>
	public class SplitPanel : UserControl {
		private readonly FlowLayoutPanel bottomPanel;
		private bool initialized;
		private bool built;

		public SplitPanel(Limit limit) {
			Limit = limit;
			Size = new Size(734, 471);
			SidePanel = new Panel { Name = "SidePanel", Location = new Point(0, 0), Size = new Size(220, 421) };
			BodyPanel = new Panel { Name = "BodyPanel", Location = new Point(220, 0), Size = new Size(514, 421) };
			bottomPanel = new FlowLayoutPanel { Name = "BottomPanel", Dock = DockStyle.Bottom, Height = 40, FlowDirection = FlowDirection.RightToLeft };
			Controls.Add(SidePanel);
			Controls.Add(BodyPanel);
			Controls.Add(bottomPanel);
		}

		public Limit Limit { get; private set; }
		public Panel SidePanel { get; private set; }
		public Panel BodyPanel { get; private set; }

		public SuperForm SuperForm {
			get { return FindForm() as SuperForm; }
		}

		internal void Initialize() {
			if (initialized)
				return;
			initialized = true;
			InitializePanel();
		}

		protected internal virtual void InitializePanel() {
		}

		protected internal virtual void LoadPanel(SecureLicenseContext context) {
		}

		/// <summary>Builds the page's own controls the first time, then applies the theme's fonts.</summary>
		protected internal virtual void UpdateFromTheme() {
			if (!built) {
				built = true;
				BuildContent();
			}
			if (SuperForm != null)
				BodyPanel.Font = SuperForm.NormalFont;
		}

		protected internal virtual void PanelShown(bool safeToChange) {
		}

		internal virtual void BuildContent() {
		}

		public Button AddBottomButton(string text) {
			return AddBottomButton(text, 0);
		}

		public Button AddBottomButton(string text, int spacing) {
			var button = new SkinnedButton { Text = text, AutoSize = true, Margin = new Padding(3, 3, 3 + spacing, 3) };
			bottomPanel.Controls.Add(button);
			return button;
		}

		public void ClearBottomControls() {
			bottomPanel.Controls.Clear();
		}

		protected void Return(FormResult result) {
			if (SuperForm != null)
				SuperForm.Return(result);
		}

		protected DialogResult ShowMessageBox(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) {
			return (DialogResult)MessageBoxEx.Show(text, caption, buttons, icon);
		}

		protected DialogResult ShowException(string text, Exception exception, string caption, MessageBoxExOptions options, MessageBoxButtons buttons) {
			return ShowMessageBox((text ?? string.Empty) + exception.Message, caption, buttons, options == MessageBoxExOptions.Error ? MessageBoxIcon.Error : MessageBoxIcon.Warning);
		}

		/// <summary>Shows another page of the licence. The stand-in licence has no other pages: the answer is Cancel.</summary>
		protected void ShowPage(ISuperFormLimit limit, string pageId, Action<FormResult> resultHandler, bool modal) {
			if (resultHandler != null)
				resultHandler(FormResult.Cancel);
		}

		/// <summary>Shows an error message on the page (label "ErrorText").</summary>
		protected internal void ShowError(string errorId) {
			Label error = BodyPanel.Controls.Find("ErrorText", true).FirstOrDefault() as Label;
			if (error == null) {
				error = new Label { Name = "ErrorText", ForeColor = Color.Red, AutoSize = false, Size = new Size(424, 40), Location = new Point(20, 250) };
				BodyPanel.Controls.Add(error);
			}
			error.Text = SR.GetString(errorId);
			error.Visible = true;
		}

		internal static Label NewLabel(string name, string text, int x, int y) {
			return new Label { Name = name, Text = text, Location = new Point(x, y), AutoSize = false, Size = new Size(424, 23) };
		}
	}

	/// <summary>Online activation: the user enters the purchase code; the activation is refused.</summary>
	public class ActivationPanel : SplitPanel {
		public ActivationPanel(ActivationLimit limit) : base(limit) {
		}

		internal override void BuildContent() {
			BodyPanel.Controls.Add(NewLabel("headerlabel", SR.GetString("UI_ActivateHeader"), 20, 20));
			var center = new Panel { Name = "CenterContent", Location = new Point(20, 65), Size = new Size(424, 65) };
			center.Controls.Add(NewLabel("CodeLabel", SR.GetString("UI_PurchaseCode"), 0, 0));
			center.Controls.Add(new TextBox { Name = "PurchaseCodeText", Location = new Point(0, 28), Width = 424 });
			BodyPanel.Controls.Add(center);
			var noteHost = new Panel { Name = "NoteHost", Location = new Point(0, 120), Size = new Size(444, 90) };
			var note = new Panel { Name = "note_area", Size = new Size(444, 90) };
			note.Controls.Add(NewLabel("NoteTitle", SR.GetString("UI_ActivateNote"), 0, 0));
			note.Controls.Add(NewLabel("NoteText", SR.GetString("UI_ActivateTimeRemaining"), 0, 30));
			noteHost.Controls.Add(note);
			noteHost.Controls.Add(new Panel { Name = "Panel1" });
			BodyPanel.Controls.Add(noteHost);
			var advanced = new Panel { Name = "AdvancedArea", Location = new Point(20, 191), Size = new Size(424, 85) };
			advanced.Controls.Add(NewLabel("label1", SR.GetString("UI_ActivateAdvanced"), 0, 20));
			advanced.Controls.Add(new LinkLabel { Name = "downloadlink", Text = SR.GetString("UI_DownloadLink"), Location = new Point(0, 53) });
			BodyPanel.Controls.Add(advanced);
			BodyPanel.Controls.Add(new SkinnedButton { Name = "manuallink", Text = SR.GetString("UI_ActivateManually"), Location = new Point(20, 290) });
			BodyPanel.Controls.Add(new SkinnedButton { Name = "offlinelink", Text = SR.GetString("UI_ActivateOffline"), Location = new Point(20, 330) });
			var errorArea = new Panel { Name = "ErrorArea", Location = new Point(20, 370), Size = new Size(424, 40) };
			errorArea.Controls.Add(new Label { Name = "Label3" });
			BodyPanel.Controls.Add(errorArea);
		}

		/// <summary>Activates online with the purchase code entered; there is no activation server, so it is refused.</summary>
		public void HandleActivateOnline() {
			Control code = BodyPanel.Controls.Find("PurchaseCodeText", true).FirstOrDefault();
			if (code == null || code.Text.Trim().Length == 0) {
				ShowError("E_MissingPurchaseCode");
				return;
			}
			ShowError("E_ActivationRefused");
		}

		/// <summary>Postpones the activation: the wizard ends without a licence.</summary>
		public void HandleActivateLater() {
			Return(FormResult.Cancel);
		}
	}

	/// <summary>Manual activation: the request code is shown, the user pastes the answer; it is refused.</summary>
	public class ActivateManuallyPanel : SplitPanel {
		public ActivateManuallyPanel(ActivationLimit limit) : base(limit) {
		}

		internal override void BuildContent() {
			BodyPanel.Controls.Add(NewLabel("headlabel", SR.GetString("UI_ActivateManuallyHeader"), 20, 20));
			BodyPanel.Controls.Add(NewLabel("bodylabel", SR.GetString("UI_ActivateManuallyBody"), 18, 63));
			// The request code identifies this installation; the stand-in derives it from the machine name.
			BodyPanel.Controls.Add(new TextBox { Name = "CodeText", ReadOnly = true, Location = new Point(20, 180), Width = 424, Text = Math.Abs(Environment.MachineName.GetHashCode()).ToString("X8") });
			BodyPanel.Controls.Add(new TextBox { Name = "RecoveryLinkText", Location = new Point(20, 210), Width = 424 });
			var recovery = new Panel { Name = "recoverylink", Location = new Point(20, 240), Size = new Size(424, 40) };
			var copyCode = new SkinnedButton { Name = "CopyCode", Text = SR.GetString("UI_CopyCode") };
			copyCode.Click += (sender, e) => Clipboard.SetText(BodyPanel.Controls.Find("CodeText", true)[0].Text);
			recovery.Controls.Add(copyCode);
			recovery.Controls.Add(new SkinnedButton { Name = "CopyLink", Text = SR.GetString("UI_CopyLink") });
			BodyPanel.Controls.Add(recovery);
			var panel = new Panel { Name = "Panel", Location = new Point(5, 105), Size = new Size(444, 60) };
			panel.Controls.Add(new Label { Name = "Label1" });
			panel.Controls.Add(new PictureBox { Name = "PictureBox_error" });
			panel.Controls.Add(new Label { Name = "Label2" });
			BodyPanel.Controls.Add(panel);
			AddBottomButton(SR.GetString("UI_Activate")).Click += (sender, e) => HandleActivate();
		}

		private void HandleActivate() {
			if (BodyPanel.Controls.Find("RecoveryLinkText", true)[0].Text.Trim().Length == 0) {
				ShowError("E_MissingActivationAnswer");
				return;
			}
			ShowError("E_ActivationRefused");
		}
	}

	/// <summary>Deactivation: there is no activated licence to give back, so it is refused.</summary>
	public class DeactivationPanel : SplitPanel {
		public DeactivationPanel(ActivationLimit limit) : base(limit) {
		}

		internal override void BuildContent() {
			BodyPanel.Controls.Add(NewLabel("headlabel", SR.GetString("UI_DeactivateHeader"), 20, 20));
			BodyPanel.Controls.Add(NewLabel("notelabel", SR.GetString("UI_DeactivateNote"), 23, 70));
			BodyPanel.Controls.Add(NewLabel("label1", string.Empty, 26, 170));
			var message = new Panel { Name = "Message", Location = new Point(45, 165), Size = new Size(400, 70) };
			message.Controls.Add(new PictureBox());
			message.Controls.Add(new Label { Text = SR.GetString("UI_DeactivateMessage") });
			message.Controls.Add(new Label());
			message.Controls.Add(new ThemeLabel { Text = SR.GetString("UI_DeactivatePrompt") });
			BodyPanel.Controls.Add(message);
			BodyPanel.Controls.Add(new Panel { Name = "PromptPanel1" });
			BodyPanel.Controls.Add(new Panel { Name = "PromptPanel2" });
			AddBottomButton(SR.GetString("UI_Deactivate")).Click += (sender, e) => ShowError("E_NotActivated");
		}
	}

	/// <summary>Trial: the user enters the company name; no trial time is left, so the trial is refused.</summary>
	public class TrialPanel : SplitPanel {
		public TrialPanel(TrialLimit limit) : base(limit) {
		}

		internal override void BuildContent() {
			BodyPanel.Controls.Add(NewLabel("lblHeading", SR.GetString("UI_TrialHeader"), 20, 20));
			BodyPanel.Controls.Add(NewLabel("lblMessage", SR.GetString("UI_TrialMessage"), 20, 50));
			var custom = new Panel { Name = "_customPanel", Location = new Point(20, 90), Size = new Size(424, 60) };
			custom.Controls.Add(new TextBox { Name = "_companyTextBox", Width = 260 });
			custom.Controls.Add(new Label { Name = "_companyLabel", Text = SR.GetString("UI_TrialCompany") });
			// Beside the body panel, not in it: the page may clear the body panel before it looks this panel up.
			Controls.Add(custom);
			AddBottomButton(SR.GetString("UI_ContinueTrial")).Click += (sender, e) => HandleContinue();
		}

		private void HandleContinue() {
			Control company = Controls.Find("_companyTextBox", true).FirstOrDefault();
			if (company == null || company.Text.Trim().Length == 0) {
				ShowError("E_MissingCompany");
				return;
			}
			ShowError("E_TrialExpired");
		}
	}

	/// <summary>Registration: the user enters the serial number; it is checked for completeness and then refused.</summary>
	public class RegistrationPanel : SplitPanel {
		public RegistrationPanel(RegistrationLimit limit) : base(limit) {
		}

		internal override void BuildContent() {
			var header = new Panel { Name = "HeaderPanel", Location = new Point(0, 0), Size = new Size(514, 60) };
			header.Controls.Add(NewLabel("headline1", SR.GetString("UI_RegistrationHeader"), 20, 20));
			BodyPanel.Controls.Add(header);
			BodyPanel.Controls.Add(NewLabel("SNLabel", SR.GetString("UI_SerialNumber"), 20, 70));
			var codes = new Panel { Name = "ProductCodesPanel", Location = new Point(20, 100), Size = new Size(424, 30) };
			codes.Controls.Add(new PromptMaskedEdit { Name = "Prompt", Mask = ">AAAAA-AAAAA-AAAAA-AAAAA", PromptChar = '_', Width = 420 });
			BodyPanel.Controls.Add(codes);
			BodyPanel.Controls.Add(new Panel { Name = "IDCodePanel", Location = new Point(20, 135), Size = new Size(424, 30) });
			var free = new Panel { Name = "FreeButtonPanel", Location = new Point(0, 170), Size = new Size(514, 40) };
			free.Controls.Add(new Panel { Name = "supportInfo" });
			BodyPanel.Controls.Add(free);
			AddBottomButton(SR.GetString("UI_Register")).Click += (sender, e) => HandleRegister();
		}

		private void HandleRegister() {
			var prompt = (PromptMaskedEdit)BodyPanel.Controls.Find("Prompt", true)[0];
			if (!prompt.MaskCompleted) {
				ShowError("E_IncompleteSerialNumber");
				return;
			}
			ShowError("E_SerialNumberRefused");
		}
	}
}
