using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
    partial class LanguageDialog
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose( bool disposing )
        {
            if ( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( LanguageDialog ) );
            dialogPanel = new TableLayoutPanel();
            previewResultPanel = new Panel();
            okPreviewResultDescriptionLabel = new Label();
            okButtonPreviewResult = new Button();
            containerPanel = new Panel();
            mainLayoutContainer = new TableLayoutPanel();
            colITColleanguesLinePictureBox = new PictureBox();
            colLinebyLinePictureBox = new PictureBox();
            colMultiplePictureBox = new PictureBox();
            colReportPictureBox = new PictureBox();
            colSamplePictureBox = new PictureBox();
            colExamplePictureBox = new PictureBox();
            itColleagueslineLbl = new System.Windows.Forms.Label();
            lblLBLExtraction = new System.Windows.Forms.Label();
            lblMultiFile = new System.Windows.Forms.Label();
            lblDocumentRpt = new System.Windows.Forms.Label();
            rstSampleDlr = new System.Windows.Forms.Label();
            rstThreeDlrRetail = new System.Windows.Forms.Label();
            rstTooliRetail = new System.Windows.Forms.Label();
            dialogLayoutPanel = new TableLayoutPanel();
            buttonPanel = new Panel();
            okButton = new Button();
            languageGroup = new Panel();
            headerPanel = new Panel();
            dialogPanel.SuspendLayout();
            previewResultPanel.SuspendLayout();
            containerPanel.SuspendLayout();
            mainLayoutContainer.SuspendLayout();
            ((ISupportInitialize)colITColleanguesLinePictureBox).BeginInit();
            ((ISupportInitialize)colLinebyLinePictureBox).BeginInit();
            ((ISupportInitialize)colMultiplePictureBox).BeginInit();
            ((ISupportInitialize)colReportPictureBox).BeginInit();
            ((ISupportInitialize)colSamplePictureBox).BeginInit();
            ((ISupportInitialize)colExamplePictureBox).BeginInit();
            dialogLayoutPanel.SuspendLayout();
            buttonPanel.SuspendLayout();
            SuspendLayout();
            dialogPanel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( dialogPanel, "dialogPanel" );
            dialogPanel.Controls.Add( previewResultPanel, 0, 1 );
            dialogPanel.Name = "dialogPanel";
            previewResultPanel.Controls.Add( okPreviewResultDescriptionLabel );
            previewResultPanel.Controls.Add( okButtonPreviewResult );
            resources.ApplyResources( previewResultPanel, "previewResultPanel" );
            previewResultPanel.Name = "previewResultPanel";
            resources.ApplyResources( okPreviewResultDescriptionLabel, "okPreviewResultDescriptionLabel" );
            okPreviewResultDescriptionLabel.Name = "okPreviewResultDescriptionLabel";
            resources.ApplyResources( okButtonPreviewResult, "okButtonPreviewResult" );
            okButtonPreviewResult.DialogResult = System.Windows.Forms.DialogResult.OK;
            okButtonPreviewResult.Name = "okButtonPreviewResult";
            okButtonPreviewResult.Text = "Start";
            okButtonPreviewResult.UseVisualStyleBackColor = true;
            containerPanel.Controls.Add( mainLayoutContainer );
            resources.ApplyResources( containerPanel, "containerPanel" );
            containerPanel.Name = "containerPanel";
            resources.ApplyResources( mainLayoutContainer, "mainLayoutContainer" );
            mainLayoutContainer.Controls.Add( colITColleanguesLinePictureBox, 2, 4 );
            mainLayoutContainer.Controls.Add( colLinebyLinePictureBox, 2, 5 );
            mainLayoutContainer.Controls.Add( colMultiplePictureBox, 2, 6 );
            mainLayoutContainer.Controls.Add( colReportPictureBox, 2, 7 );
            mainLayoutContainer.Controls.Add( colSamplePictureBox, 2, 2 );
            mainLayoutContainer.Controls.Add( colExamplePictureBox, 2, 3 );
            mainLayoutContainer.Controls.Add( itColleagueslineLbl, 1, 1 );
            mainLayoutContainer.Controls.Add( lblLBLExtraction, 1, 2 );
            mainLayoutContainer.Controls.Add( lblMultiFile, 1, 3 );
            mainLayoutContainer.Controls.Add( lblDocumentRpt, 1, 4 );
            mainLayoutContainer.Controls.Add( rstSampleDlr, 1, 5 );
            mainLayoutContainer.Controls.Add( rstThreeDlrRetail, 1, 6 );
            mainLayoutContainer.Controls.Add( rstTooliRetail, 1, 7 );
            mainLayoutContainer.Name = "mainLayoutContainer";
            resources.ApplyResources( colITColleanguesLinePictureBox, "colITColleanguesLinePictureBox" );
            colITColleanguesLinePictureBox.Name = "colITColleanguesLinePictureBox";
            colITColleanguesLinePictureBox.TabStop = false;
            resources.ApplyResources( colLinebyLinePictureBox, "colLinebyLinePictureBox" );
            colLinebyLinePictureBox.Name = "colLinebyLinePictureBox";
            colLinebyLinePictureBox.TabStop = false;
            resources.ApplyResources( colMultiplePictureBox, "colMultiplePictureBox" );
            colMultiplePictureBox.Name = "colMultiplePictureBox";
            colMultiplePictureBox.TabStop = false;
            resources.ApplyResources( colReportPictureBox, "colReportPictureBox" );
            colReportPictureBox.Name = "colReportPictureBox";
            colReportPictureBox.TabStop = false;
            resources.ApplyResources( colSamplePictureBox, "colSamplePictureBox" );
            colSamplePictureBox.Name = "colSamplePictureBox";
            colSamplePictureBox.TabStop = false;
            resources.ApplyResources( colExamplePictureBox, "colExamplePictureBox" );
            colExamplePictureBox.Name = "colExamplePictureBox";
            colExamplePictureBox.TabStop = false;
            resources.ApplyResources( itColleagueslineLbl, "itColleagueslineLbl" );
            mainLayoutContainer.SetColumnSpan( itColleagueslineLbl, 2 );
            itColleagueslineLbl.Name = "itColleagueslineLbl";
            resources.ApplyResources( lblLBLExtraction, "lblLBLExtraction" );
            lblLBLExtraction.Name = "lblLBLExtraction";
            resources.ApplyResources( lblMultiFile, "lblMultiFile" );
            lblMultiFile.Name = "lblMultiFile";
            resources.ApplyResources( lblDocumentRpt, "lblDocumentRpt" );
            lblDocumentRpt.Name = "lblDocumentRpt";
            resources.ApplyResources( rstSampleDlr, "rstSampleDlr" );
            rstSampleDlr.Name = "rstSampleDlr";
            resources.ApplyResources( rstThreeDlrRetail, "rstThreeDlrRetail" );
            rstThreeDlrRetail.Name = "rstThreeDlrRetail";
            resources.ApplyResources( rstTooliRetail, "rstTooliRetail" );
            rstTooliRetail.Name = "rstTooliRetail";
            dialogLayoutPanel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( dialogLayoutPanel, "dialogLayoutPanel" );
            dialogLayoutPanel.Controls.Add( buttonPanel, 0, 2 );
            dialogLayoutPanel.Controls.Add( languageGroup, 0, 0 );
            dialogLayoutPanel.Controls.Add( headerPanel, 0, 1 );
            dialogLayoutPanel.Name = "dialogLayoutPanel";
            buttonPanel.Controls.Add( okButton );
            resources.ApplyResources( buttonPanel, "buttonPanel" );
            buttonPanel.Name = "buttonPanel";
            resources.ApplyResources( okButton, "okButton" );
            okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            okButton.Name = "okButton";
            okButton.UseVisualStyleBackColor = true;
            okButton.Click += new System.EventHandler( okButton_Click );
            resources.ApplyResources( languageGroup, "languageGroup" );
            languageGroup.Name = "languageGroup";
            resources.ApplyResources( headerPanel, "headerPanel" );
            headerPanel.Name = "headerPanel";
            resources.ApplyResources( this, "$this" );
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add( dialogLayoutPanel );
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "LanguageDialog";
            TopMost = true;
            FormClosing += new System.Windows.Forms.FormClosingEventHandler( LanguageDialogForm_FormClosing );
            dialogPanel.ResumeLayout( false );
            previewResultPanel.ResumeLayout( false );
            previewResultPanel.PerformLayout();
            containerPanel.ResumeLayout( false );
            mainLayoutContainer.ResumeLayout( false );
            mainLayoutContainer.PerformLayout();
            ((ISupportInitialize)colITColleanguesLinePictureBox).EndInit();
            ((ISupportInitialize)colLinebyLinePictureBox).EndInit();
            ((ISupportInitialize)colMultiplePictureBox).EndInit();
            ((ISupportInitialize)colReportPictureBox).EndInit();
            ((ISupportInitialize)colSamplePictureBox).EndInit();
            ((ISupportInitialize)colExamplePictureBox).EndInit();
            dialogLayoutPanel.ResumeLayout( false );
            buttonPanel.ResumeLayout( false );
            ResumeLayout( false );
        }

        private TableLayoutPanel dialogPanel;
        private Panel previewResultPanel;
        private Label okPreviewResultDescriptionLabel;
        private Button okButtonPreviewResult;
        private Panel containerPanel;
        private TableLayoutPanel mainLayoutContainer;
        private System.Windows.Forms.PictureBox colITColleanguesLinePictureBox;
        private System.Windows.Forms.PictureBox colLinebyLinePictureBox;
        private System.Windows.Forms.PictureBox colMultiplePictureBox;
        private System.Windows.Forms.PictureBox colReportPictureBox;
        private System.Windows.Forms.PictureBox colSamplePictureBox;
        private System.Windows.Forms.PictureBox colExamplePictureBox;
        private System.Windows.Forms.Label itColleagueslineLbl;
        private System.Windows.Forms.Label lblLBLExtraction;
        private System.Windows.Forms.Label lblMultiFile;
        private System.Windows.Forms.Label lblDocumentRpt;
        private System.Windows.Forms.Label rstSampleDlr;
        private System.Windows.Forms.Label rstThreeDlrRetail;
        private System.Windows.Forms.Label rstTooliRetail;
        private TableLayoutPanel dialogLayoutPanel;
        private Panel buttonPanel;
        private Button okButton;
        private Panel languageGroup;
        private Panel headerPanel;
    }
}
