using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.Simulation;
using QuareTix.Common.UnitConversion;
using System.Windows.Forms.DataVisualization.Charting;

namespace QuareTix.PV.Main.GUI
{
	//--------------------------------------------------------------------------------
	// DO NOT EDIT in Designer !!
	//--------------------------------------------------------------------------------

	public class GrafikAusgabe : UserControl
	{
		public List<KeyValuePair<string, SimulationResult>> customChartStringList;
		private IContainer components = null;
		private TableLayoutPanel tableLayoutPanel1;
		private DateTimePicker dateTimePicker2;
		private ComboBox comboBox4;
		private ComboBox comboBox3;
		private ComboBox comboBox1;
		private Label label6;
		private Label label5;
		private Label label4;
		private Label label3;
		private Label label2;
		private Chart chart1;
		private Label label1;
		private ComboBox comboBox2;
		private DateTimePicker dateTimePicker1;

		//--------------------------------------------------------------------------------
		#region Konstruktoren
		//--------------------------------------------------------------------------------

		public GrafikAusgabe()
		{
			InitializeComponent();
		}

		#endregion

		public void LoadCustomChartControls()
		{
            comboBox2.Items.Clear();

			comboBox2.Items.Add("PV-Generator Strom Simulation");
			comboBox3.Items.Clear();
			foreach (KeyValuePair<string, QuareTix.PV.Main.Simulation.SimulationResult> tmpPair in customChartStringList)
			{
                comboBox3.Items.Add(tmpPair.Key);
			}

            comboBox2.SelectedIndex = 0;
            comboBox3.SelectedIndex = 0;
            chartZeichnen();
		}


		private void chartZeichnen()
		{
			//--------------------------------------------------------------------------------
			chart1.Series.Clear();
            if (comboBox3.SelectedItem == null)
            {
                return;
            }
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series(comboBox3.SelectedItem.ToString());
            //--------------------------------------------------------------------------------
            string name = comboBox3.SelectedItem.ToString();

            SimulationResult result = getSimulationResultByName(name);
			int speicherID = comboBox1.SelectedIndex;

			double[] Datenreihe = new double[1];
			int sekunden = 0;
			DateTime beginnderSimulation = new DateTime(2013, 1, 1);

			foreach (double junge in Datenreihe)
			{
				//--------------------------------------------------------------------------------
				DateTime date = beginnderSimulation.AddSeconds(sekunden);
				sekunden += 3600;
				//--------------------------------------------------------------------------------
				if ((date > dateTimePicker1.Value) && (date < dateTimePicker2.Value))
				{
					DataPoint newpoint = new DataPoint();
					double yValue = junge;
					newpoint.SetValueXY(date, yValue);
					//--------------------------------------------------------------------------------
					series1.Points.Add(newpoint);
				}
			}

			series1.ChartType = SeriesChartType.FastLine;
			series1.XValueType = ChartValueType.Date;
            chart1.ChartAreas[0].AxisY.Title = name;
            chart1.ChartAreas[0].AxisX.LabelStyle.Format = "dd.MM HH Uhr";
            chart1.Series.Add(series1);
            chart1.ChartAreas[0].RecalculateAxesScale();
		}

        private SimulationResult getSimulationResultByName(string name)
        {
            List<KeyValuePair<string, SimulationResult>> customChartStringList = this.customChartStringList;
            foreach (KeyValuePair<string, SimulationResult> result in customChartStringList)
            {
                if (result.Key.Equals(name))
                {
                    return result.Value;
                }
            }
            return null;
        }

		private void comboBox3_SelectedIndexChanged(object sender, EventArgs e)
		{
			comboBox1.Items.Clear();
            SimulationResult result = getSimulationResultByName(comboBox3.SelectedItem.ToString());
            comboBox1.Items.Add(result.UnitNameInCurrentUnitSystem);
			//--------------------------------------------------------------------------------
            comboBox1.Items.Add(result.Quantity == Quantity.Energie ? "Jahr" : result.Quantity == Quantity.FlaechenbezogeneEnergie ? "Monat" : "Tag");
			//--------------------------------------------------------------------------------
			comboBox1.SelectedIndex = 0;

			chartZeichnen();
		}

		//--------------------------------------------------------------------------------

        private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            chartZeichnen();

        }

        private void dateTimePicker1_ValueChanged(object sender, EventArgs e)
        {
            if (dateTimePicker1.Value > dateTimePicker2.Value.AddDays(-1))
            {
                dateTimePicker1.Value = dateTimePicker2.Value.AddDays(-1);
            }

            chartZeichnen();
        }

        private void dateTimePicker2_ValueChanged(object sender, EventArgs e)
        {
            if (dateTimePicker2.Value < dateTimePicker1.Value.AddDays(1))
            {
                dateTimePicker2.Value = dateTimePicker1.Value.AddDays(1);
            }

            chartZeichnen();
        }

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
			System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
			tableLayoutPanel1 = new TableLayoutPanel();
			dateTimePicker2 = new DateTimePicker();
			comboBox4 = new ComboBox();
			comboBox3 = new ComboBox();
			comboBox1 = new ComboBox();
			label6 = new Label();
			label5 = new Label();
			label4 = new Label();
			label3 = new Label();
			label2 = new Label();
			chart1 = new Chart();
			label1 = new Label();
			comboBox2 = new ComboBox();
			dateTimePicker1 = new DateTimePicker();
			tableLayoutPanel1.SuspendLayout();
			((ISupportInitialize)chart1).BeginInit();
			SuspendLayout();
			//
			// tableLayoutPanel1
			//
			tableLayoutPanel1.ColumnCount = 7;
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 20F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 40F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 80F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
			tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 22F));
			tableLayoutPanel1.Controls.Add(dateTimePicker2, 5, 2);
			tableLayoutPanel1.Controls.Add(comboBox4, 5, 0);
			tableLayoutPanel1.Controls.Add(comboBox3, 2, 1);
			tableLayoutPanel1.Controls.Add(comboBox1, 5, 1);
			tableLayoutPanel1.Controls.Add(label6, 4, 1);
			tableLayoutPanel1.Controls.Add(label5, 4, 0);
			tableLayoutPanel1.Controls.Add(label4, 4, 2);
			tableLayoutPanel1.Controls.Add(label3, 1, 2);
			tableLayoutPanel1.Controls.Add(label2, 1, 1);
			tableLayoutPanel1.Controls.Add(chart1, 0, 3);
			tableLayoutPanel1.Controls.Add(label1, 1, 0);
			tableLayoutPanel1.Controls.Add(comboBox2, 2, 0);
			tableLayoutPanel1.Controls.Add(dateTimePicker1, 2, 2);
			tableLayoutPanel1.Dock = DockStyle.Fill;
			tableLayoutPanel1.Location = new Point(0, 0);
			tableLayoutPanel1.Name = "tableLayoutPanel1";
			tableLayoutPanel1.RowCount = 4;
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 40F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 40F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Absolute, 40F));
			tableLayoutPanel1.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
			tableLayoutPanel1.Size = new Size(728, 540);
			tableLayoutPanel1.TabIndex = 1;
			//
			// dateTimePicker2
			//
			dateTimePicker2.Anchor = AnchorStyles.Left;
			dateTimePicker2.CustomFormat = "dd.MM.yyyy";
			dateTimePicker2.Format = DateTimePickerFormat.Custom;
			dateTimePicker2.Location = new Point(466, 90);
			dateTimePicker2.MaxDate = new DateTime(2013, 12, 31, 0, 0, 0, 0);
			dateTimePicker2.MinDate = new DateTime(2013, 1, 2, 0, 0, 0, 0);
			dateTimePicker2.Name = "dateTimePicker2";
			dateTimePicker2.Size = new Size(121, 20);
			dateTimePicker2.TabIndex = 12;
			dateTimePicker2.Value = new DateTime(2013, 12, 31, 0, 0, 0, 0);
			dateTimePicker2.ValueChanged += new EventHandler(dateTimePicker2_ValueChanged);
			//
			// comboBox4
			//
			comboBox4.Anchor = AnchorStyles.Left;
			comboBox4.Enabled = false;
			comboBox4.FormattingEnabled = true;
			comboBox4.Items.AddRange(new object[] { "Stunden", "Tage" });
			comboBox4.Location = new Point(466, 9);
			comboBox4.Name = "comboBox4";
			comboBox4.Size = new Size(121, 21);
			comboBox4.TabIndex = 8;
			//
			// comboBox3
			//
			comboBox3.Anchor = AnchorStyles.Left | AnchorStyles.Right;
			comboBox3.FormattingEnabled = true;
			comboBox3.Location = new Point(103, 49);
			comboBox3.Name = "comboBox3";
			comboBox3.Size = new Size(237, 21);
			comboBox3.TabIndex = 9;
			comboBox3.SelectedIndexChanged += new EventHandler(comboBox3_SelectedIndexChanged);
			//
			// comboBox1
			//
			comboBox1.Anchor = AnchorStyles.Left;
			comboBox1.FormattingEnabled = true;
			comboBox1.Location = new Point(466, 49);
			comboBox1.Name = "comboBox1";
			comboBox1.Size = new Size(121, 21);
			comboBox1.TabIndex = 10;
			comboBox1.SelectedIndexChanged += new EventHandler(comboBox1_SelectedIndexChanged);
			//
			// label6
			//
			label6.AutoSize = true;
			label6.Dock = DockStyle.Fill;
			label6.ImeMode = ImeMode.NoControl;
			label6.Location = new Point(386, 40);
			label6.Name = "label6";
			label6.Size = new Size(74, 40);
			label6.TabIndex = 6;
			label6.Text = "Einheit:";
			label6.TextAlign = ContentAlignment.MiddleLeft;
			//
			// label5
			//
			label5.AutoSize = true;
			label5.Dock = DockStyle.Fill;
			label5.ImeMode = ImeMode.NoControl;
			label5.Location = new Point(386, 0);
			label5.Name = "label5";
			label5.Size = new Size(74, 40);
			label5.TabIndex = 5;
			label5.Text = "Auflösung:";
			label5.TextAlign = ContentAlignment.MiddleLeft;
			//
			// label4
			//
			label4.AutoSize = true;
			label4.Dock = DockStyle.Fill;
			label4.ImeMode = ImeMode.NoControl;
			label4.Location = new Point(386, 80);
			label4.Name = "label4";
			label4.Size = new Size(74, 40);
			label4.TabIndex = 4;
			label4.Text = "Bis:";
			label4.TextAlign = ContentAlignment.MiddleLeft;
			//
			// label3
			//
			label3.AutoSize = true;
			label3.Dock = DockStyle.Fill;
			label3.ImeMode = ImeMode.NoControl;
			label3.Location = new Point(23, 80);
			label3.Name = "label3";
			label3.Size = new Size(74, 40);
			label3.TabIndex = 3;
			label3.Text = "Von:";
			label3.TextAlign = ContentAlignment.MiddleLeft;
			//
			// label2
			//
			label2.AutoSize = true;
			label2.Dock = DockStyle.Fill;
			label2.ImeMode = ImeMode.NoControl;
			label2.Location = new Point(23, 40);
			label2.Name = "label2";
			label2.Size = new Size(74, 40);
			label2.TabIndex = 2;
			label2.Text = "Datenreihe:";
			label2.TextAlign = ContentAlignment.MiddleLeft;
			//
			// chart1
			//
			chartArea1.Name = "ChartArea1";
			chart1.ChartAreas.Add(chartArea1);
			tableLayoutPanel1.SetColumnSpan(chart1, 6);
			chart1.Dock = DockStyle.Fill;
			chart1.Enabled = false;
			chart1.Location = new Point(3, 123);
			chart1.Name = "chart1";
			series1.ChartArea = "ChartArea1";
			series1.Name = "Series1";
			chart1.Series.Add(series1);
			chart1.Size = new Size(700, 414);
			chart1.TabIndex = 0;
			chart1.Text = "chart1";
			chart1.Visible = false;
			//
			// label1
			//
			label1.AutoSize = true;
			label1.Dock = DockStyle.Fill;
			label1.ImeMode = ImeMode.NoControl;
			label1.Location = new Point(23, 0);
			label1.Name = "label1";
			label1.Size = new Size(74, 40);
			label1.TabIndex = 1;
			label1.Text = "Quelle:";
			label1.TextAlign = ContentAlignment.MiddleLeft;
			//
			// comboBox2
			//
			comboBox2.Anchor = AnchorStyles.Left | AnchorStyles.Right;
			comboBox2.Enabled = false;
			comboBox2.FormattingEnabled = true;
			comboBox2.Location = new Point(103, 9);
			comboBox2.Name = "comboBox2";
			comboBox2.Size = new Size(237, 21);
			comboBox2.TabIndex = 7;
			//
			// dateTimePicker1
			//
			dateTimePicker1.Anchor = AnchorStyles.Left;
			dateTimePicker1.CustomFormat = "dd.MM.yyyy";
			dateTimePicker1.Format = DateTimePickerFormat.Custom;
			dateTimePicker1.Location = new Point(103, 90);
			dateTimePicker1.MaxDate = new DateTime(2013, 12, 31, 0, 0, 0, 0);
			dateTimePicker1.MinDate = new DateTime(2013, 1, 1, 0, 0, 0, 0);
			dateTimePicker1.Name = "dateTimePicker1";
			dateTimePicker1.Size = new Size(121, 20);
			dateTimePicker1.TabIndex = 11;
			dateTimePicker1.Value = new DateTime(2013, 1, 1, 0, 0, 0, 0);
			dateTimePicker1.ValueChanged += new EventHandler(dateTimePicker1_ValueChanged);
			//
			// GrafikAusgabe
			//
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(tableLayoutPanel1);
			Name = "GrafikAusgabe";
			Size = new Size(728, 540);
			tableLayoutPanel1.ResumeLayout(false);
			tableLayoutPanel1.PerformLayout();
			((ISupportInitialize)chart1).EndInit();
			ResumeLayout(false);
		}
}
}
