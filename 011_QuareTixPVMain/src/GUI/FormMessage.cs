/*
 * Shows a topmost progress dialog for a multi-step run, with four step labels that are highlighted
 * in turn, a progress bar for inverters, and area progress shown either as a bar or as a plain
 * number. The caller moves through the steps with the Begin... methods and SetLabelMethod. Each of
 * these returns cancelRequested, so cancellation is polled by the caller rather than raised as an
 * event. The Cancel button only sets that flag. Bar colors come from ColorsPV, with a black header
 * color replaced by a fixed blue.
 */
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.Win;
using Infragistics.Win.UltraWinProgressBar;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Fortschrittsdialog mit den einzelnen Schritten und einer Abbrechen-Schaltfläche
    /// </summary>
    public class FormMessage : Form
    {
        /// <summary>
        /// Set to true only by the Cancel button and read back by every step and progress call;
        /// nothing after the constructor resets it to false.
        /// </summary>
        private bool cancelRequested;
        /// <summary>
        /// True when area progress is written as a number into labelAreaValue instead of moving
        /// progressBarAreas; fixed once by SetAreaDisplayMode in the constructor.
        /// </summary>
        private bool showValueAsText;
        private IContainer components = null;
        private Label labelThirdStep;
        private Button buttonCancel;
        private Label labelHeader;
        private Label labelFourthStep;
        private Label labelSecondStep;
        private UltraProgressBar progressBarInverters;
        private UltraProgressBar progressBarAreas;
        private Label labelFirstStep;
        private Panel panelButtons;
        private TableLayoutPanel tableLayoutPanel;
        private ToolTip toolTip;
        private Panel panelAreaProgress;
        private Label labelAreaValue;

        /// <summary>
        /// Konstruktor von FormMessage
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public FormMessage(int anzahlWR, int anzahlAreas)
        {
            ObfuscatorRuntime.StartupHook.Initialize();
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            BackColor = ColorsPV.Instance.BackGround;
            cancelRequested = false;
            labelSecondStep.Visible = true;
            labelFourthStep.Visible = true;
            labelThirdStep.Visible = true;
            buttonCancel.Enabled = true;
            // The inverter bar starts with a range of 0 to anzahlWR; SetLabelMethod later
            // overwrites Maximum with wrMax.
            progressBarInverters.Maximum = anzahlWR;
            progressBarInverters.Minimum = 0;
            // Centers the button from the form width after InitializeComponent has applied the
            // size from resources.
            buttonCancel.Left = Width / 2 - buttonCancel.Width / 2;
            SetProgressBarColors(progressBarInverters);
            SetProgressBarColors(progressBarAreas);
            // More than one area switches to the text display; zero or one area keeps the progress
            // bar.
            SetAreaDisplayMode(anzahlAreas > 1);
        }

        /// <summary>
        /// Hebt den ersten Schritt hervor und liefert, ob abgebrochen wurde.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool BeginFirstStep()
        {
            SetActive(labelFirstStep);
            return cancelRequested;
        }

        /// <summary>
        /// setzt die Farben des Fortschrittsbalkens
        /// </summary>
        /// <param name="pgb"></param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetProgressBarColors(UltraProgressBar pgb)
        {
            Color fontColor = ColorsPV.Instance.HeadersAndDiagram;
            // Compares ARGB values because Color equality also checks the color's name, so a black
            // read from settings might not equal Color.Black.
            if (fontColor.ToArgb() == Color.Black.ToArgb())
            {
                fontColor = Color.FromArgb(1, 99, 164);
            }
            // Lighter gradient end color made by adding 70 to each channel, capped at 255; the
            // fallback (1, 99, 164) gives (71, 169, 234).
            Color fontColor2 = Color.FromArgb(System.Math.Min(fontColor.R + 70, 255), System.Math.Min(fontColor.G + 70, 255), System.Math.Min(fontColor.B + 70, 255));
            ((AppearanceBase)pgb.FillAppearance).BackColor = fontColor;
            ((AppearanceBase)pgb.FillAppearance).ForeColor = Color.White;
            ((AppearanceBase)pgb.FillAppearance).BackColor2 = fontColor2;
            ((AppearanceBase)pgb.Appearance).BackColor = ColorsPV.Instance.BackGround;
            ((AppearanceBase)pgb.Appearance).BorderColor = ColorsPV.Instance.BorderColor;
            ((AppearanceBase)pgb.Appearance).ForeColor = fontColor;
        }

        /// <summary>
        /// Bold font plus the header color mark the step that is currently running.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetActive(Label labels)
        {
            labels.Font = GuiConfig.Instance.BoldFont;
            labels.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
        }

        /// <summary>
        /// Restores the normal font and black text for a step that is no longer current.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetInactive(Label label)
        {
            label.Font = GuiConfig.Instance.AlsavexFont;
            label.ForeColor = Color.Black;
        }

        /// <summary>
        /// Hebt den zweiten Schritt hervor und liefert, ob abgebrochen wurde.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool BeginSecondStep()
        {
            SetInactive(labelFirstStep);
            SetActive(labelSecondStep);
            return cancelRequested;
        }

        /// <summary>
        /// Hebt den vierten Schritt hervor und liefert, ob abgebrochen wurde.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool BeginFourthStep()
        {
            // Only the third label is reset, so the second stays highlighted if no SetLabelMethod
            // call with a nonzero max came before.
            SetInactive(labelThirdStep);
            SetActive(labelFourthStep);
            return cancelRequested;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetAreaDisplayMode(bool hasNegWr)
        {
            ((Control)progressBarAreas).Visible = !hasNegWr;
            labelAreaValue.Visible = hasNegWr;
            labelAreaValue.Text = "";
            showValueAsText = hasNegWr;
        }

        /// <summary>
        /// setzt ProgressBars (Vortschrittsbalken) in die Form.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool SetLabelMethod(int wrAnzahl, int wrMax, int Value, int max)
        {
            // A zero count leaves the inverter bar and highlight untouched. For example, (3, 10,
            // 0, 0) shows 3 of 10 and highlights step two, while (0, 0, 5, 20) highlights step
            // three and shows 5 of 20 or the text "5". If both values are nonzero, step three wins
            // because its block runs last.
            if (wrAnzahl != 0)
            {
                SetInactive(labelThirdStep);
                SetActive(labelSecondStep);
                progressBarInverters.Maximum = wrMax;
                progressBarInverters.Value = wrAnzahl;
            }
            if (max != 0)
            {
                SetInactive(labelSecondStep);
                SetActive(labelThirdStep);
                if (showValueAsText)
                {
                    // In text mode only Value is shown; max is not displayed.
                    labelAreaValue.Text = Value.ToString();
                }
                else
                {
                    progressBarAreas.Maximum = max;
                    progressBarAreas.Value = Value;
                }
            }
            return cancelRequested;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            // Running work is not stopped here; the caller sees the flag only on its next step or
            // progress call.
            cancelRequested = true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Dispose(bool disposing)
        {
            // components holds the tooltip created in InitializeComponent.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls and applies their text and layout from the form's resources.
        /// panelAreaProgress holds both labelAreaValue and progressBarAreas in one table cell,
        /// which is what lets SetAreaDisplayMode switch between them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormMessage));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            labelThirdStep = new Label();
            buttonCancel = new Button();
            labelHeader = new Label();
            labelFourthStep = new Label();
            labelSecondStep = new Label();
            progressBarInverters = new UltraProgressBar();
            progressBarAreas = new UltraProgressBar();
            labelFirstStep = new Label();
            panelButtons = new Panel();
            tableLayoutPanel = new TableLayoutPanel();
            toolTip = new ToolTip(components);
            panelAreaProgress = new Panel();
            labelAreaValue = new Label();
            panelButtons.SuspendLayout();
            tableLayoutPanel.SuspendLayout();
            panelAreaProgress.SuspendLayout();
            SuspendLayout();
            resources.ApplyResources(labelThirdStep, HiddenStrings.HiddenStringTable.Get(319718));
            labelThirdStep.Name = HiddenStrings.HiddenStringTable.Get(319748);
            buttonCancel.Cursor = Cursors.Hand;
            resources.ApplyResources(buttonCancel, HiddenStrings.HiddenStringTable.Get(319778));
            buttonCancel.Name = HiddenStrings.HiddenStringTable.Get(319796);
            toolTip.SetToolTip(buttonCancel, resources.GetString(HiddenStrings.HiddenStringTable.Get(319814)));
            buttonCancel.UseVisualStyleBackColor = true;
            buttonCancel.Click += new System.EventHandler(buttonCancel_Click);
            resources.ApplyResources(labelHeader, HiddenStrings.HiddenStringTable.Get(319848));
            labelHeader.Name = HiddenStrings.HiddenStringTable.Get(319866);
            resources.ApplyResources(labelFourthStep, HiddenStrings.HiddenStringTable.Get(319884));
            labelFourthStep.Name = HiddenStrings.HiddenStringTable.Get(319914);
            resources.ApplyResources(labelSecondStep, HiddenStrings.HiddenStringTable.Get(319944));
            labelSecondStep.Name = HiddenStrings.HiddenStringTable.Get(319974);
            progressBarInverters.BorderStyle = UIElementBorderStyle.Solid;
            appearance1.BackGradientStyle = GradientStyle.Vertical;
            resources.ApplyResources(appearance1.FontData, HiddenStrings.HiddenStringTable.Get(320004));
            resources.ApplyResources(appearance1, HiddenStrings.HiddenStringTable.Get(320048));
            appearance1.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(320074);
            progressBarInverters.FillAppearance = appearance1;
            resources.ApplyResources(progressBarInverters, HiddenStrings.HiddenStringTable.Get(320096));
            progressBarInverters.Name = HiddenStrings.HiddenStringTable.Get(320134);
            progressBarInverters.UseAppStyling = false;
            progressBarInverters.UseOsThemes = DefaultableBoolean.False;
            progressBarAreas.BorderStyle = UIElementBorderStyle.Solid;
            appearance2.BackGradientStyle = GradientStyle.Vertical;
            resources.ApplyResources(appearance2.FontData, HiddenStrings.HiddenStringTable.Get(320172));
            resources.ApplyResources(appearance2, HiddenStrings.HiddenStringTable.Get(320216));
            appearance2.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(320242);
            progressBarAreas.FillAppearance = appearance2;
            resources.ApplyResources(progressBarAreas, HiddenStrings.HiddenStringTable.Get(320264));
            progressBarAreas.Name = HiddenStrings.HiddenStringTable.Get(320302);
            progressBarAreas.UseAppStyling = false;
            progressBarAreas.UseOsThemes = DefaultableBoolean.False;
            resources.ApplyResources(labelFirstStep, HiddenStrings.HiddenStringTable.Get(320340));
            labelFirstStep.Name = HiddenStrings.HiddenStringTable.Get(320370);
            panelButtons.Controls.Add(buttonCancel);
            resources.ApplyResources(panelButtons, HiddenStrings.HiddenStringTable.Get(320400));
            panelButtons.Name = HiddenStrings.HiddenStringTable.Get(320426);
            resources.ApplyResources(tableLayoutPanel, HiddenStrings.HiddenStringTable.Get(320452));
            tableLayoutPanel.Controls.Add(panelAreaProgress, 1, 7);
            tableLayoutPanel.Controls.Add(labelHeader, 1, 1);
            tableLayoutPanel.Controls.Add(labelFirstStep, 1, 3);
            tableLayoutPanel.Controls.Add(labelSecondStep, 1, 4);
            tableLayoutPanel.Controls.Add(progressBarInverters, 1, 5);
            tableLayoutPanel.Controls.Add(labelThirdStep, 1, 6);
            tableLayoutPanel.Controls.Add(labelFourthStep, 1, 8);
            tableLayoutPanel.Name = HiddenStrings.HiddenStringTable.Get(320490);
            panelAreaProgress.Controls.Add(labelAreaValue);
            panelAreaProgress.Controls.Add(progressBarAreas);
            resources.ApplyResources(panelAreaProgress, HiddenStrings.HiddenStringTable.Get(320528));
            panelAreaProgress.Name = HiddenStrings.HiddenStringTable.Get(320544);
            resources.ApplyResources(labelAreaValue, HiddenStrings.HiddenStringTable.Get(320560));
            labelAreaValue.Name = HiddenStrings.HiddenStringTable.Get(320596);
            resources.ApplyResources(this, HiddenStrings.HiddenStringTable.Get(320632));
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(tableLayoutPanel);
            Controls.Add(panelButtons);
            MaximizeBox = false;
            MinimizeBox = false;
            Name = HiddenStrings.HiddenStringTable.Get(320646);
            TopMost = true;
            panelButtons.ResumeLayout(false);
            tableLayoutPanel.ResumeLayout(false);
            tableLayoutPanel.PerformLayout();
            panelAreaProgress.ResumeLayout(false);
            panelAreaProgress.PerformLayout();
            ResumeLayout(false);
        }
    }
}
