/*
 * Holds what describes one chart: data table, title, axis labels, size and chart type, plus a list
 * of further Diagramm instances and a report flag. The constructor swaps an empty table for a
 * two-column, two-row placeholder so Data always has columns and rows; the six-argument
 * constructor chains to it, then sets the size.
 */
using System.Collections.Generic;
using System.Data;


namespace QuareTix.PV.Main.GUI
{
	/// <summary>
	/// Klasse für die Modellierung von Diagrammen
	/// </summary>
	public class Diagramm
	{
		public string BeschriftungXAchse = "";
		public string BeschriftungYAchse = "";
		public Infragistics.UltraChart.Shared.Styles.ChartType ChartType;
		public int ColumnSpacing = 1;
		public System.Data.DataTable Data = null;
		public List<Diagramm> Diagrams = new List<Diagramm>();
		public int Height;
		public List<string> Legende = null;
		public string Titel = "";
		public int Width;
		private bool _isPartOfReport = false;

		/// <summary>
		/// Konstruktor
		/// </summary>
		public Diagramm(System.Data.DataTable data, string titel, string beschriftungYAchse, string beschriftungXAchse)
		{
			// A table with rows but no columns, or columns but no rows, also gets the placeholder;
			// a null table throws here, since Rows is read first.
			if (data.Rows.Count == 0 || data.Columns.Count == 0)
			{
				data = new System.Data.DataTable();
				data.Columns.Add("X", typeof(double));
				data.Columns.Add("Y", typeof(double));
				data.Rows.Add();
				data.Rows.Add();

			}
			Data = data;
			Titel = titel;
			BeschriftungYAchse = beschriftungYAchse;
			BeschriftungXAchse = beschriftungXAchse;
			// Width and Height stay 0 unless the six-argument constructor sets them.
			ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart;
		}
		/// <summary>
		/// Konstruktor
		/// </summary>
		public Diagramm(System.Data.DataTable data, string titel, string beschriftungYAchse, string beschriftungXAchse, int width, int height)
			: this(data, titel, beschriftungYAchse, beschriftungXAchse)
		{
			Width = width;
			Height = height;
		}

		public bool IsPartOfReport
		{
			get { return _isPartOfReport; }
			set { _isPartOfReport = value; }
		}
	}
}
