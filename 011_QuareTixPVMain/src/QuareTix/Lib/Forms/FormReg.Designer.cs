using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using Infragistics.Win.Misc;

namespace QuareTix.Lib.Forms
{
    partial class FormReg
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private TableLayoutPanel tableLayoutPanel2;
        private UltraButton btnREG;
        private UltraButton btnRegInfo;
        private PictureBox pCompany;
        private UltraButton btnBuyNow;
        private Alsavex_ShowHelp _OnShowHelp;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReg));
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.btnBuyNow = new Infragistics.Win.Misc.UltraButton();
            this.btnREG = new Infragistics.Win.Misc.UltraButton();
            this.btnRegInfo = new Infragistics.Win.Misc.UltraButton();
            this.pCompany = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pCompany)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.BackColor = System.Drawing.SystemColors.ButtonHighlight;
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.btnBuyNow, 2, 5);
            this.tableLayoutPanel2.Controls.Add(this.btnREG, 2, 3);
            this.tableLayoutPanel2.Controls.Add(this.btnRegInfo, 2, 4);
            this.tableLayoutPanel2.Controls.Add(this.pCompany, 1, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // btnBuyNow
            // 
            resources.ApplyResources(this.btnBuyNow, "btnBuyNow");
            this.btnBuyNow.Name = "btnBuyNow";
            this.btnBuyNow.Click += new System.EventHandler(this.btnBuyNow_Click);
            // 
            // btnREG
            // 
            resources.ApplyResources(this.btnREG, "btnREG");
            this.btnREG.Name = "btnREG";
            this.btnREG.Click += new System.EventHandler(this.btnREG_Click);
            // 
            // btnRegInfo
            // 
            resources.ApplyResources(this.btnRegInfo, "btnRegInfo");
            this.btnRegInfo.Name = "btnRegInfo";
            this.btnRegInfo.Click += new System.EventHandler(this.btnRegInfo_Click);
            // 
            // pCompany
            // 
            resources.ApplyResources(this.pCompany, "pCompany");
            this.tableLayoutPanel2.SetColumnSpan(this.pCompany, 3);
            this.pCompany.Cursor = System.Windows.Forms.Cursors.Default;
            this.pCompany.Name = "pCompany";
            this.pCompany.TabStop = false;
            // 
            // FormReg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormReg";
            this.TopMost = true;
            this.HelpButtonClicked += new System.ComponentModel.CancelEventHandler(this.FormReg_HelpButtonClicked);
            this.Load += new System.EventHandler(this.FormReg_Load);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormReg_HelpRequested);
            this.tableLayoutPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pCompany)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion


    }
}
