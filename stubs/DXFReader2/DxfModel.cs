// Stand-in for the DXF reader ActiveX control's drawing objects (DXFREADER2lib; no COM here): layers,
// blocks and entities as 003 reaches them through `dynamic`, plus the ASCII DXF writer and reader.
// Entity members follow the control's naming: X0..Z9 are the coordinate group codes 10..39, Gnnn is
// group code nnn; like COM, names are matched without regard to case (003 sets both X0 and x0).
using System;
using System.Collections.Generic;
using System.Dynamic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace DXFREADER2lib {
	public class DxfLayer : DXFReaderLayer {
		public string Name { get; set; }
		public short Color { get; set; }
		public string LineType { get; set; }
	}

	public class DxfBlock : DXFReaderBlock {
		public DxfBlock() {
			Entities = new VBA.Collection();
		}

		public string Name { get; set; }
		public double X0 { get; set; }
		public double Y0 { get; set; }
		public VBA.Collection Entities { get; set; }
	}

	public class DxfEntity : DynamicObject, DXFReaderEntity {
		private static readonly Regex CoordinateName = new Regex("^([XYZ])([0-9])$", RegexOptions.IgnoreCase);
		private static readonly Regex GroupName = new Regex("^G([0-9]+)$", RegexOptions.IgnoreCase);
		private readonly SortedDictionary<int, object> groups = new SortedDictionary<int, object>();

		public DxfEntity() {
			Vertexes = new VBA.Collection();
		}

		public string EntityType { get; set; }
		public VBA.Collection Vertexes { get; set; }

		public string LayerName {
			get { return GetGroup(8) as string; }
			set { groups[8] = value; }
		}

		public string BlockName {
			get { return GetGroup(2) as string; }
			set { groups[2] = value; }
		}

		public string Text {
			get { return GetGroup(1) as string; }
			set { groups[1] = value; }
		}

		public short Color {
			get { return Convert.ToInt16(GetGroup(62) ?? 256, CultureInfo.InvariantCulture); }
			set { groups[62] = value; }
		}

		/// <summary>The value of a group code, or null when it was never set.</summary>
		public object GetGroup(int code) {
			object value;
			return groups.TryGetValue(code, out value) ? value : null;
		}

		public void SetGroup(int code, object value) {
			groups[code] = value;
		}

		public IEnumerable<int> GroupCodes {
			get { return groups.Keys; }
		}

		public override bool TryGetMember(GetMemberBinder binder, out object result) {
			switch (binder.Name.ToUpperInvariant()) {
				case "ENTITYTYPE": result = EntityType; return true;
				case "VERTEXES": result = Vertexes; return true;
				case "COLOR": result = Color; return true;
			}
			int code = GroupCode(binder.Name);
			if (code < 0) {
				result = null;
				return false;
			}
			// An unset coordinate or number reads as 0, as the control's properties do.
			result = GetGroup(code) ?? (IsNumber(code) ? (object)0.0 : string.Empty);
			return true;
		}

		public override bool TrySetMember(SetMemberBinder binder, object value) {
			switch (binder.Name.ToUpperInvariant()) {
				case "ENTITYTYPE": EntityType = Convert.ToString(value, CultureInfo.InvariantCulture); return true;
				case "VERTEXES": Vertexes = (VBA.Collection)value; return true;
			}
			int code = GroupCode(binder.Name);
			if (code < 0)
				return false;
			groups[code] = value;
			return true;
		}

		private static int GroupCode(string name) {
			switch (name.ToUpperInvariant()) {
				case "TEXT": return 1;
				case "BLOCKNAME": return 2;
				case "LAYERNAME": return 8;
				case "COLOR": return 62;
			}
			Match match = CoordinateName.Match(name);
			if (match.Success)
				return "XYZ".IndexOf(char.ToUpperInvariant(match.Groups[1].Value[0])) * 10 + 10 + int.Parse(match.Groups[2].Value, CultureInfo.InvariantCulture);
			match = GroupName.Match(name);
			return match.Success ? int.Parse(match.Groups[1].Value, CultureInfo.InvariantCulture) : -1;
		}

		internal static bool IsNumber(int code) {
			return IsReal(code) || IsInteger(code);
		}

		internal static bool IsReal(int code) {
			return (code >= 10 && code <= 59) || (code >= 140 && code <= 147) || (code >= 210 && code <= 239) || (code >= 1010 && code <= 1059);
		}

		internal static bool IsInteger(int code) {
			return (code >= 60 && code <= 99) || (code >= 170 && code <= 179) || (code >= 270 && code <= 289) || (code >= 1060 && code <= 1071);
		}
	}

	/// <summary>Writes group code / value pairs of an ASCII DXF R12 file.</summary>
	internal sealed class DxfWriter : IDisposable {
		// Group codes each entity type may carry in R12; others set on an entity are not written.
		private static readonly Dictionary<string, int[]> AllowedCodes = new Dictionary<string, int[]> {
			{ "TEXT", new[] { 10, 20, 30, 40, 1, 50, 41, 51, 7, 71, 72, 11, 21, 31, 73, 39 } },
			{ "CIRCLE", new[] { 10, 20, 30, 40, 39 } },
			{ "INSERT", new[] { 2, 10, 20, 30, 41, 42, 43, 50, 70, 71, 44, 45 } },
			{ "POLYLINE", new[] { 66, 10, 20, 30, 70, 40, 41, 39 } },
			{ "VERTEX", new[] { 10, 20, 30, 40, 41, 42, 70, 50 } },
		};

		private readonly TextWriter writer;
		private readonly string realFormat;

		public DxfWriter(string fileName, short precision) {
			writer = new StreamWriter(fileName, false, Encoding.ASCII);
			realFormat = "0." + new string('#', Math.Max((short)1, precision));
		}

		public void Pair(int code, object value) {
			writer.Write(code.ToString(CultureInfo.InvariantCulture).PadLeft(3));
			writer.Write("\r\n");
			writer.Write(Format(code, value));
			writer.Write("\r\n");
		}

		public void Point(int index, double x, double y) {
			Pair(10 + index, x);
			Pair(20 + index, y);
			Pair(30 + index, 0.0);
		}

		public void BeginSection(string name) {
			Pair(0, "SECTION");
			Pair(2, name);
		}

		public void EndSection() {
			Pair(0, "ENDSEC");
		}

		public void Block(DxfBlock block) {
			Pair(0, "BLOCK");
			Pair(8, "0");
			Pair(2, block.Name);
			Pair(70, 0);
			Point(0, block.X0, block.Y0);
			Pair(3, block.Name);
			foreach (DxfEntity entity in block.Entities)
				Entity(entity);
			Pair(0, "ENDBLK");
			Pair(8, "0");
		}

		/// <summary>Writes one entity; an entity that never got a type (nothing was drawn into it) is skipped.</summary>
		public void Entity(DxfEntity entity) {
			if (string.IsNullOrEmpty(entity.EntityType))
				return;
			string type = entity.EntityType.ToUpperInvariant();
			Pair(0, type);
			Pair(8, string.IsNullOrEmpty(entity.LayerName) ? "0" : entity.LayerName);
			if (entity.Color > 0 && entity.Color <= 256)
				Pair(62, entity.Color);
			if (type == "POLYLINE") {
				Pair(66, 1);
				if (entity.GetGroup(10) == null)
					Point(0, 0, 0);
				if (entity.GetGroup(70) == null)
					Pair(70, 0);
			}
			int[] allowed;
			AllowedCodes.TryGetValue(type, out allowed);
			IEnumerable<int> codes = entity.GroupCodes.Where(code => code != 8 && code != 62 && (allowed == null || allowed.Contains(code)));
			// Coordinates go out as x, y, z triples (10, 20, 30, then 11, 21, 31, ...), the rest by code.
			foreach (int code in codes.OrderBy(code => code >= 10 && code <= 39 ? 10 + (code % 10) * 3 + (code / 10 - 1) / 10.0 : code))
				Pair(code, entity.GetGroup(code));
			if (type == "POLYLINE") {
				foreach (DxfEntity vertex in entity.Vertexes) {
					vertex.EntityType = "VERTEX";
					vertex.LayerName = entity.LayerName;
					Entity(vertex);
				}
				Pair(0, "SEQEND");
				Pair(8, string.IsNullOrEmpty(entity.LayerName) ? "0" : entity.LayerName);
			}
		}

		private string Format(int code, object value) {
			if (DxfEntity.IsReal(code))
				return Convert.ToDouble(value ?? 0.0, CultureInfo.InvariantCulture).ToString(realFormat, CultureInfo.InvariantCulture);
			if (DxfEntity.IsInteger(code))
				return Convert.ToInt32(value ?? 0, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture);
			return Escape(Convert.ToString(value, CultureInfo.InvariantCulture) ?? string.Empty);
		}

		/// <summary>Characters outside ASCII are written as \U+XXXX, as R12 files carry them.</summary>
		private static string Escape(string text) {
			var builder = new StringBuilder();
			foreach (char c in text)
				builder.Append(c < 128 ? c.ToString() : string.Format(CultureInfo.InvariantCulture, "\\U+{0:X4}", (int)c));
			return builder.ToString();
		}

		public void Dispose() {
			writer.Dispose();
		}
	}

	/// <summary>Reads the layers, blocks and entities of an ASCII DXF file.</summary>
	internal sealed class DxfReaderParser {
		private static readonly Regex UnicodeEscape = new Regex(@"\\U\+([0-9A-Fa-f]{4})");
		private readonly string fileName;
		private string[] lines;
		private int position;

		public DxfReaderParser(string fileName) {
			this.fileName = fileName;
			Entities = new VBA.Collection();
			Blocks = new VBA.Collection();
			Layers = new VBA.Collection();
		}

		public VBA.Collection Entities { get; private set; }
		public VBA.Collection Blocks { get; private set; }
		public VBA.Collection Layers { get; private set; }

		public void Read() {
			lines = File.ReadAllLines(fileName, Encoding.Default);
			position = 0;
			int code;
			string value;
			while (Next(out code, out value)) {
				if (code == 0 && value == "EOF")
					return;
				if (code == 0 && value == "SECTION") {
					Expect(2, out value);
					ReadSection(value);
				}
			}
			throw new FormatException(fileName + ": the file ends without EOF.");
		}

		private void ReadSection(string section) {
			int code;
			string value;
			DxfEntity current = null;
			DxfEntity polyline = null;
			DxfBlock block = null;
			DxfLayer layer = null;
			while (Next(out code, out value)) {
				if (code == 0) {
					current = null;
					layer = null;
					if (value == "ENDSEC")
						return;
					if (section == "TABLES" && value == "LAYER") {
						layer = new DxfLayer { LineType = "CONTINUOUS" };
						continue;
					}
					if (section == "BLOCKS" && value == "BLOCK") {
						block = new DxfBlock();
						continue;
					}
					if (section == "BLOCKS" && value == "ENDBLK") {
						Blocks.Add(block, block.Name);
						block = null;
						continue;
					}
					if (section != "ENTITIES" && block == null)
						continue;
					if (value == "SEQEND") {
						polyline = null;
						continue;
					}
					current = new DxfEntity { EntityType = value };
					if (value == "VERTEX" && polyline != null)
						polyline.Vertexes.Add(current);
					else
						(block != null ? block.Entities : Entities).Add(current);
					if (value == "POLYLINE")
						polyline = current;
					continue;
				}
				if (layer != null) {
					if (code == 2) {
						layer.Name = value;
						Layers.Add(layer, value);
					}
					else if (code == 62)
						layer.Color = short.Parse(value, CultureInfo.InvariantCulture);
					else if (code == 6)
						layer.LineType = value;
				}
				else if (current != null)
					current.SetGroup(code, Parse(code, value));
				else if (block != null) {
					if (code == 2)
						block.Name = value;
					else if (code == 10)
						block.X0 = double.Parse(value, CultureInfo.InvariantCulture);
					else if (code == 20)
						block.Y0 = double.Parse(value, CultureInfo.InvariantCulture);
				}
			}
			throw new FormatException(fileName + ": section " + section + " has no ENDSEC.");
		}

		private static object Parse(int code, string value) {
			if (DxfEntity.IsReal(code))
				return double.Parse(value, CultureInfo.InvariantCulture);
			if (DxfEntity.IsInteger(code))
				return code == 62 ? (object)short.Parse(value, CultureInfo.InvariantCulture) : int.Parse(value, CultureInfo.InvariantCulture);
			return UnicodeEscape.Replace(value, m => ((char)int.Parse(m.Groups[1].Value, NumberStyles.HexNumber)).ToString());
		}

		private void Expect(int expected, out string value) {
			int code;
			if (!Next(out code, out value) || code != expected)
				throw new FormatException(string.Format(CultureInfo.InvariantCulture, "{0}: group code {1} expected at line {2}.", fileName, expected, position - 1));
		}

		private bool Next(out int code, out string value) {
			code = 0;
			value = null;
			if (position + 1 >= lines.Length)
				return false;
			if (!int.TryParse(lines[position].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out code))
				throw new FormatException(string.Format(CultureInfo.InvariantCulture, "{0}: invalid group code at line {1}.", fileName, position + 1));
			value = lines[position + 1].Trim();
			position += 2;
			return true;
		}
	}
}
