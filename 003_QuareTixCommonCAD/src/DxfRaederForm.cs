/*
 * Shows a DXF reader ActiveX control docked left in a debug window, restoring its saved control
 * state from the form's resources as the constructor builds the layout.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.Common.CAD
{
    public class DxfRaederForm : Form
    {
        /// <summary>
        /// Public so callers can use the reader control directly once the form is constructed.
        /// </summary>
        public AxDXFREADER2lib.AxDXFReader DxfReader;
        /// <summary> 
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public DxfRaederForm()
        {
            InitializeComponent();
        }

        /// <summary> 
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // The base call also disposes the reader, since it sits in Controls.
            base.Dispose(disposing);
        }

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
        	System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DxfRaederForm));
        	this.DxfReader = new AxDXFREADER2lib.AxDXFReader();
        	((System.ComponentModel.ISupportInitialize)(this.DxfReader)).BeginInit();
        	this.SuspendLayout();
        	// 
        	// DxfReader
        	// 
        	this.DxfReader.Dock = System.Windows.Forms.DockStyle.Left;
        	this.DxfReader.Enabled = true;
        	this.DxfReader.Location = new System.Drawing.Point(0, 0);
        	this.DxfReader.Name = "DxfReader";
        	this.DxfReader.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("DxfReader.OcxState")));
        	this.DxfReader.Size = new System.Drawing.Size(475, 359);
        	this.DxfReader.TabIndex = 0;
        	// 
        	// DxfRaederForm
        	// 
        	this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        	this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        	this.ClientSize = new System.Drawing.Size(585, 359);
        	this.Controls.Add(this.DxfReader);
        	this.Name = "DxfRaederForm";
        	this.Text = "DXF Debug Form";
        	((System.ComponentModel.ISupportInitialize)(this.DxfReader)).EndInit();
        	this.ResumeLayout(false);
        }
        #endregion
    }
}
