using System;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections.Generic;

using QuareTix.Common.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.DB;

namespace QuareTix.PV.Main.Inverter
{
	/// <summary>
	/// Base grid with fixed, unsortable columns, no headers or scrollbars, and rounded borders on
	/// editable tagged cells.
	/// </summary>
	class MpptGrid : DataGridView
	{
		public static int ColumnWidthDelete = 70;
		public static int ColumnWidthComboBox = 400;
		public static int ColumnWidthModulFlachenName = 100;
		public static int ColumnWidthModulDim = 90;

		protected VerschaltungsListe verschaltungsListe;

		protected ModuleAreaList moduleAeraList;

		public MpptGrid(VerschaltungsListe verschaltungen, ModuleAreaList moduleAreas)
		{
		    GuiConfig.Instance.ConfigureControl(this);

			AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
			RowHeadersVisible = false;
			ColumnHeadersVisible = false;
			ScrollBars = ScrollBars.None;

			// Einstellungen der Grid
			AllowUserToResizeRows = false;
			AllowUserToAddRows = false;
			AllowUserToDeleteRows = false;
			AllowUserToResizeColumns = false;
			ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;

			// Die eigentlichen Grid einstellungen
			DefaultCellStyle.SelectionForeColor = DefaultCellStyle.ForeColor;
		    DefaultCellStyle.SelectionBackColor = DefaultCellStyle.BackColor;
			AlternatingRowsDefaultCellStyle.SelectionForeColor = DefaultCellStyle.ForeColor;
			AlternatingRowsDefaultCellStyle.SelectionBackColor = DefaultCellStyle.BackColor;

			ShowCellToolTips = true;
			// EditOnEnter opens the editor as soon as a cell becomes current, so a single click
			// starts editing.
			EditMode = DataGridViewEditMode.EditOnEnter;

			// Ereignissen registrieren
			EditingPanel.Paint += _EditingPanelPaint;
			CellPainting += _CellPainting;
			CellMouseEnter += _CellMouseEnter;
			CellMouseClick += _CellMouseClick;
			CellValueChanged += _CellValueChanged;
			CurrentCellDirtyStateChanged += _CurrentCellDirtyStateChanged;
			// Registered last so the two fields below are still null if any handler fires during
			// construction; ModuleAreaGrid passes null for both anyway.
			EditingControlShowing += _EditingControlShowing;

			verschaltungsListe = verschaltungen;
			moduleAeraList = moduleAreas;
		}

		/// <summary>
		/// Erstellt eine Spalte mit fester Breite, die weder sortierbar noch in der Groesse veraenderbar ist
		/// </summary>
		/// <param name="bIsReadOnly">Spalte schreibgeschuetzt</param>
		/// <param name="columnWidth">Spaltenbreite in px</param>
		/// <returns></returns>
		protected DataGridViewColumn CreateColumnMeldungenChange(bool bIsReadOnly, int columnWidth)
		{
			// Every column built here is fixed width, not resizable and not sortable; callers may
			// change AutoSizeMode afterwards.
			DataGridViewColumn column = new DataGridViewColumn
			{
				AutoSizeMode = DataGridViewAutoSizeColumnMode.None,
				ReadOnly = bIsReadOnly,
				Resizable = DataGridViewTriState.False,
				SortMode = DataGridViewColumnSortMode.NotSortable,
				Width = columnWidth
			};

			return column;
		}

		/// <summary>
		/// erzeugt eine Spalte mit einer ComboBox, deren Eintraege aus dem uebergebenen Datensatz stammen
		/// </summary>
		/// <param name="width">Spaltenbreite in px</param>
		/// <param name="dropDownWidth">ComboBox Spaltenbreite in px</param>
		/// <param name="list">der Datensatz fuer diese ComboBox</param>
		/// <returns></returns>
		protected DataGridViewColumn CreateColumns(int width, int dropDownWidth, object list)
		{
			DataGridViewColumn column = CreateColumnMeldungenChange(false, width);

			DataGridViewComboBoxCell cell = new DataGridViewComboBoxCell
			{
				AutoComplete = true,
				DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton,
				DropDownWidth = dropDownWidth,
				FlatStyle = FlatStyle.Flat
			};
			// The data source is set on the template, so every cell of the column shares the same
			// list.
			cell.DataSource = list;
			column.CellTemplate = cell;

			return column;
		}

		/// <summary>
		/// Erstellt eine Text- oder Bildspalte
		/// </summary>
		/// <param name="bIsReadOnly">Spalte schreibgeschuetzt</param>
		/// <param name="columnWidth">Spaltebreite</param>
		/// <param name="buttonColumn">Bildspalte statt Textspalte</param>
		/// <returns></returns>
		protected DataGridViewColumn CreateColumnsDefault(bool bIsReadOnly, int columnWidth, bool buttonColumn)
		{
			DataGridViewColumn column = CreateColumnMeldungenChange(bIsReadOnly, columnWidth);
			DataGridViewCell cell = new DataGridViewTextBoxCell();
			if (buttonColumn)
			{
				cell = new DataGridViewImageCell();
				// A null NullValue keeps empty image cells blank instead of showing the default
				// missing-image icon.
				column.DefaultCellStyle.NullValue = null;
			}
			column.CellTemplate = cell;

			return column;
		}

		/// <summary>
		/// Sonderverhalten:
		/// für die Chanel aendernung, sofort aktualisieren
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void _CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			var grid = sender as DataGridView;
			// Committing right away makes CellValueChanged fire while the combo is still open, not
			// only after the cell is left.
			if (grid.IsCurrentCellDirty)
			{
				grid.CommitEdit(DataGridViewDataErrorContexts.Commit);
			}
		}

		/// <summary>
		/// Sonderverhalten:
		/// Bei der Eingabe listet die ComboBox passende elemente
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void _EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			// Exact type match: a subclass of the combo editing control would not get these
			// settings.
			if (e.Control.GetType() == typeof(DataGridViewComboBoxEditingControl))
			{
				DataGridViewComboBoxEditingControl cb = (DataGridViewComboBoxEditingControl)e.Control;
				cb.DropDownStyle = ComboBoxStyle.DropDown;
				cb.AutoCompleteMode = AutoCompleteMode.Suggest;
				cb.AutoCompleteSource = AutoCompleteSource.ListItems;
				// This fixed 270 px replaces the DropDownWidth set on the cell template whenever
				// the editor opens.
				cb.DropDownWidth = 270;
			}
		}

		/// <summary>
		/// Sonderverhalten:
		/// Passt den Abstand der ComboBox an die Breite ihrer Texte an
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		void _CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			var konf = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
			// Only combo cells are sized; every other value change returns here.
			if(!(konf.Cell is DataGridViewComboBoxCell)) return;
			DataGridViewComboBoxCell cell = konf.Cell as DataGridViewComboBoxCell;
			string str = string.Empty;
			if (cell.Value != null)
			{
				str = cell.Value.ToString();
			}
			int textWidth = 0;
			// The Graphics from CreateGraphics is disposed after the last measurement.
			Graphics g = konf.Grid.CreateGraphics();


			// With a ValueMember set, the data source is assumed to be a List<DdItem> whose Id
			// matches the cell value.
			if (cell.ValueMember != string.Empty)
			{
				var dataSource = cell.DataSource as List<DdItem>;

				if (dataSource.Count == 0)
				{
					// An empty list shows the column's NullValue text, so that NullValue must not
					// be null here.
					str = konf.Column.DefaultCellStyle.NullValue.ToString();
				}
				else
				{
					// First throws when no item's Id equals the cell value, including a null
					// value.
					var item = dataSource.First(anItem => anItem.Id.Equals(cell.Value));
					str = item.Name;
				
					// DropDownWith ermitteln
					foreach (var i in dataSource)
					{
						// After this loop str holds the last item's name, not the selected one;
						// the width measured at line 214 is replaced anyway because textWidth is
						// then positive.
						str = i.Name;
						SizeF sizeF = g.MeasureString(str, GuiConfig.Instance.AlsavexFont);
						int width = sizeF.Width.ToInt();
						if (width > textWidth)
							textWidth = width;
					}
				}
			}
			SizeF sizeF2 = g.MeasureString(str, GuiConfig.Instance.AlsavexFont);
			g.Dispose();
			// Example: a 75 px text needs 100 px; 25 px is room for the drop-down button.
			int desireWidth = sizeF2.Width.ToInt() + 25;

			// Wenn textwith groesser ist als die Textlaenge benutze das
			if (textWidth > 0)
			{
				// Example: a widest item of 120 px gives 170 px, which in a 400 px column leaves
				// 230 px of right padding.
				desireWidth = textWidth + 50;
			}

			// padding fuer die Kombobox
			var padding = Math.Max(konf.Column.Width - (desireWidth), 0);

			// Die Kombobox um so viel nach rechts schieben damit der Button auf der Linie des Gitters liegt!
			cell.Style.Padding = new Padding(0, 0, padding, 0);

			//  Gitter refreshen!
			konf.Grid.Refresh();
		}

		void _EditingPanelPaint(object sender, PaintEventArgs e)
		{
			// ClientRectangle covers the whole panel, so a partial repaint still draws the frame
			// around the whole editor.
			DrawRoundedRectangle(e.Graphics, ((Control)sender).ClientRectangle);
		}

		/// <summary>
		/// Sonderverhalten:
		/// Cursor bei Bilder 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void _CellMouseEnter(object sender, DataGridViewCellEventArgs e)
		{
			var konf = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
			if (konf.NotValid) return;

			// Columns mit leeren Bilder werden nicht markiert!
			bool empty = konf.Column.CellTemplate is DataGridViewImageCell && !konf.Value.IsEmpty();

			// in Columns mit Bindings wird der Cursor geaendert!
			empty = empty || konf.Column.CellTemplate is DataGridViewLinkCell;
			// Hand cursor over image cells whose value is not empty and over link cells.
			konf.Grid.Cursor = empty ? Cursors.Hand : Cursors.Default;
		}

		/// <summary>
		/// zeichnet einen Rahmen mit runden Ecken
		/// </summary>
		/// <param name="e"></param>
		/// <param name="drawingRectangle"></param>
		private void DrawRoundedRectangle(Graphics e, Rectangle drawingRectangle)
		{
			// Shrinks the box by 2 px at the top and bottom and 2 px on the right so the frame
			// lies inside the cell and the next paint does not cover it.
			drawingRectangle.Y += 2;
			drawingRectangle.Width -= 2;
			drawingRectangle.Height -= 4;

			GraphicsPath path = new GraphicsPath();
			int x = drawingRectangle.X;
			int y = drawingRectangle.Y;
			int w = drawingRectangle.Width;
			int h = drawingRectangle.Height;

			// Four straight edges joined by 6 px corner arcs, drawn clockwise from the top left.
			path.AddLine(x + 6, y, x + w - 6, y);
			path.AddArc(x + w - 6, y, 6, 6, 270, 90);
			path.AddLine(x + w, y + 6, x + w, y + h - 6);
			path.AddArc(x + w - 6, y + h - 6, 6, 6, 0, 90);
			path.AddLine(x + w - 6, y + h, x + 6, y + h);
			path.AddArc(x, y + h - 6, 6, 6, 90, 90);
			path.AddLine(x, y + h - 6, x, y + 6);
			path.AddArc(x, y, 6, 6, 180, 90);

			path.CloseFigure();

			using (var pen = new Pen(ColorsPV.Instance.BorderColor, 1))
			{
				e.DrawPath(pen, path);
			}
			path.Dispose();
		}

		/// <summary>
		/// Sonderverhalten:
		/// Editierbare Zellen mit Tag bekommen statt des Standardrahmens einen Rahmen mit runden Ecken
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected void _CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
		{
			var konfig = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
			if (konfig.NotValid) return;
			if (konfig.ReadOnly || !konfig.HasTag) return;
			// Combo cells keep their normal border; their position is set through padding in
			// _CellValueChanged.
			if (konfig.Column.CellTemplate is DataGridViewComboBoxCell) return;

			// Paints everything except the border, and Handled stops the grid from painting the
			// default border again.
			e.Paint(e.CellBounds, DataGridViewPaintParts.All & ~DataGridViewPaintParts.Border);

			// Zeichnen eines Zellenrandes
			DrawRoundedRectangle(e.Graphics, e.CellBounds);

			e.Handled = true;
		}

		protected void _CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			var konfig = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
			if (konfig.NotValid) return;

			// Bearbeitungsmaske oeffnen
			if (e.ColumnIndex != 0) return;

			using (FormVSUeberpruefung editWindow = new FormVSUeberpruefung(verschaltungsListe, konfig.CellTag<Guid>(), moduleAeraList))
			{
				editWindow.ShowDialog();
			}
		}

		/// <summary>
		/// Setzt Wert, Tag und Ausrichtung einer Zelle
		/// </summary>
		/// <param name="cell">die Zelle</param>
		/// <param name="value">angezeigter Wert</param>
		/// <param name="tag">Tag der Zelle</param>
		/// <param name="alignment">0 = links, 1 = mittig, sonst rechts</param>
		protected void SetCell(DataGridViewCell cell, object value, object tag, int alignment)
		{
		    cell.Value = value;
			cell.Tag = tag;

			// Any alignment value other than 0 or 1 means right-aligned.
			cell.Style.Alignment = alignment == 1 
                    ? DataGridViewContentAlignment.MiddleCenter
				    : alignment == 0 ? DataGridViewContentAlignment.MiddleLeft : DataGridViewContentAlignment.MiddleRight;
		}

		protected void SetCell(DataGridViewCell cell, object value, int alignment)
		{
		    cell.Value = value;

		    cell.Style.Alignment = alignment == 1 
                    ? DataGridViewContentAlignment.MiddleCenter
				    : alignment == 0 ? DataGridViewContentAlignment.MiddleLeft : DataGridViewContentAlignment.MiddleRight;
		}

		/// <summary>
		/// Setzt Wert und Tag einer Zelle
		/// </summary>
		/// <param name="cell">die Zelle</param>
		/// <param name="value">angezeigter Wert</param>
		/// <param name="tag">Tag der Zelle</param>
		protected void SetCellTextModulList(DataGridViewCell cell, object value, object tag)
		{
			cell.Value = value;
			cell.Tag = tag;
		}

		/// <summary>
		/// Setzt den Wert einer Zelle
		/// </summary>
		/// <param name="cell">die Zelle</param>
		/// <param name="value">angezeigter Wert</param>
		protected void SetCellTextUniversalModulList(DataGridViewCell cell, object value)
		{
			cell.Value = value;
		}

		/// <summary>
		/// Deklariert die Images
		/// </summary>
		/// <param name="isChanelChecksOk">bestimmt den Zustand des Inverters</param>
		/// <returns></returns>
		protected Image SetImageCell(bool isChanelChecksOk)
		{
			return SetImageCell(isChanelChecksOk, false);
		}

		protected Image SetImageCell(bool isChanelChecksOk, bool orangeHaken)
		{
			// A true check shows green no matter what orangeHaken is; otherwise orangeHaken
			// chooses yellow over red.
			return isChanelChecksOk ? PV.Main.Images.GruenerHaken : orangeHaken ? Images.GelberHaken : Images.RotesX;
		}
	}
}
