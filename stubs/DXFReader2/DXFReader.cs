// Stand-in for the DXF reader ActiveX control (DXFREADER2lib; no COM here and no registry serves it).
// Written from the calls of 003 (DxfGraficPainter, DxfRaederForm) through the wrapper in 009: it keeps
// an in-memory drawing of layers, blocks and entities, writes it as an ASCII DXF R12 file and reads
// such a file back. Showing, zooming, plotting and picking belong to the control's renderer, which is
// not rebuilt: those calls do nothing. Members that no caller reaches throw NotSupportedException.
using System;
using System.Globalization;
using System.IO;

namespace DXFREADER2lib {
	public partial class DXFReader : _DXFReader {
		private __DXFReader sink;
		private string fileName = string.Empty;

		public DXFReader() {
			ACADVersion = "AC1009";
			CurrentColor = 256;
			CurrentLayer = "0";
			Entities = new VBA.Collection();
			Blocks = new VBA.Collection();
			Layers = new VBA.Collection();
		}

		public string ACADVersion { get; set; }
		public short CurrentColor { get; set; }
		public string CurrentLayer { get; set; }
		public VBA.Collection Entities { get; set; }
		public VBA.Collection Blocks { get; set; }
		public VBA.Collection Layers { get; set; }
		public int hDC { get { return 0; } }

		/// <summary>Setting the file name reads that DXF file into the drawing.</summary>
		public string FileName {
			get { return fileName; }
			set {
				fileName = value;
				ReadDXF(value);
			}
		}

		/// <summary>Connects the event interface, as the control's connection point does.</summary>
		public void Advise(__DXFReader eventSink) {
			sink = eventSink;
		}

		#region Drawing model
		public void NewDrawing() {
			Entities.Clear();
			Blocks.Clear();
			Layers.Clear();
			fileName = string.Empty;
		}

		public void AddLayer(string layerName, short layerColor, string lineType) {
			if (FindLayer(layerName) == null)
				Layers.Add(new DxfLayer { Name = layerName, Color = layerColor, LineType = string.IsNullOrEmpty(lineType) ? "CONTINUOUS" : lineType }, layerName);
		}

		public void AddEntity(string layerName, short color) {
			Entities.Add(NewEntity(layerName, color));
		}

		public void AddBlock(string blockName) {
			// 011 gives identical blocks the same name and 003 defines each of them: a known name is defined anew.
			foreach (DxfBlock block in Blocks) {
				if (string.Equals(block.Name, blockName, StringComparison.OrdinalIgnoreCase)) {
					block.Entities.Clear();
					return;
				}
			}
			Blocks.Add(new DxfBlock { Name = blockName }, blockName);
		}

		public void AddBlockEntity(string blockName, string layerName, short color) {
			((DxfBlock)Blocks.Item(blockName)).Entities.Add(NewEntity(layerName, color));
		}

		/// <summary>Adds a vertex to entity number entityNumber (1-based) of the drawing, or of the named block.</summary>
		public void AddVertex(int entityNumber, string blockName) {
			VBA.Collection entities = string.IsNullOrEmpty(blockName) ? Entities : ((DxfBlock)Blocks.Item(blockName)).Entities;
			DxfEntity entity = (DxfEntity)entities.Item(entityNumber);
			entity.Vertexes.Add(new DxfEntity { EntityType = "VERTEX", LayerName = entity.LayerName });
		}

		private DxfEntity NewEntity(string layerName, short color) {
			return new DxfEntity { LayerName = string.IsNullOrEmpty(layerName) ? CurrentLayer : layerName, Color = color };
		}

		private DxfLayer FindLayer(string name) {
			foreach (DxfLayer layer in Layers)
				if (string.Equals(layer.Name, name, StringComparison.OrdinalIgnoreCase))
					return layer;
			return null;
		}
		#endregion

		#region Colours
		/// <summary>Nearest AutoCAD colour index (1..255) for an OLE colour (0x00BBGGRR).</summary>
		public short GetACIColor(int rGBColor) {
			int r = rGBColor & 0xFF, g = (rGBColor >> 8) & 0xFF, b = (rGBColor >> 16) & 0xFF;
			// Black and white both map to 7, which is drawn black on a light and white on a dark background.
			if ((r == g && g == b) && (r == 0 || r == 255))
				return 7;
			short best = 7;
			int bestDistance = int.MaxValue;
			for (short index = 1; index <= 255; index++) {
				int rgb = GetRGBColor(index);
				int dr = r - (rgb & 0xFF), dg = g - ((rgb >> 8) & 0xFF), db = b - ((rgb >> 16) & 0xFF);
				int distance = dr * dr + dg * dg + db * db;
				if (distance < bestDistance) {
					bestDistance = distance;
					best = index;
				}
			}
			return best;
		}

		/// <summary>OLE colour of an AutoCAD colour index: 1..9 fixed, 10..249 hue rings, 250..255 greys.</summary>
		public int GetRGBColor(short aCIColor) {
			int[] fixedColors = { 0x000000, 0x0000FF, 0x00FFFF, 0x00FF00, 0xFFFF00, 0xFF0000, 0xFF00FF, 0xFFFFFF, 0x808080, 0xC0C0C0 };
			if (aCIColor >= 0 && aCIColor <= 9)
				return fixedColors[aCIColor];
			if (aCIColor >= 250 && aCIColor <= 255) {
				int grey = 51 + (aCIColor - 250) * 204 / 5;
				return grey | (grey << 8) | (grey << 16);
			}
			if (aCIColor < 10 || aCIColor > 255)
				return 0;
			int ring = aCIColor - 10;
			double hue = (ring / 10) * 15.0;
			int shade = ring % 10;
			double[] values = { 1.0, 0.65, 0.5, 0.3, 0.15 };
			double value = values[shade / 2];
			double saturation = shade % 2 == 0 ? 1.0 : 0.5;
			return FromHsv(hue, saturation, value);
		}

		private static int FromHsv(double hue, double saturation, double value) {
			double c = value * saturation, x = c * (1 - Math.Abs((hue / 60) % 2 - 1)), m = value - c;
			double r = 0, g = 0, b = 0;
			switch ((int)(hue / 60) % 6) {
				case 0: r = c; g = x; break;
				case 1: r = x; g = c; break;
				case 2: g = c; b = x; break;
				case 3: g = x; b = c; break;
				case 4: r = x; b = c; break;
				default: r = c; b = x; break;
			}
			return (int)Math.Round((r + m) * 255) | ((int)Math.Round((g + m) * 255) << 8) | ((int)Math.Round((b + m) * 255) << 16);
		}
		#endregion

		#region DXF files
		/// <summary>Writes the drawing as an ASCII DXF R12 file (only the ENTITIES section when onlyEntities).</summary>
		public void WriteDXF(string dXFFileName, bool onlyEntities, short precision, short dXFVersion) {
			using (var writer = new DxfWriter(dXFFileName, precision)) {
				if (!onlyEntities) {
					writer.BeginSection("HEADER");
					writer.Pair(9, "$ACADVER");
					writer.Pair(1, string.IsNullOrEmpty(ACADVersion) ? "AC1009" : ACADVersion);
					writer.Pair(9, "$INSBASE");
					writer.Point(0, BaseX, BaseY);
					writer.Pair(9, "$LIMMIN");
					writer.Pair(10, MinX);
					writer.Pair(20, MinY);
					writer.Pair(9, "$LIMMAX");
					writer.Pair(10, MaxX);
					writer.Pair(20, MaxY);
					writer.EndSection();
					WriteTables(writer);
					writer.BeginSection("BLOCKS");
					foreach (DxfBlock block in Blocks)
						writer.Block(block);
					writer.EndSection();
				}
				writer.BeginSection("ENTITIES");
				foreach (DxfEntity entity in Entities)
					writer.Entity(entity);
				writer.EndSection();
				writer.Pair(0, "EOF");
			}
		}

		private void WriteTables(DxfWriter writer) {
			// Every layer an entity names is listed, also those that were never added explicitly.
			var layers = new VBA.Collection();
			foreach (DxfLayer layer in Layers)
				layers.Add(layer);
			Action<VBA.Collection> collect = null;
			collect = entities => {
				foreach (DxfEntity entity in entities) {
					if (entity.LayerName != null && FindIn(layers, entity.LayerName) == null)
						layers.Add(new DxfLayer { Name = entity.LayerName, Color = 7, LineType = "CONTINUOUS" });
				}
			};
			collect(Entities);
			foreach (DxfBlock block in Blocks)
				collect(block.Entities);
			if (FindIn(layers, "0") == null)
				layers.Add(new DxfLayer { Name = "0", Color = 7, LineType = "CONTINUOUS" });

			writer.BeginSection("TABLES");
			writer.Pair(0, "TABLE");
			writer.Pair(2, "LTYPE");
			writer.Pair(70, 1);
			writer.Pair(0, "LTYPE");
			writer.Pair(2, "CONTINUOUS");
			writer.Pair(70, 0);
			writer.Pair(3, "Solid line");
			writer.Pair(72, 65);
			writer.Pair(73, 0);
			writer.Pair(40, 0.0);
			writer.Pair(0, "ENDTAB");
			writer.Pair(0, "TABLE");
			writer.Pair(2, "LAYER");
			writer.Pair(70, layers.Count());
			foreach (DxfLayer layer in layers) {
				writer.Pair(0, "LAYER");
				writer.Pair(2, layer.Name);
				writer.Pair(70, 0);
				writer.Pair(62, layer.Color <= 0 || layer.Color > 255 ? (short)7 : layer.Color);
				writer.Pair(6, layer.LineType);
			}
			writer.Pair(0, "ENDTAB");
			writer.EndSection();
		}

		private static DxfLayer FindIn(VBA.Collection layers, string name) {
			foreach (DxfLayer layer in layers)
				if (string.Equals(layer.Name, name, StringComparison.OrdinalIgnoreCase))
					return layer;
			return null;
		}

		/// <summary>Reads an ASCII DXF file: its layers, blocks and entities replace the drawing.
		/// A file that cannot be read is reported through the Error event.</summary>
		public void ReadDXF(string dXFFileName) {
			try {
				var reader = new DxfReaderParser(dXFFileName);
				reader.Read();
				Entities = reader.Entities;
				Blocks = reader.Blocks;
				Layers = reader.Layers;
			}
			catch (Exception ex) when (ex is IOException || ex is FormatException || ex is UnauthorizedAccessException) {
				RaiseError(1, ex.Message);
			}
		}

		private void RaiseError(short errorNumber, string message) {
			if (sink != null)
				sink.Error(ref errorNumber, ref message);
		}
		#endregion

		#region Display (the renderer is not rebuilt)
		public void About() { }
		public void Clear() { }
		public void Copy() { }
		public void DisplayView(string viewName) { }
		public void DrawArc(float x1, float y1, float radius, float startAngle, float endAngle, int color) { }
		public void DrawCircle(float x1, float y1, float radius, int color) { }
		public void DrawEntity(int entityNumber) { }
		public void DrawLine(float x1, float y1, float x2, float y2, int color) { }
		public void DrawPoint(float x1, float y1, int color) { }
		public void DrawText(string text, float x1, float y1, int color) { }
		public void InvertEntity(int entityNumber, short drawMode, int color) { }
		public void Pan(float x1, float y1, float x2, float y2) { }
		public void Plot(short paperSize, short copies) { }
		public void PlotPreview(ref object graphicalObject) { }
		public void PopupMenu(ref object mENU, ref object flags, ref object x, ref object y, ref object defaultMenu) { }
		public void Refresh() { }
		public void Regen() { }
		public void ShowBlock(string blockName) { }
		public short ShowPalette(short aCIColor) { return aCIColor; }
		public void ShowRubberAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation) { }
		public void ShowRubberBox(float x1, float y1, float x2, float y2) { }
		public void ShowRubberCircle(float xc, float yc, float x2, float y2, float startAngle, float endAngle) { }
		public void ShowRubberLine(float x1, float y1, float x2, float y2) { }
		public void ZoomExtents() { }
		public void ZoomIn() { }
		public void ZoomLimits() { }
		public void ZoomOut() { }
		public void ZoomPicture() { }
		public void ZoomPrevious() { }
		public void ZoomSpotIn(float x, float y) { }
		public void ZoomSpotOut(float x, float y) { }
		public void ZoomUser() { }
		public void ZoomWindow(float x1, float y1, float x2, float y2) { }
		public int CoordXtoPixel(float x) { return 0; }
		public int CoordYtoPixel(float y) { return 0; }
		public float PixelXtoCoord(int x) { return 0; }
		public float PixelYtoCoord(int y) { return 0; }
		public int GetEntity(float x, float y) { return 0; }
		#endregion

		#region Not reached by any caller
		public void AddAlignedDimension(float x1, float y1, float x2, float y2, float dimensionLineLocation, ref float dimensionValue, string layerName, short color) { throw NotInStandIn("AddAlignedDimension"); }
		public void AddClass(string recordName) { throw NotInStandIn("AddClass"); }
		public void AddDimStyle(string dimStyleName) { throw NotInStandIn("AddDimStyle"); }
		public void AddLineType(string lineTypeName, short elementsNumber) { throw NotInStandIn("AddLineType"); }
		public void AddObject() { throw NotInStandIn("AddObject"); }
		public void AddStyle(string styleName, string fontName) { throw NotInStandIn("AddStyle"); }
		public void AddUCS(string uCSName) { throw NotInStandIn("AddUCS"); }
		public void AddView(string viewName, float x1, float y1, float x2, float y2) { throw NotInStandIn("AddView"); }
		public void AddViewPort(string viewPortName, float x1, float y1, float x2, float y2) { throw NotInStandIn("AddViewPort"); }
		public void ExplodeBlock(int entityNumber, string blockName) { throw NotInStandIn("ExplodeBlock"); }
		public void LoadBlock(string dXFFileName, string blockName) { throw NotInStandIn("LoadBlock"); }
		public void ModifyEntity(int entityNumber, float basePointX, float basePointY, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY) { throw NotInStandIn("ModifyEntity"); }
		public void ReadDXFBlocks(string dXFFileName, string blockName) { throw NotInStandIn("ReadDXFBlocks"); }
		public void ReadDXFEntities(string dXFFileName, float rotationAngle, float scaleX, float scaleY, float translationX, float translationY) { throw NotInStandIn("ReadDXFEntities"); }
		public void SaveBMP(string bMPFileName) { throw NotInStandIn("SaveBMP"); }
		public void SaveWMF(string wMFFileName) { throw NotInStandIn("SaveWMF"); }
		public void SetLimits(float x1, float y1, float x2, float y2) { throw NotInStandIn("SetLimits"); }
		public void WriteDXFBlock(string blockName, string dXFFileName, short precision, short dXFVersion) { throw NotInStandIn("WriteDXFBlock"); }

		private static NotSupportedException NotInStandIn(string member) {
			return new NotSupportedException(member + " is not part of the DXF reader stand-in.");
		}
		#endregion
	}
}
