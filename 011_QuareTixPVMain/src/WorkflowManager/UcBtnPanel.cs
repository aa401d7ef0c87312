/*
 * Provides a wizard navigation bar of step buttons plus Back and Next buttons, each step button
 * identified by the page name stored in its Tag. The constructor loads images and a header
 * background from configured paths, replaces the designer tags, and registers the step buttons in
 * a dictionary. ArrangeButtons then places the enabled ones in a row, and it runs again on every
 * resize. ActivateButton swaps images to mark the current step. Clicks are forwarded to three
 * delegates the host assigns, and those delegates must be set before the user clicks anything.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.Misc;
using static System.IO.File;

namespace QuareTix.PV.Main.WorkflowManager
{
    /// <summary>
    /// Implements IUcBtnPanel, so the host drives the bar through string ids equal to the button
    /// tags.
    /// </summary>
    public class UcBtnPanel : UserControl, IUcBtnPanel
    {
        /// <summary>
        /// The gap in pixels between step buttons when the panel is wider than 1000 px.
        /// </summary>
        private const int BUTTON_SPACE_MIN = 15;
        private const int BUTTON_SPACE_MAX = 7;

        /// <summary>
        /// Holds only step buttons, keyed by tag, not Back or Next. IsEnabled decides whether
        /// ArrangeButtons lays a button out, and any lookup with an unknown id throws
        /// KeyNotFoundException.
        /// </summary>
        private readonly Dictionary<string, MyButton> _buttonControlList;

        public UcBtnPanel()
        {
            InitializeComponent();
            _buttonControlList = new Dictionary<string, MyButton>();

            // Every UltraButton returned here, Back and Next included, is then given a fixed
            // height of 50 px.
            GuiConfig.Instance.ConfigureControls(this);
            foreach (var button in GuiConfig.GetAllControls(this).OfType<UltraButton>())
            {
                button.Height = 50;
            }

            // Unlike the logo below, this path is not checked first, so the header image file must
            // exist or the constructor fails.
            BackgroundImage = new Bitmap(ConfigInfo.ImageHeaderPath);
            BackgroundImageLayout = ImageLayout.Stretch;

            pbCompanyLogo.Visible = ProgramInfo.CompanyLogoVisible;
            // If the logo file is missing, the picture box keeps whatever image it already has.
            if (Exists(ConfigInfo.ImageCompanyTopPath))
            {
                pbCompanyLogo.Image = new Bitmap(ConfigInfo.ImageCompanyTopPath);
            }

            // Each call keeps the designer images for any state whose file is missing.
            SetButtonImages(btnNext, ConfigInfo.ImageNextPath);
            SetButtonImages(btnBack, ConfigInfo.ImageBackPath);
            SetButtonImages(btnWelcome, ConfigInfo.ImageWelcomePath);
            SetButtonImages(btnSystemType, ConfigInfo.ImageProjectSelection);
            SetButtonImages(btnDesign3D, ConfigInfo.Image3DVisuPath);
            SetButtonImages(btnPvModules, ConfigInfo.ImageModulPath);
            SetButtonImages(btnProjectData, ConfigInfo.ImageProjectdataPath);
            SetButtonImages(btnInverters, ConfigInfo.ImageModulVerschaltungPath);
            SetButtonImages(btnResults, ConfigInfo.ImageSimulationPath);
            SetButtonImages(btnConsumption, ConfigInfo.ImageVerbrauchPath);
            SetButtonImages(btnGenerator, ConfigInfo.ImageZusatzgeneratorPath);
            SetButtonImages(btnClusters, ConfigInfo.ImageBatterieWrPath);
            SetButtonImages(btnBatterySystem, ConfigInfo.ImageBatterieSystem);
            SetButtonImages(btnCircuitPlan, ConfigInfo.ImagePlanPath);
            SetButtonImages(btnEconomics, ConfigInfo.ImageEconomyPath);
            // Both economy buttons share one image set, and they also share one tooltip text.
            SetButtonImages(btnVariant, ConfigInfo.ImageEconomyPath);
            SetButtonImages(btnCable, ConfigInfo.ImageCablePath);
            SetButtonImages(btnPresentation, ConfigInfo.ImageResultsPath);

            // These tags replace the designer tags, e.g. btnBack becomes "Back", not "Previous".
            // They are the ids that ActivateButton, the dictionary and GoToSelectedItem use: the page
            // names that WorkflowSetting keys its steps by.
            btnNext.Tag = "Next";
            btnBack.Tag = "Back";
            btnWelcome.Tag = "ucWelcome";
            btnSystemType.Tag = "ucSystem";
            btnProjectData.Tag = "ucProject";
            btnConsumption.Tag = "ucVerbrauch";
            btnGenerator.Tag = "ucZusatzgenerator";
            btnClusters.Tag = "ucClusters";
            btnBatterySystem.Tag = "ucBatterySystem";
            btnDesign3D.Tag = "uc3DVisualization";
            btnPvModules.Tag = "ucPvField";
            btnInverters.Tag = "ucInverters";
            btnCable.Tag = "ucCable";
            btnCircuitPlan.Tag = "ucPlan";
            btnEconomics.Tag = "ucEconomy";
            btnVariant.Tag = "ucEconomyOffGrid";
            btnResults.Tag = "ucResults";
            btnPresentation.Tag = "ucPresentation";

            // Tags must stay unique, because Add throws on a duplicate key.
            _buttonControlList.Add(btnWelcome.Tag.ToString(), new MyButton {Button = btnWelcome, IsEnabled = true});
            _buttonControlList.Add(btnProjectData.Tag.ToString(), new MyButton {Button = btnProjectData, IsEnabled = true});
            _buttonControlList.Add(btnSystemType.Tag.ToString(), new MyButton {Button = btnSystemType, IsEnabled = true});
            _buttonControlList.Add(btnConsumption.Tag.ToString(), new MyButton {Button = btnConsumption, IsEnabled = true});
            _buttonControlList.Add(btnDesign3D.Tag.ToString(), new MyButton {Button = btnDesign3D, IsEnabled = true});
            _buttonControlList.Add(btnPvModules.Tag.ToString(), new MyButton {Button = btnPvModules, IsEnabled = true});
            _buttonControlList.Add(btnInverters.Tag.ToString(), new MyButton {Button = btnInverters, IsEnabled = true});
            _buttonControlList.Add(btnBatterySystem.Tag.ToString(), new MyButton {Button = btnBatterySystem, IsEnabled = true});
            _buttonControlList.Add(btnCable.Tag.ToString(), new MyButton {Button = btnCable, IsEnabled = true});
            _buttonControlList.Add(btnCircuitPlan.Tag.ToString(), new MyButton {Button = btnCircuitPlan, IsEnabled = true});
            _buttonControlList.Add(btnGenerator.Tag.ToString(), new MyButton {Button = btnGenerator, IsEnabled = true});
            _buttonControlList.Add(btnClusters.Tag.ToString(), new MyButton {Button = btnClusters, IsEnabled = true});
            _buttonControlList.Add(btnEconomics.Tag.ToString(), new MyButton {Button = btnEconomics, IsEnabled = true});
            _buttonControlList.Add(btnVariant.Tag.ToString(), new MyButton {Button = btnVariant, IsEnabled = true});
            _buttonControlList.Add(btnResults.Tag.ToString(), new MyButton {Button = btnResults, IsEnabled = true});
            _buttonControlList.Add(btnPresentation.Tag.ToString(), new MyButton {Button = btnPresentation, IsEnabled = true});
        }

        /// <summary>
        /// Only the panel reads these delegates. The click handlers call them without a null check,
        /// so the host must assign all three before the bar is used.
        /// </summary>
        public GoToFixPageEvent GoToNextPage { private get; set; }
        public GoToFixPageEvent GoToPreviousPage { private get; set; }
        public GoToPageEvent GoToSelectedItem { private get; set; }

        /// <summary>
        /// Marks one button as the current step and clears the mark from the step marked before.
        /// The mark stores the button's normal image in ImageBackgroundDisabled as a spare slot. An
        /// id matching no tag just clears the mark.
        /// </summary>
        public void ActivateButton(string id)
        {
            // Tooltips are rewritten from resource strings on every activation, overwriting the
            // designer tooltips.
            AssignTooltips();

            foreach (var controlButtonsInWorkflow in GuiConfig.GetAllControls(this).OfType<UltraButton>())
            {
                // A non-null ImageBackgroundDisabled means this button was marked by an earlier
                // call. Restoring it before the match test lets the same id be activated twice in
                // a row: the second call restores the normal image and then stores it again,
                // instead of storing the pressed image as the normal one.
                if (controlButtonsInWorkflow.Appearance.ImageBackgroundDisabled != null)
                {
                    controlButtonsInWorkflow.Appearance.Image = controlButtonsInWorkflow.Appearance.ImageBackgroundDisabled;
                    controlButtonsInWorkflow.Appearance.ImageBackgroundDisabled = null;
                    controlButtonsInWorkflow.UseHotTracking = DefaultableBoolean.True;
                }

                if (controlButtonsInWorkflow.Tag.ToString().Equals(id))
                {
                    // If the button has no pressed image, it shows no image while it is the active
                    // step.
                    controlButtonsInWorkflow.Appearance.ImageBackgroundDisabled = (Image) controlButtonsInWorkflow.Appearance.Image;

                    controlButtonsInWorkflow.Appearance.Image = controlButtonsInWorkflow.PressedAppearance.Image;

                    controlButtonsInWorkflow.UseHotTracking = DefaultableBoolean.False;
                }
            }
        }

        public void ArrangeButtons()
        {
            // Buttons switched off are skipped here and keep their old location; hidden ones are
            // made invisible by SetButtonVisibility.
            // Order comes from enumerating the dictionary, which for add-only use follows the
            // order of the Add calls in the constructor. Reordering those calls reorders the bar.
            var buttons = _buttonControlList.Where(kv => kv.Value.IsEnabled).Select(kv => kv.Value.Button).ToList();

            // Starts at 1 because the first enabled button stays where it is and anchors the row.
            // With zero or one enabled button, nothing moves. Example at 950 px: a previous button
            // at X = 10 with width 60 gives the next button X = 10 + 60 + 9 = 79, on the same Y.
            for (var i = 1; i < buttons.Count; i++)
            {
                // Spacing grows with the bar's width and is capped above 1000 px. At 925 px it is
                // 7; at 950 px it is 7 + 0.10667 * 25 = 9.67, cut to 9; at 1000 px it is 7 + 8 =
                // 15, so the formula meets the cap there. Below 925 px the term goes negative, so
                // at 850 px the formula gives 7 - 8 = -1; the gap is held at 0 so buttons only touch.
                var spaceWidth = Width > 1000
                    ? BUTTON_SPACE_MIN
                    : Math.Max(0, (int) (7 + 0.10666666666666667*(Width - 925d)));

                buttons[i].Location = new Point(
                    buttons[i - 1].Location.X + buttons[i - 1].Width + (int) spaceWidth,
                    buttons[i - 1].Location.Y);
            }
        }

        /// <summary>
        /// Only sets the flag and neither relayouts nor changes Visible, so the caller must call
        /// ArrangeButtons to see the change.
        /// </summary>
        public void SetButtonEnabled(string id, bool isEnabled)
        {
            _buttonControlList[id].IsEnabled = isEnabled;
        }

        /// <summary>
        /// Sets visibility and the layout flag together, so a hidden button leaves the row at the
        /// next ArrangeButtons. A later SetButtonEnabled(id, true) puts it back into the layout
        /// while it stays invisible.
        /// </summary>
        public void SetButtonVisibility(string id, bool isVisible)
        {
            _buttonControlList[id].IsEnabled = isVisible;
            _buttonControlList[id].Button.Visible = isVisible;
        }

        /// <summary>
        /// The way the host re-enables Back, which OnBackClick disables on each click.
        /// </summary>
        public void SetStatusBtnBack(bool isEnabled)
        {
            btnBack.Enabled = isEnabled;
        }

        public void SetStatusBtnNext(bool isEnabled)
        {
            btnNext.Enabled = isEnabled;
        }

        /// <summary>
        /// Passes the clicked button's tag, the page name set in the constructor, as the target
        /// page. Navigation runs synchronously under the wait cursor, and if GoToSelectedItem
        /// throws, the default cursor is not restored.
        /// </summary>
        private void OnStepButtonClick(object sender, EventArgs e)
        {
            Cursor = ColorsPV.Instance.GardazoWaitCursor;
            GoToSelectedItem(((UltraButton) sender).Tag.ToString());
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Loads the normal, hover and pressed images from sibling files whose names are built from
        /// one base path. A state whose file does not exist keeps its current image.
        /// </summary>
        private void SetButtonImages(UltraButtonBase button, string imagePath)
        {
            var info = new FileInfo(imagePath);
            var extension = info.Extension;

            if (Exists(imagePath))
            {
                button.Appearance.Image = new Bitmap(imagePath);
            }

            // The suffix from LSK_Hover goes in front of the extension, so "x.png" becomes "x" +
            // suffix + ".png". Replace changes every occurrence of the extension text in the path,
            // and a path without an extension makes Replace throw ArgumentException because the
            // text to replace would be empty.
            var hover = imagePath.Replace(extension, Properties.Resources.LSK_Hover + extension);
            if (Exists(hover))
            {
                button.HotTrackAppearance.Image = new Bitmap(hover);
            }

            var press = imagePath.Replace(extension, Properties.Resources.LSK_Pressed + extension);
            if (Exists(press))
            {
                button.PressedAppearance.Image = new Bitmap(press);
            }
        }

        /// <summary>
        /// Called from ActivateButton, so these texts replace the designer tooltips once the first
        /// step is activated.
        /// </summary>
        private void AssignTooltips()
        {
            toolTip.SetToolTip(btnNext, Properties.Resources.RS_Weiter);
            toolTip.SetToolTip(btnBack, Properties.Resources.RS_Zurueck);
            toolTip.SetToolTip(btnWelcome, Properties.Resources.RS_Willkommen);
            toolTip.SetToolTip(btnSystemType, Properties.Resources.RS_ArtDerAnlage);
            toolTip.SetToolTip(btnProjectData, Properties.Resources.RS_Projektdaten);
            toolTip.SetToolTip(btnConsumption, Properties.Resources.RS_Verbrauch);
            toolTip.SetToolTip(btnGenerator, Properties.Resources.RS_Zusatzgenerator);
            toolTip.SetToolTip(btnClusters, Properties.Resources.RS_Clusters);
            toolTip.SetToolTip(btnBatterySystem, Properties.Resources.RS_Batteriesystem);
            toolTip.SetToolTip(btnDesign3D, Properties.Resources.RS_3D_Planung);
            toolTip.SetToolTip(btnPvModules, Properties.Resources.RS_PVModule);
            toolTip.SetToolTip(btnInverters, Properties.Resources.RS_WechselrichterPlural);
            toolTip.SetToolTip(btnCable, Properties.Resources.RS_Kabels);
            toolTip.SetToolTip(btnEconomics, Properties.Resources.RS_Wirtschaftlichkeit);
            toolTip.SetToolTip(btnVariant, Properties.Resources.RS_Wirtschaftlichkeit);
            toolTip.SetToolTip(btnResults, Properties.Resources.RS_Ergebnisse);
            toolTip.SetToolTip(btnPresentation, Properties.Resources.RS_Presentation);
            toolTip.SetToolTip(btnCircuitPlan, Properties.Resources.RS_Schaltplan);
        }

        /// <summary>
        /// Back stays disabled after the click until the host calls SetStatusBtnBack(true), so
        /// further clicks during and after navigation do nothing.
        /// </summary>
        private void OnBackClick(object sender, EventArgs e)
        {
            Cursor = ColorsPV.Instance.GardazoWaitCursor;
            btnBack.Enabled = false;
            GoToPreviousPage();
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Mirrors OnBackClick: Next stays disabled until SetStatusBtnNext(true).
        /// </summary>
        private void OnNextClick(object sender, EventArgs e)
        {
            Cursor = ColorsPV.Instance.GardazoWaitCursor;
            btnNext.Enabled = false;
            GoToNextPage();
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Keeps the button spacing in step with the width-dependent gap in ArrangeButtons.
        /// </summary>
        private void UcBtnPanel_Resize(object sender, EventArgs e)
        {
            ArrangeButtons();
        }

        /// <summary>
        /// Disposes the designer container, which owns the tooltip component.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout. The Tag values and most images set here are replaced by the
        /// constructor afterwards. The Resize handler is attached at the end, after the control's
        /// own size has been applied from resources.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuareTix.PV.Main.WorkflowManager.UcBtnPanel));
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance49 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance51 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance53 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.btnBack = new Infragistics.Win.Misc.UltraButton();
            this.btnNext = new Infragistics.Win.Misc.UltraButton();
            this.btnProjectData = new Infragistics.Win.Misc.UltraButton();
            this.btnPvModules = new Infragistics.Win.Misc.UltraButton();
            this.btnInverters = new Infragistics.Win.Misc.UltraButton();
            this.btnCable = new Infragistics.Win.Misc.UltraButton();
            this.btnEconomics = new Infragistics.Win.Misc.UltraButton();
            this.btnResults = new Infragistics.Win.Misc.UltraButton();
            this.btnConsumption = new Infragistics.Win.Misc.UltraButton();
            this.btnGenerator = new Infragistics.Win.Misc.UltraButton();
            this.btnClusters = new Infragistics.Win.Misc.UltraButton();
            this.btnVariant = new Infragistics.Win.Misc.UltraButton();
            this.btnWelcome = new Infragistics.Win.Misc.UltraButton();
            this.btnSystemType = new Infragistics.Win.Misc.UltraButton();
            this.btnCircuitPlan = new Infragistics.Win.Misc.UltraButton();
            this.btnBatterySystem = new Infragistics.Win.Misc.UltraButton();
            this.btnDesign3D = new Infragistics.Win.Misc.UltraButton();
            this.btnPresentation = new Infragistics.Win.Misc.UltraButton();
            this.pbCompanyLogo = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.pbCompanyLogo)).BeginInit();
            this.SuspendLayout();
            // 
            // btnBack
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.BackColor2 = System.Drawing.Color.Transparent;
            appearance1.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance1.Image = ((object)(resources.GetObject("appearance1.Image")));
            appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.btnBack.Appearance = appearance1;
            this.btnBack.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnBack.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance2.BorderColor = System.Drawing.Color.Transparent;
            appearance2.Image = ((object)(resources.GetObject("appearance2.Image")));
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "";
            this.btnBack.HotTrackAppearance = appearance2;
            this.btnBack.ImageSize = new System.Drawing.Size(23, 23);
            resources.ApplyResources(this.btnBack, "btnBack");
            this.btnBack.Name = "btnBack";
            appearance3.BorderColor = System.Drawing.Color.Transparent;
            appearance3.Image = ((object)(resources.GetObject("appearance3.Image")));
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "";
            this.btnBack.PressedAppearance = appearance3;
            this.btnBack.ShowFocusRect = false;
            this.btnBack.ShowOutline = false;
            this.btnBack.TabStop = false;
            this.btnBack.Tag = "Previous";
            this.toolTip.SetToolTip(this.btnBack, resources.GetString("btnBack.ToolTip"));
            this.btnBack.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnBack.Click += new System.EventHandler(this.OnBackClick);
            // 
            // btnNext
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.Image = ((object)(resources.GetObject("appearance4.Image")));
            appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "";
            this.btnNext.Appearance = appearance4;
            this.btnNext.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnNext.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance5.BorderColor = System.Drawing.Color.Transparent;
            appearance5.Image = ((object)(resources.GetObject("appearance5.Image")));
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "";
            this.btnNext.HotTrackAppearance = appearance5;
            this.btnNext.ImageSize = new System.Drawing.Size(23, 23);
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.Name = "btnNext";
            appearance6.BorderColor = System.Drawing.Color.Transparent;
            appearance6.Image = ((object)(resources.GetObject("appearance6.Image")));
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            this.btnNext.PressedAppearance = appearance6;
            this.btnNext.ShowFocusRect = false;
            this.btnNext.ShowOutline = false;
            this.btnNext.TabStop = false;
            this.btnNext.Tag = "Next";
            this.toolTip.SetToolTip(this.btnNext, resources.GetString("btnNext.ToolTip"));
            this.btnNext.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnNext.Click += new System.EventHandler(this.OnNextClick);
            // 
            // btnProjectData
            // 
            this.btnProjectData.AcceptsFocus = false;
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.BackColor2 = System.Drawing.Color.Transparent;
            appearance7.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance7.Image = ((object)(resources.GetObject("appearance7.Image")));
            appearance7.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            this.btnProjectData.Appearance = appearance7;
            this.btnProjectData.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnProjectData.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance8.BorderColor = System.Drawing.Color.Transparent;
            appearance8.Image = ((object)(resources.GetObject("appearance8.Image")));
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "";
            this.btnProjectData.HotTrackAppearance = appearance8;
            this.btnProjectData.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnProjectData, "btnProjectData");
            this.btnProjectData.Name = "btnProjectData";
            appearance9.BorderColor = System.Drawing.Color.Transparent;
            appearance9.Image = ((object)(resources.GetObject("appearance9.Image")));
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "";
            this.btnProjectData.PressedAppearance = appearance9;
            this.btnProjectData.ShowFocusRect = false;
            this.btnProjectData.ShowOutline = false;
            this.btnProjectData.TabStop = false;
            this.btnProjectData.Tag = "ProjectData";
            this.toolTip.SetToolTip(this.btnProjectData, resources.GetString("btnProjectData.ToolTip"));
            this.btnProjectData.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnProjectData.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnPvModules
            // 
            appearance10.BackColor = System.Drawing.Color.Transparent;
            appearance10.BackColor2 = System.Drawing.Color.Transparent;
            appearance10.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance10.Image = ((object)(resources.GetObject("appearance10.Image")));
            appearance10.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            resources.ApplyResources(appearance10, "appearance10");
            appearance10.ForceApplyResources = "";
            this.btnPvModules.Appearance = appearance10;
            this.btnPvModules.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnPvModules.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance11.BorderColor = System.Drawing.Color.Transparent;
            appearance11.Image = ((object)(resources.GetObject("appearance11.Image")));
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            resources.ApplyResources(appearance11, "appearance11");
            appearance11.ForceApplyResources = "";
            this.btnPvModules.HotTrackAppearance = appearance11;
            this.btnPvModules.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnPvModules, "btnPvModules");
            this.btnPvModules.Name = "btnPvModules";
            appearance12.BorderColor = System.Drawing.Color.Transparent;
            appearance12.Image = ((object)(resources.GetObject("appearance12.Image")));
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            resources.ApplyResources(appearance12, "appearance12");
            appearance12.ForceApplyResources = "";
            this.btnPvModules.PressedAppearance = appearance12;
            this.btnPvModules.ShowFocusRect = false;
            this.btnPvModules.ShowOutline = false;
            this.btnPvModules.TabStop = false;
            this.btnPvModules.Tag = "PVModul";
            this.toolTip.SetToolTip(this.btnPvModules, resources.GetString("btnPvModules.ToolTip"));
            this.btnPvModules.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnPvModules.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnInverters
            // 
            appearance13.BackColor = System.Drawing.Color.Transparent;
            appearance13.BackColor2 = System.Drawing.Color.Transparent;
            appearance13.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance13.Image = ((object)(resources.GetObject("appearance13.Image")));
            appearance13.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance13.FontData, "appearance13.FontData");
            resources.ApplyResources(appearance13, "appearance13");
            appearance13.ForceApplyResources = "";
            this.btnInverters.Appearance = appearance13;
            this.btnInverters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnInverters.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance14.BorderColor = System.Drawing.Color.Transparent;
            appearance14.Image = ((object)(resources.GetObject("appearance14.Image")));
            resources.ApplyResources(appearance14.FontData, "appearance14.FontData");
            resources.ApplyResources(appearance14, "appearance14");
            appearance14.ForceApplyResources = "";
            this.btnInverters.HotTrackAppearance = appearance14;
            this.btnInverters.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnInverters, "btnInverters");
            this.btnInverters.Name = "btnInverters";
            appearance15.BorderColor = System.Drawing.Color.Transparent;
            appearance15.Image = ((object)(resources.GetObject("appearance15.Image")));
            resources.ApplyResources(appearance15.FontData, "appearance15.FontData");
            resources.ApplyResources(appearance15, "appearance15");
            appearance15.ForceApplyResources = "";
            this.btnInverters.PressedAppearance = appearance15;
            this.btnInverters.ShowFocusRect = false;
            this.btnInverters.ShowOutline = false;
            this.btnInverters.TabStop = false;
            this.btnInverters.Tag = "Inverter";
            this.toolTip.SetToolTip(this.btnInverters, global::QuareTix.PV.Main.Properties.Resources.RS_WechselrichterPlural);
            this.btnInverters.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnInverters.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnCable
            // 
            appearance16.BackColor = System.Drawing.Color.Transparent;
            appearance16.BackColor2 = System.Drawing.Color.Transparent;
            appearance16.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance16.Image = ((object)(resources.GetObject("appearance16.Image")));
            appearance16.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance16.FontData, "appearance16.FontData");
            resources.ApplyResources(appearance16, "appearance16");
            appearance16.ForceApplyResources = "";
            this.btnCable.Appearance = appearance16;
            this.btnCable.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnCable.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance17.BorderColor = System.Drawing.Color.Transparent;
            appearance17.Image = ((object)(resources.GetObject("appearance17.Image")));
            resources.ApplyResources(appearance17.FontData, "appearance17.FontData");
            resources.ApplyResources(appearance17, "appearance17");
            appearance17.ForceApplyResources = "";
            this.btnCable.HotTrackAppearance = appearance17;
            this.btnCable.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnCable, "btnCable");
            this.btnCable.Name = "btnCable";
            appearance18.BorderColor = System.Drawing.Color.Transparent;
            appearance18.Image = ((object)(resources.GetObject("appearance18.Image")));
            resources.ApplyResources(appearance18.FontData, "appearance18.FontData");
            resources.ApplyResources(appearance18, "appearance18");
            appearance18.ForceApplyResources = "";
            this.btnCable.PressedAppearance = appearance18;
            this.btnCable.ShowFocusRect = false;
            this.btnCable.ShowOutline = false;
            this.btnCable.TabStop = false;
            this.btnCable.Tag = "Cable";
            this.toolTip.SetToolTip(this.btnCable, resources.GetString("btnCable.ToolTip"));
            this.btnCable.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnCable.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnEconomics
            // 
            appearance19.BackColor = System.Drawing.Color.Transparent;
            appearance19.BackColor2 = System.Drawing.Color.Transparent;
            appearance19.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance19.Image = ((object)(resources.GetObject("appearance19.Image")));
            appearance19.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance19.FontData, "appearance19.FontData");
            resources.ApplyResources(appearance19, "appearance19");
            appearance19.ForceApplyResources = "";
            this.btnEconomics.Appearance = appearance19;
            this.btnEconomics.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnEconomics.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance20.BorderColor = System.Drawing.Color.Transparent;
            appearance20.Image = ((object)(resources.GetObject("appearance20.Image")));
            resources.ApplyResources(appearance20.FontData, "appearance20.FontData");
            resources.ApplyResources(appearance20, "appearance20");
            appearance20.ForceApplyResources = "";
            this.btnEconomics.HotTrackAppearance = appearance20;
            this.btnEconomics.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnEconomics, "btnEconomics");
            this.btnEconomics.Name = "btnEconomics";
            appearance21.BorderColor = System.Drawing.Color.Transparent;
            appearance21.Image = ((object)(resources.GetObject("appearance21.Image")));
            resources.ApplyResources(appearance21.FontData, "appearance21.FontData");
            resources.ApplyResources(appearance21, "appearance21");
            appearance21.ForceApplyResources = "";
            this.btnEconomics.PressedAppearance = appearance21;
            this.btnEconomics.ShowFocusRect = false;
            this.btnEconomics.ShowOutline = false;
            this.btnEconomics.TabStop = false;
            this.btnEconomics.Tag = "Economics";
            this.toolTip.SetToolTip(this.btnEconomics, resources.GetString("btnEconomics.ToolTip"));
            this.btnEconomics.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnEconomics.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnResults
            // 
            appearance22.BackColor = System.Drawing.Color.Transparent;
            appearance22.BackColor2 = System.Drawing.Color.Transparent;
            appearance22.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance22.Image = ((object)(resources.GetObject("appearance22.Image")));
            appearance22.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance22.FontData, "appearance22.FontData");
            resources.ApplyResources(appearance22, "appearance22");
            appearance22.ForceApplyResources = "";
            this.btnResults.Appearance = appearance22;
            this.btnResults.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnResults.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance23.BorderColor = System.Drawing.Color.Transparent;
            appearance23.Image = ((object)(resources.GetObject("appearance23.Image")));
            resources.ApplyResources(appearance23.FontData, "appearance23.FontData");
            resources.ApplyResources(appearance23, "appearance23");
            appearance23.ForceApplyResources = "";
            this.btnResults.HotTrackAppearance = appearance23;
            this.btnResults.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnResults, "btnResults");
            this.btnResults.Name = "btnResults";
            appearance24.BorderColor = System.Drawing.Color.Transparent;
            appearance24.Image = ((object)(resources.GetObject("appearance24.Image")));
            resources.ApplyResources(appearance24.FontData, "appearance24.FontData");
            resources.ApplyResources(appearance24, "appearance24");
            appearance24.ForceApplyResources = "";
            this.btnResults.PressedAppearance = appearance24;
            this.btnResults.ShowFocusRect = false;
            this.btnResults.ShowOutline = false;
            this.btnResults.TabStop = false;
            this.btnResults.Tag = "Results";
            this.toolTip.SetToolTip(this.btnResults, resources.GetString("btnResults.ToolTip"));
            this.btnResults.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnResults.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnConsumption
            // 
            this.btnConsumption.AcceptsFocus = false;
            appearance25.BackColor = System.Drawing.Color.Transparent;
            appearance25.BackColor2 = System.Drawing.Color.Transparent;
            appearance25.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance25.Image = ((object)(resources.GetObject("appearance25.Image")));
            appearance25.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance25.FontData, "appearance25.FontData");
            resources.ApplyResources(appearance25, "appearance25");
            appearance25.ForceApplyResources = "";
            this.btnConsumption.Appearance = appearance25;
            this.btnConsumption.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnConsumption.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance26.BorderColor = System.Drawing.Color.Transparent;
            appearance26.Image = ((object)(resources.GetObject("appearance26.Image")));
            resources.ApplyResources(appearance26.FontData, "appearance26.FontData");
            resources.ApplyResources(appearance26, "appearance26");
            appearance26.ForceApplyResources = "";
            this.btnConsumption.HotTrackAppearance = appearance26;
            this.btnConsumption.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnConsumption, "btnConsumption");
            this.btnConsumption.Name = "btnConsumption";
            appearance27.BorderColor = System.Drawing.Color.Transparent;
            appearance27.Image = ((object)(resources.GetObject("appearance27.Image")));
            resources.ApplyResources(appearance27.FontData, "appearance27.FontData");
            resources.ApplyResources(appearance27, "appearance27");
            appearance27.ForceApplyResources = "";
            this.btnConsumption.PressedAppearance = appearance27;
            this.btnConsumption.ShowFocusRect = false;
            this.btnConsumption.ShowOutline = false;
            this.btnConsumption.TabStop = false;
            this.btnConsumption.Tag = "Consumption";
            this.toolTip.SetToolTip(this.btnConsumption, resources.GetString("btnConsumption.ToolTip"));
            this.btnConsumption.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnConsumption.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnGenerator
            // 
            appearance28.BackColor = System.Drawing.Color.Transparent;
            appearance28.BackColor2 = System.Drawing.Color.Transparent;
            appearance28.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance28.Image = ((object)(resources.GetObject("appearance28.Image")));
            appearance28.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance28.FontData, "appearance28.FontData");
            resources.ApplyResources(appearance28, "appearance28");
            appearance28.ForceApplyResources = "";
            this.btnGenerator.Appearance = appearance28;
            this.btnGenerator.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnGenerator.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance29.BorderColor = System.Drawing.Color.Transparent;
            appearance29.Image = ((object)(resources.GetObject("appearance29.Image")));
            resources.ApplyResources(appearance29.FontData, "appearance29.FontData");
            resources.ApplyResources(appearance29, "appearance29");
            appearance29.ForceApplyResources = "";
            this.btnGenerator.HotTrackAppearance = appearance29;
            this.btnGenerator.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnGenerator, "btnGenerator");
            this.btnGenerator.Name = "btnGenerator";
            appearance30.BorderColor = System.Drawing.Color.Transparent;
            appearance30.Image = ((object)(resources.GetObject("appearance30.Image")));
            resources.ApplyResources(appearance30.FontData, "appearance30.FontData");
            resources.ApplyResources(appearance30, "appearance30");
            appearance30.ForceApplyResources = "";
            this.btnGenerator.PressedAppearance = appearance30;
            this.btnGenerator.ShowFocusRect = false;
            this.btnGenerator.ShowOutline = false;
            this.btnGenerator.TabStop = false;
            this.btnGenerator.Tag = "Generator";
            this.toolTip.SetToolTip(this.btnGenerator, resources.GetString("btnGenerator.ToolTip"));
            this.btnGenerator.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnGenerator.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnClusters
            // 
            appearance31.BackColor = System.Drawing.Color.Transparent;
            appearance31.BackColor2 = System.Drawing.Color.Transparent;
            appearance31.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance31.Image = ((object)(resources.GetObject("appearance31.Image")));
            appearance31.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance31.FontData, "appearance31.FontData");
            resources.ApplyResources(appearance31, "appearance31");
            appearance31.ForceApplyResources = "";
            this.btnClusters.Appearance = appearance31;
            this.btnClusters.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnClusters.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance32.BorderColor = System.Drawing.Color.Transparent;
            appearance32.Image = ((object)(resources.GetObject("appearance32.Image")));
            resources.ApplyResources(appearance32.FontData, "appearance32.FontData");
            resources.ApplyResources(appearance32, "appearance32");
            appearance32.ForceApplyResources = "";
            this.btnClusters.HotTrackAppearance = appearance32;
            this.btnClusters.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnClusters, "btnClusters");
            this.btnClusters.Name = "btnClusters";
            appearance33.BorderColor = System.Drawing.Color.Transparent;
            appearance33.Image = ((object)(resources.GetObject("appearance33.Image")));
            resources.ApplyResources(appearance33.FontData, "appearance33.FontData");
            resources.ApplyResources(appearance33, "appearance33");
            appearance33.ForceApplyResources = "";
            this.btnClusters.PressedAppearance = appearance33;
            this.btnClusters.ShowFocusRect = false;
            this.btnClusters.ShowOutline = false;
            this.btnClusters.TabStop = false;
            this.btnClusters.Tag = "Clusters";
            this.toolTip.SetToolTip(this.btnClusters, resources.GetString("btnClusters.ToolTip"));
            this.btnClusters.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnClusters.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnVariant
            // 
            appearance34.BackColor = System.Drawing.Color.Transparent;
            appearance34.BackColor2 = System.Drawing.Color.Transparent;
            appearance34.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance34.Image = ((object)(resources.GetObject("appearance34.Image")));
            appearance34.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance34.FontData, "appearance34.FontData");
            resources.ApplyResources(appearance34, "appearance34");
            appearance34.ForceApplyResources = "";
            this.btnVariant.Appearance = appearance34;
            this.btnVariant.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnVariant.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance35.BorderColor = System.Drawing.Color.Transparent;
            appearance35.Image = ((object)(resources.GetObject("appearance35.Image")));
            resources.ApplyResources(appearance35.FontData, "appearance35.FontData");
            resources.ApplyResources(appearance35, "appearance35");
            appearance35.ForceApplyResources = "";
            this.btnVariant.HotTrackAppearance = appearance35;
            this.btnVariant.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnVariant, "btnVariant");
            this.btnVariant.Name = "btnVariant";
            appearance36.BorderColor = System.Drawing.Color.Transparent;
            appearance36.Image = ((object)(resources.GetObject("appearance36.Image")));
            resources.ApplyResources(appearance36.FontData, "appearance36.FontData");
            resources.ApplyResources(appearance36, "appearance36");
            appearance36.ForceApplyResources = "";
            this.btnVariant.PressedAppearance = appearance36;
            this.btnVariant.ShowFocusRect = false;
            this.btnVariant.ShowOutline = false;
            this.btnVariant.TabStop = false;
            this.btnVariant.Tag = "Variant";
            this.toolTip.SetToolTip(this.btnVariant, resources.GetString("btnVariant.ToolTip"));
            this.btnVariant.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnVariant.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnWelcome
            // 
            appearance37.BackColor = System.Drawing.Color.Transparent;
            appearance37.BackColor2 = System.Drawing.Color.Transparent;
            appearance37.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance37.Image = Images.start;
            appearance37.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance37.FontData, "appearance37.FontData");
            resources.ApplyResources(appearance37, "appearance37");
            appearance37.ForceApplyResources = "";
            this.btnWelcome.Appearance = appearance37;
            this.btnWelcome.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnWelcome.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance38.BorderColor = System.Drawing.Color.Transparent;
            appearance38.Image = ((object)(resources.GetObject("appearance38.Image")));
            resources.ApplyResources(appearance38.FontData, "appearance38.FontData");
            resources.ApplyResources(appearance38, "appearance38");
            appearance38.ForceApplyResources = "";
            this.btnWelcome.HotTrackAppearance = appearance38;
            this.btnWelcome.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnWelcome, "btnWelcome");
            this.btnWelcome.Name = "btnWelcome";
            appearance39.BorderColor = System.Drawing.Color.Transparent;
            appearance39.Image = ((object)(resources.GetObject("appearance39.Image")));
            resources.ApplyResources(appearance39.FontData, "appearance39.FontData");
            resources.ApplyResources(appearance39, "appearance39");
            appearance39.ForceApplyResources = "";
            this.btnWelcome.PressedAppearance = appearance39;
            this.btnWelcome.ShowFocusRect = false;
            this.btnWelcome.ShowOutline = false;
            this.btnWelcome.TabStop = false;
            this.btnWelcome.Tag = "Welcome";
            this.toolTip.SetToolTip(this.btnWelcome, resources.GetString("btnWelcome.ToolTip"));
            this.btnWelcome.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnWelcome.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnSystemType
            // 
            this.btnSystemType.AcceptsFocus = false;
            appearance40.BackColor = System.Drawing.Color.Transparent;
            appearance40.BackColor2 = System.Drawing.Color.Transparent;
            appearance40.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance40.Image = ((object)(resources.GetObject("appearance40.Image")));
            appearance40.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance40.FontData, "appearance40.FontData");
            resources.ApplyResources(appearance40, "appearance40");
            appearance40.ForceApplyResources = "";
            this.btnSystemType.Appearance = appearance40;
            this.btnSystemType.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnSystemType.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance41.BorderColor = System.Drawing.Color.Transparent;
            appearance41.Image = ((object)(resources.GetObject("appearance41.Image")));
            resources.ApplyResources(appearance41.FontData, "appearance41.FontData");
            resources.ApplyResources(appearance41, "appearance41");
            appearance41.ForceApplyResources = "";
            this.btnSystemType.HotTrackAppearance = appearance41;
            this.btnSystemType.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnSystemType, "btnSystemType");
            this.btnSystemType.Name = "btnSystemType";
            appearance42.BorderColor = System.Drawing.Color.Transparent;
            appearance42.Image = ((object)(resources.GetObject("appearance42.Image")));
            resources.ApplyResources(appearance42.FontData, "appearance42.FontData");
            resources.ApplyResources(appearance42, "appearance42");
            appearance42.ForceApplyResources = "";
            this.btnSystemType.PressedAppearance = appearance42;
            this.btnSystemType.ShowFocusRect = false;
            this.btnSystemType.ShowOutline = false;
            this.btnSystemType.TabStop = false;
            this.btnSystemType.Tag = "ProductClassification";
            this.toolTip.SetToolTip(this.btnSystemType, resources.GetString("btnSystemType.ToolTip"));
            this.btnSystemType.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnSystemType.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnCircuitPlan
            // 
            appearance43.BackColor = System.Drawing.Color.Transparent;
            appearance43.BackColor2 = System.Drawing.Color.Transparent;
            appearance43.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance43.Image = ((object)(resources.GetObject("appearance43.Image")));
            appearance43.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance43.FontData, "appearance43.FontData");
            resources.ApplyResources(appearance43, "appearance43");
            appearance43.ForceApplyResources = "";
            this.btnCircuitPlan.Appearance = appearance43;
            this.btnCircuitPlan.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnCircuitPlan.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance44.BorderColor = System.Drawing.Color.Transparent;
            appearance44.Image = ((object)(resources.GetObject("appearance44.Image")));
            resources.ApplyResources(appearance44.FontData, "appearance44.FontData");
            resources.ApplyResources(appearance44, "appearance44");
            appearance44.ForceApplyResources = "";
            this.btnCircuitPlan.HotTrackAppearance = appearance44;
            this.btnCircuitPlan.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnCircuitPlan, "btnCircuitPlan");
            this.btnCircuitPlan.Name = "btnCircuitPlan";
            appearance45.BorderColor = System.Drawing.Color.Transparent;
            appearance45.Image = ((object)(resources.GetObject("appearance45.Image")));
            resources.ApplyResources(appearance45.FontData, "appearance45.FontData");
            resources.ApplyResources(appearance45, "appearance45");
            appearance45.ForceApplyResources = "";
            this.btnCircuitPlan.PressedAppearance = appearance45;
            this.btnCircuitPlan.ShowFocusRect = false;
            this.btnCircuitPlan.ShowOutline = false;
            this.btnCircuitPlan.TabStop = false;
            this.btnCircuitPlan.Tag = "Circuit Plan";
            this.toolTip.SetToolTip(this.btnCircuitPlan, resources.GetString("btnCircuitPlan.ToolTip"));
            this.btnCircuitPlan.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnCircuitPlan.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnBatterySystem
            // 
            appearance46.BackColor = System.Drawing.Color.Transparent;
            appearance46.BackColor2 = System.Drawing.Color.Transparent;
            appearance46.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance46.Image = ((object)(resources.GetObject("appearance47.Image")));
            appearance46.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance46.FontData, "appearance46.FontData");
            resources.ApplyResources(appearance46, "appearance46");
            appearance46.ForceApplyResources = "";
            this.btnBatterySystem.Appearance = appearance46;
            this.btnBatterySystem.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnBatterySystem.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance47.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance47.FontData, "appearance47.FontData");
            resources.ApplyResources(appearance47, "appearance47");
            appearance47.ForceApplyResources = "";
            this.btnBatterySystem.HotTrackAppearance = appearance47;
            this.btnBatterySystem.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnBatterySystem, "btnBatterySystem");
            this.btnBatterySystem.Name = "btnBatterySystem";
            appearance48.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance48.FontData, "appearance48.FontData");
            resources.ApplyResources(appearance48, "appearance48");
            appearance48.ForceApplyResources = "";
            this.btnBatterySystem.PressedAppearance = appearance48;
            this.btnBatterySystem.ShowFocusRect = false;
            this.btnBatterySystem.ShowOutline = false;
            this.btnBatterySystem.TabStop = false;
            this.btnBatterySystem.Tag = "BatterySystem";
            this.toolTip.SetToolTip(this.btnBatterySystem, resources.GetString("btnBatterySystem.ToolTip"));
            this.btnBatterySystem.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnBatterySystem.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnDesign3D
            // 
            appearance49.BackColor = System.Drawing.Color.Transparent;
            appearance49.BackColor2 = System.Drawing.Color.Transparent;
            appearance49.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance49.Image = ((object)(resources.GetObject("appearance50.Image")));
            appearance49.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance49.FontData, "appearance49.FontData");
            resources.ApplyResources(appearance49, "appearance49");
            appearance49.ForceApplyResources = "";
            this.btnDesign3D.Appearance = appearance49;
            this.btnDesign3D.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnDesign3D.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance50.BorderColor = System.Drawing.Color.Transparent;
            appearance50.Image = ((object)(resources.GetObject("appearance50.Image1")));
            resources.ApplyResources(appearance50.FontData, "appearance50.FontData");
            resources.ApplyResources(appearance50, "appearance50");
            appearance50.ForceApplyResources = "";
            this.btnDesign3D.HotTrackAppearance = appearance50;
            this.btnDesign3D.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnDesign3D, "btnDesign3D");
            this.btnDesign3D.Name = "btnDesign3D";
            appearance51.BorderColor = System.Drawing.Color.Transparent;
            appearance51.Image = ((object)(resources.GetObject("appearance51.Image")));
            resources.ApplyResources(appearance51.FontData, "appearance51.FontData");
            resources.ApplyResources(appearance51, "appearance51");
            appearance51.ForceApplyResources = "";
            this.btnDesign3D.PressedAppearance = appearance51;
            this.btnDesign3D.ShowFocusRect = false;
            this.btnDesign3D.ShowOutline = false;
            this.btnDesign3D.TabStop = false;
            this.btnDesign3D.Tag = "Dimension";
            this.toolTip.SetToolTip(this.btnDesign3D, resources.GetString("btnDesign3D.ToolTip"));
            this.btnDesign3D.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnDesign3D.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // btnPresentation
            // 
            appearance52.BackColor = System.Drawing.Color.Transparent;
            appearance52.BackColor2 = System.Drawing.Color.Transparent;
            appearance52.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel;
            appearance52.Image = ((object)(resources.GetObject("appearance53.Image")));
            appearance52.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance52.FontData, "appearance52.FontData");
            resources.ApplyResources(appearance52, "appearance52");
            appearance52.ForceApplyResources = "";
            this.btnPresentation.Appearance = appearance52;
            this.btnPresentation.ButtonStyle = Infragistics.Win.UIElementButtonStyle.ButtonSoft;
            this.btnPresentation.Cursor = System.Windows.Forms.Cursors.Hand;
            appearance53.BorderColor = System.Drawing.Color.Transparent;
            appearance53.Image = ((object)(resources.GetObject("appearance53.Image1")));
            resources.ApplyResources(appearance53.FontData, "appearance53.FontData");
            resources.ApplyResources(appearance53, "appearance53");
            appearance53.ForceApplyResources = "";
            this.btnPresentation.HotTrackAppearance = appearance53;
            this.btnPresentation.ImageSize = new System.Drawing.Size(41, 41);
            resources.ApplyResources(this.btnPresentation, "btnPresentation");
            this.btnPresentation.Name = "btnPresentation";
            appearance54.BorderColor = System.Drawing.Color.Transparent;
            appearance54.Image = ((object)(resources.GetObject("appearance54.Image")));
            resources.ApplyResources(appearance54.FontData, "appearance54.FontData");
            resources.ApplyResources(appearance54, "appearance54");
            appearance54.ForceApplyResources = "";
            this.btnPresentation.PressedAppearance = appearance54;
            this.btnPresentation.ShowFocusRect = false;
            this.btnPresentation.ShowOutline = false;
            this.btnPresentation.TabStop = false;
            this.btnPresentation.Tag = "Presentation";
            this.btnPresentation.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.btnPresentation.Click += new System.EventHandler(this.OnStepButtonClick);
            // 
            // pbCompanyLogo
            // 
            resources.ApplyResources(this.pbCompanyLogo, "pbCompanyLogo");
            this.pbCompanyLogo.Name = "pbCompanyLogo";
            this.pbCompanyLogo.TabStop = false;
            // 
            // UcBtnPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.btnDesign3D);
            this.Controls.Add(this.btnPresentation);
            this.Controls.Add(this.btnBatterySystem);
            this.Controls.Add(this.btnCircuitPlan);
            this.Controls.Add(this.pbCompanyLogo);
            this.Controls.Add(this.btnSystemType);
            this.Controls.Add(this.btnVariant);
            this.Controls.Add(this.btnClusters);
            this.Controls.Add(this.btnGenerator);
            this.Controls.Add(this.btnConsumption);
            this.Controls.Add(this.btnResults);
            this.Controls.Add(this.btnEconomics);
            this.Controls.Add(this.btnCable);
            this.Controls.Add(this.btnInverters);
            this.Controls.Add(this.btnPvModules);
            this.Controls.Add(this.btnProjectData);
            this.Controls.Add(this.btnWelcome);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.btnBack);
            this.DoubleBuffered = true;
            this.Name = "UcBtnPanel";
            this.Resize += new System.EventHandler(this.UcBtnPanel_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.pbCompanyLogo)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// Owns the components created with it, here the tooltip, and is released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Holds the tooltips, which AssignTooltips overwrites on each activation.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTip;
        /// <summary>
        /// Shown only when ProgramInfo.CompanyLogoVisible is true.
        /// </summary>
        private System.Windows.Forms.PictureBox pbCompanyLogo;
        /// <summary>
        /// Back and Next are outside the step dictionary and are controlled only through
        /// SetStatusBtnBack and SetStatusBtnNext.
        /// </summary>
        private Infragistics.Win.Misc.UltraButton btnBack;
        private Infragistics.Win.Misc.UltraButton btnNext;
        private Infragistics.Win.Misc.UltraButton btnProjectData;
        private Infragistics.Win.Misc.UltraButton btnPvModules;
        private Infragistics.Win.Misc.UltraButton btnInverters;
        private Infragistics.Win.Misc.UltraButton btnCable;
        private Infragistics.Win.Misc.UltraButton btnEconomics;
        private Infragistics.Win.Misc.UltraButton btnResults;
        private Infragistics.Win.Misc.UltraButton btnConsumption;
        private Infragistics.Win.Misc.UltraButton btnGenerator;
        private Infragistics.Win.Misc.UltraButton btnClusters;
        private Infragistics.Win.Misc.UltraButton btnVariant;
        private Infragistics.Win.Misc.UltraButton btnWelcome;
        private Infragistics.Win.Misc.UltraButton btnSystemType;
        private Infragistics.Win.Misc.UltraButton btnCircuitPlan;
        private Infragistics.Win.Misc.UltraButton btnBatterySystem;
        private Infragistics.Win.Misc.UltraButton btnPresentation;
        private Infragistics.Win.Misc.UltraButton btnDesign3D;
    }
}
