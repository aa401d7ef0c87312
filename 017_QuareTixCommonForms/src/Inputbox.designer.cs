using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
    partial class Inputbox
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( Inputbox ) );
            tableLayoutPanel2 = new TableLayoutPanel();
            panel2 = new Panel();
            inputboxCancelButton = new Button();
            inputboxOkButton = new Button();
            panel1 = new Panel();
            tableLayoutPanel1 = new TableLayoutPanel();
            inputboxPromptTextBox = new TextBox();
            inputboxDescriptionLabel = new Label();
            tableLayoutPanel2.SuspendLayout();
            panel2.SuspendLayout();
            panel1.SuspendLayout();
            tableLayoutPanel1.SuspendLayout();
            SuspendLayout();
            resources.ApplyResources( tableLayoutPanel2, "tableLayoutPanel2" );
            tableLayoutPanel2.Controls.Add( panel2, 0, 1 );
            tableLayoutPanel2.Controls.Add( panel1, 0, 0 );
            tableLayoutPanel2.Name = "tableLayoutPanel2";
            panel2.Controls.Add( inputboxCancelButton );
            panel2.Controls.Add( inputboxOkButton );
            resources.ApplyResources( panel2, "panel2" );
            panel2.Name = "panel2";
            resources.ApplyResources( inputboxCancelButton, "inputboxCancelButton" );
            inputboxCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            inputboxCancelButton.Name = "inputboxCancelButton";
            inputboxCancelButton.UseVisualStyleBackColor = true;
            resources.ApplyResources( inputboxOkButton, "inputboxOkButton" );
            inputboxOkButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            inputboxOkButton.Name = "inputboxOkButton";
            inputboxOkButton.UseVisualStyleBackColor = true;
            panel1.BackColor = System.Drawing.Color.FromArgb( 240, 246, 254 );
            panel1.Controls.Add( tableLayoutPanel1 );
            resources.ApplyResources( panel1, "panel1" );
            panel1.Name = "panel1";
            resources.ApplyResources( tableLayoutPanel1, "tableLayoutPanel1" );
            tableLayoutPanel1.Controls.Add( inputboxPromptTextBox, 1, 2 );
            tableLayoutPanel1.Controls.Add( inputboxDescriptionLabel, 1, 1 );
            tableLayoutPanel1.Name = "tableLayoutPanel1";
            resources.ApplyResources( inputboxPromptTextBox, "inputboxPromptTextBox" );
            inputboxPromptTextBox.Name = "inputboxPromptTextBox";
            resources.ApplyResources( inputboxDescriptionLabel, "inputboxDescriptionLabel" );
            inputboxDescriptionLabel.Name = "inputboxDescriptionLabel";
            resources.ApplyResources( this, "$this" );
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add( tableLayoutPanel2 );
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "Inputbox";
            tableLayoutPanel2.ResumeLayout( false );
            panel2.ResumeLayout( false );
            panel1.ResumeLayout( false );
            tableLayoutPanel1.ResumeLayout( false );
            tableLayoutPanel1.PerformLayout();
            ResumeLayout( false );
        }

        private TableLayoutPanel tableLayoutPanel2;
        private Panel panel2;
        private Button inputboxCancelButton;
        private Button inputboxOkButton;
        private Panel panel1;
        private TableLayoutPanel tableLayoutPanel1;
        private TextBox inputboxPromptTextBox;
        private Label inputboxDescriptionLabel;
    }
}
