/*
 * Maps a two-dimensional grid of cells to the series length and string count of one MPP tracker,
 * with columns standing for modules per series and rows for strings. The grid bounds come from
 * limits that are computed once in the constructor from the inverter, tracker and module area. The
 * index properties and the Get methods are inverse conversions, so MoveMpp and the index
 * properties agree for any cell inside the bounds.
 */
namespace QuareTix.PV.Main.Inverter
{
	using System;

	using PvField;

	public class VsViewController
	{
		#region Public Fields

		public MppGrenzen Grenzen;

		public WrObj Wr;

		#endregion Public Fields

		#region Private Fields

		private MPPTracker aktMpp;

		#endregion Private Fields

		#region Public Constructors

		public VsViewController(
			MPPTracker					anMpp,
			WrObj						wr,
			ModuleArea					area)
		{
			AktMpp = anMpp;
			Wr = wr;

			// The limits are computed only here, so assigning a different AktMpp later keeps the
			// limits of the original tracker.
			Grenzen = GenerateGrenze.Mpp(wr, anMpp, area);
		}

		#endregion Public Constructors

		#region Public Properties

		public MPPTracker AktMpp
		{
			get { return aktMpp; }
			set { aktMpp = value; }
		}

		public Int32 ColumnIndex
		{
			// Inverse of GetAnzahlInReihe: with StartX 7, a tracker with 9 modules per series sits
			// in column 2.
			get { return AktMpp.NumberInSeries - StartX; }
		}

		public Int32 EndX
		{
			get
			{
				// Adds three columns of headroom past the largest allowed series length, e.g.
				// AbsMaxInReihe 20 gives 23.
				return Grenzen.AbsMaxInReihe + 3;
			}
		}

		public Int32 EndY
		{
			get
			{
				// Rows start at the top, so the highest string count is row 0; the grid has at
				// least five rows.
				return Math.Max(Grenzen.CalculateMaxStrings(true) + 2, 5);
			}
		}

		public Int32 RowIndex
		{
			get { return EndY - AktMpp.Strings; }
		}

		public Int32 StartX
		{
			// Starts three below the smallest series length, but keeps at least five columns
			// before EndX and never goes below 1. Example: min 10 and max 20 give EndX 23 and
			// StartX max(min(7, 18), 1) = 7.
			get { return Math.Max(Math.Min(Grenzen.AbsMinInReihe - 3, EndX - 5), 1); }
		}

		#endregion Public Properties

		#region Public Methods

		public Boolean FreeMpp()
		{
			// Clears the tracker only if the inverter allows it for the tracker's module area;
			// otherwise nothing changes.
			if (!Wr.FreeMPPIsAllowed(AktMpp.ModuleAreaID))
			{
				return false;
			}
			AktMpp.NumberInSeries = 0;
			AktMpp.Strings = 0;
			return true;
		}

		public Int32 GetAnzahlInReihe(Int32 columnIndex)
		{
			return columnIndex + StartX;
		}

		public Int32 GetStrings(Int32 rowIndex)
		{
			return EndY - rowIndex;
		}

		public void MoveMpp(Int32 rowIndex, Int32 columnIndex)
		{
			AktMpp.NumberInSeries = GetAnzahlInReihe(columnIndex);
			AktMpp.Strings = GetStrings(rowIndex);
		}

		#endregion Public Methods
	}
}
