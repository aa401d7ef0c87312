using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

namespace QuareTix.PV.Main.GUI
{
    partial class FormProductEdit
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Das Haupt-Layout-Panel
        /// </summary>
        private TableLayoutPanel mainTableLayoutPanel;

        /// <summary>
        /// Der Tree
        /// </summary>
        private UltraTree ultraTree1;

        /// <summary>
        /// Button OK
        /// </summary>
        private Button buttonOK;

        /// <summary>
        /// Button 
        /// </summary>
        private Button buttonCancelEdit;

        /// <summary>
        /// Button 
        /// </summary>
        private Button buttonHelp;

        /// <summary>
        /// Label,
        /// </summary>
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;

        private Panel BottomPanel;

        private Button buttonCancel;

        private Color errorColor;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Designer-Unterstützung - Diese Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProductEdit));
            mainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            ultraTree1 = new Infragistics.Win.UltraWinTree.UltraTree();
            BottomPanel = new System.Windows.Forms.Panel();
            buttonCancel = new System.Windows.Forms.Button();
            ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            buttonHelp = new System.Windows.Forms.Button();
            buttonCancelEdit = new System.Windows.Forms.Button();
            buttonOK = new System.Windows.Forms.Button();
            mainTableLayoutPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)ultraTree1).BeginInit();
            BottomPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainTableLayoutPanel
            // 
            resources.ApplyResources(mainTableLayoutPanel, "mainTableLayoutPanel");
            mainTableLayoutPanel.Controls.Add(ultraTree1, 0, 0);
            mainTableLayoutPanel.Controls.Add(BottomPanel, 0, 1);
            mainTableLayoutPanel.Name = "mainTableLayoutPanel";
            // 
            // ultraTree1
            // 
            resources.ApplyResources(ultraTree1, "ultraTree1");
            ultraTree1.Name = "ultraTree1";
            ultraTree1.AfterSelect += new AfterNodeSelectEventHandler(this.OnTreeViewNodeSelect);
            // 
            // BottomPanel
            // 
            resources.ApplyResources(BottomPanel, "BottomPanel");
            mainTableLayoutPanel.SetColumnSpan(BottomPanel, 3);
            BottomPanel.Controls.Add(buttonCancel);
            BottomPanel.Controls.Add(ultraLabel1);
            BottomPanel.Controls.Add(buttonHelp);
            BottomPanel.Controls.Add(buttonCancelEdit);
            BottomPanel.Controls.Add(buttonOK);
            BottomPanel.Name = "BottomPanel";
            BottomPanel.Resize += new System.EventHandler(OnBottomPanelResize);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(buttonCancel, "buttonCancel");
            buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            buttonCancel.Name = "buttonCancel";
            buttonCancel.UseVisualStyleBackColor = true;
            // 
            // ultraLabel1
            // 
            resources.ApplyResources(ultraLabel1, "ultraLabel1");
            ultraLabel1.Name = "ultraLabel1";
            // 
            // buttonHelp
            // 
            resources.ApplyResources(buttonHelp, "buttonHelp");
            buttonHelp.Image = Images.help;
            buttonHelp.Name = "buttonHelp";
            buttonHelp.UseVisualStyleBackColor = true;
            buttonHelp.Click += new System.EventHandler(OnButtonShowHelpClick);
            // 
            // buttonCancelEdit
            // 
            resources.ApplyResources(buttonCancelEdit, "buttonCancelEdit");
            buttonCancelEdit.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            buttonCancelEdit.Name = "buttonCancelEdit";
            buttonCancelEdit.UseVisualStyleBackColor = true;
            // 
            // buttonOK
            // 
            resources.ApplyResources(buttonOK, "buttonOK");
            buttonOK.Name = "buttonOK";
            buttonOK.UseVisualStyleBackColor = true;
            buttonOK.Click += new System.EventHandler(OnOKClick);
            // 
            // FormProductEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(mainTableLayoutPanel);
            this.Name = "FormProductEdit";
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.OnFormProductEditHelpRequested);
            mainTableLayoutPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)ultraTree1).EndInit();
            BottomPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
