using System;

using System.Windows.Forms;

namespace QuareTix.PV.Extension.DorraVel
{
    public partial class FormPwdInput
    {
       
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}


		#region Vom Windows Form-Designer generierter Code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPwdInput));
			this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			this.lbxUsername = new System.Windows.Forms.Label();
			this.tbxUsername = new System.Windows.Forms.TextBox();
			this.tbxPassword = new System.Windows.Forms.Label();
			this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			this.tableLayoutPanel1.SuspendLayout();
			this.tableLayoutPanel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanel1
			// 
			resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
			this.tableLayoutPanel1.Controls.Add(this.lbxUsername, 0, 1);
			this.tableLayoutPanel1.Controls.Add(this.tbxUsername, 1, 1);
			this.tableLayoutPanel1.Controls.Add(this.tbxPassword, 1, 2);
			this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 1, 3);
			this.tableLayoutPanel1.Name = "tableLayoutPanel1";
			// 
			// lbxUsername
			// 
			resources.ApplyResources(this.lbxUsername, "lbxUsername");
			this.lbxUsername.Name = "lbxUsername";
			// 
			// tbxUsername
			// 
			resources.ApplyResources(this.tbxUsername, "tbxUsername");
			this.tbxUsername.Name = "tbxUsername";
			// 
			// tbxPassword
			// 
			resources.ApplyResources(this.tbxPassword, "tbxPassword");
			this.tbxPassword.Name = "tbxPassword";
			// 
			// tableLayoutPanel2
			// 
			resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
			this.tableLayoutPanel2.Controls.Add(this.btnCancel, 2, 0);
			this.tableLayoutPanel2.Controls.Add(this.btnOk, 0, 0);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOk
			// 
			resources.ApplyResources(this.btnOk, "btnOk");
			this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOk.Name = "btnOk";
			this.btnOk.UseVisualStyleBackColor = true;
			// 
			// FormPwdInput
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tableLayoutPanel1);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormPwdInput";
			this.tableLayoutPanel1.ResumeLayout(false);
			this.tableLayoutPanel1.PerformLayout();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion

		public String Id
		{
			get { return tbxUsername.Text; }
			set { tbxUsername.Text = value; }
		}

		#region Windows Form-Designer generierter Code

		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
		private System.Windows.Forms.Label lbxUsername;
		private System.Windows.Forms.TextBox tbxUsername;
		private System.Windows.Forms.Label tbxPassword;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOk;

		#endregion
	}
}
