namespace QuareTix.PV.Main.GUI
{
    partial class ucGesamtVerbrauch
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Infragistics.Win.UltraWinChart.UltraChart _chartVerbraucher;
        private System.Windows.Forms.DataVisualization.Charting.Chart _chartMonatsverlauf;
        private System.Windows.Forms.ContextMenuStrip _menuChartGesamtverbrauch;
        private System.Windows.Forms.ToolStripMenuItem _menuitemCopyToClipboard;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement1 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucGesamtVerbrauch));
            Infragistics.UltraChart.Resources.Appearance.GradientEffect gradientEffect1 = new Infragistics.UltraChart.Resources.Appearance.GradientEffect();
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.Legend legend1 = new System.Windows.Forms.DataVisualization.Charting.Legend();
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
            this._chartVerbraucher = new Infragistics.Win.UltraWinChart.UltraChart();
            this._chartMonatsverlauf = new System.Windows.Forms.DataVisualization.Charting.Chart();
            this._menuChartGesamtverbrauch = new System.Windows.Forms.ContextMenuStrip(this.components);
            this._menuitemCopyToClipboard = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this._chartVerbraucher)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._chartMonatsverlauf)).BeginInit();
            this._menuChartGesamtverbrauch.SuspendLayout();
            this.SuspendLayout();
            // 
            // _chartVerbraucher
            // 
            this._chartVerbraucher.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart;
            this._chartVerbraucher.Axis.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(73)))), ((int)(((byte)(171)))));
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(73)))), ((int)(((byte)(171)))));
            this._chartVerbraucher.Axis.PE = paintElement1;
            this._chartVerbraucher.Axis.X.Extent = 25;
            this._chartVerbraucher.Axis.X.Labels.Flip = true;
            this._chartVerbraucher.Axis.X.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this._chartVerbraucher.Axis.X.Labels.OrientationAngle = 180;
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.FormatString = "";
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this._chartVerbraucher.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.X.LineThickness = 1;
            this._chartVerbraucher.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.X.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.X.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.X.Visible = true;
            this._chartVerbraucher.Axis.X2.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this._chartVerbraucher.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this._chartVerbraucher.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.X2.Labels.Visible = false;
            this._chartVerbraucher.Axis.X2.LineThickness = 1;
            this._chartVerbraucher.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.X2.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.X2.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.X2.Visible = false;
            this._chartVerbraucher.Axis.Y.Extent = 21;
            this._chartVerbraucher.Axis.Y.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this._chartVerbraucher.Axis.Y.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Y.LineThickness = 1;
            this._chartVerbraucher.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Y.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Y.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.Y.TickmarkInterval = 40;
            this._chartVerbraucher.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.Y.Visible = true;
            this._chartVerbraucher.Axis.Y2.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Y2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Y2.Labels.Visible = false;
            this._chartVerbraucher.Axis.Y2.LineThickness = 1;
            this._chartVerbraucher.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Y2.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Y2.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.Y2.TickmarkInterval = 40;
            this._chartVerbraucher.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.Y2.Visible = false;
            this._chartVerbraucher.Axis.Z.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Z.Labels.Visible = false;
            this._chartVerbraucher.Axis.Z.LineThickness = 1;
            this._chartVerbraucher.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Z.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Z.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.Z.Visible = false;
            this._chartVerbraucher.Axis.Z2.Labels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Z2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this._chartVerbraucher.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Trebuchet MS", 7F);
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Vertical;
            this._chartVerbraucher.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.Axis.Z2.Labels.Visible = false;
            this._chartVerbraucher.Axis.Z2.LineThickness = 1;
            this._chartVerbraucher.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this._chartVerbraucher.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Z2.MajorGridLines.Visible = true;
            this._chartVerbraucher.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this._chartVerbraucher.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this._chartVerbraucher.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this._chartVerbraucher.Axis.Z2.MinorGridLines.Visible = false;
            this._chartVerbraucher.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this._chartVerbraucher.Axis.Z2.Visible = false;
            resources.ApplyResources(this._chartVerbraucher, "_chartVerbraucher");
            this._chartVerbraucher.Border.Color = System.Drawing.Color.Transparent;
            this._chartVerbraucher.ColorModel.AlphaLevel = ((byte)(150));
            this._chartVerbraucher.ColorModel.ColorBegin = System.Drawing.Color.RoyalBlue;
            this._chartVerbraucher.ColorModel.ColorEnd = System.Drawing.Color.DodgerBlue;
            this._chartVerbraucher.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this._chartVerbraucher.Effects.Effects.Add(gradientEffect1);
            this._chartVerbraucher.Name = "_chartVerbraucher";
            this._chartVerbraucher.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.TitleBottom.Text = resources.GetString("_chartVerbraucher.TitleBottom.TEXT");
            this._chartVerbraucher.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.TitleLeft.Text = resources.GetString("_chartVerbraucher.TitleLeft.TEXT");
            this._chartVerbraucher.TitleLeft.Visible = true;
            this._chartVerbraucher.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this._chartVerbraucher.TitleTop.Text = resources.GetString("_chartVerbraucher.TitleTop.TEXT");
            this._chartVerbraucher.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this._chartVerbraucher.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // _chartMonatsverlauf
            // 
            chartArea1.Name = "ChartArea1";
            this._chartMonatsverlauf.ChartAreas.Add(chartArea1);
            this._chartMonatsverlauf.ContextMenuStrip = this._menuChartGesamtverbrauch;
            resources.ApplyResources(this._chartMonatsverlauf, "_chartMonatsverlauf");
            legend1.Alignment = System.Drawing.StringAlignment.Center;
            legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Bottom;
            legend1.Name = "Legend1";
            this._chartMonatsverlauf.Legends.Add(legend1);
            this._chartMonatsverlauf.Name = "_chartMonatsverlauf";
            series1.ChartArea = "ChartArea1";
            series1.Legend = "Legend1";
            series1.Name = "Series1";
            this._chartMonatsverlauf.Series.Add(series1);
            // 
            // _menuChartGesamtverbrauch
            // 
            this._menuChartGesamtverbrauch.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this._menuitemCopyToClipboard});
            this._menuChartGesamtverbrauch.Name = "_menuChartGesamtverbrauch";
            resources.ApplyResources(this._menuChartGesamtverbrauch, "_menuChartGesamtverbrauch");
            resources.ApplyResources(this._menuitemCopyToClipboard, "_menuitemCopyToClipboard");
            this._menuitemCopyToClipboard.Name = "_menuitemCopyToClipboard";
            this._menuitemCopyToClipboard.Click += new System.EventHandler(this.Menu_CopyToClipboard_Click);
            // 
            // ucGesamtVerbrauch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._chartMonatsverlauf);
            this.Controls.Add(this._chartVerbraucher);
            this.Name = "ucGesamtVerbrauch";
            ((System.ComponentModel.ISupportInitialize)(this._chartVerbraucher)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._chartMonatsverlauf)).EndInit();
            this._menuChartGesamtverbrauch.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
