/*
 * Checks DXF export of plan elements by DxfGraficPainter. Elements are drawn, saved to a temporary
 * file and parsed again with the reader of DxfRaederForm, which is accessed through dynamic, so
 * entity types, positions, colours and block contents are checked by member name. Two further
 * tests cover an unparsable file reaching the painter's ErrorHandler and a save into a missing
 * folder returning false.
 */
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using QuareTix.Common.CAD;
using SlimDX;
using Xunit;

namespace QuareTix.Common.CAD.Tests {
	public class DxfExportTests {
		/// <summary>
		/// Returns a random name in the temp folder without creating the file; each test deletes
		/// the file in finally.
		/// </summary>
		private static string TempFile() {
			return Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".dxf");
		}

		/// <summary>
		/// The entities are read right after FileName is set, with no separate load call. The
		/// reader is also passed out so the caller can look up block definitions. Its collections
		/// are 1-based, as the Item(1) calls below show.
		/// </summary>
		private static dynamic ReadBack(string file, out dynamic reader) {
			var form = new DxfRaederForm();
			reader = form.DxfReader;
			form.DxfReader.FileName = file;
			return form.DxfReader.Entities;
		}

		[Fact]
		public void WiringPlanIsExportedAndItsEntitiesReadBack() {
			var block = new PlanBlock(new Vector2(100, 50)) { BlockName = "WR1" };
			block.PlanElements.Add(new PlanPolygon(new Vector2(0, 0), new[] { new Vector2(0, 0), new Vector2(10, 0), new Vector2(10, 5) }));
			var label = new PlanText(new Vector2(10, 20), new Vector2(8, 2)) { Text = "4 m²", TextAlign = PlanTextAlignTypes.AlignCenter };
			var line = new PlanPolygon(new Vector2(100, 50), new[] { new Vector2(2, 3), new Vector2(7, 3) }) { LineColor = Color.Red };
			var circle = new PlanCircle(new Vector2(10, 20), new Vector2(10, 10));
			var file = TempFile();
			try {
				var painter = new DxfGraficPainter();
				painter.DrawItems(new List<PlanElement> { label, block, line, circle });
				Assert.True(painter.SaveDxfFile(file));
				Assert.Contains("AC1009", File.ReadAllText(file));

				dynamic reader;
				dynamic entities = ReadBack(file, out reader);
				// Four drawn elements give four top-level entities: the block becomes one INSERT,
				// listed first even though the label was drawn first.
				Assert.Equal(4, (int)entities.Count());

				dynamic insert = entities.Item(1);
				Assert.Equal("INSERT", (string)insert.EntityType);
				Assert.Equal("WR1", (string)insert.BlockName);
				Assert.Equal(100.0, (double)insert.X0, 3);
				Assert.Equal(50.0, (double)insert.Y0, 3);
				// The WR1 definition holds the block's one polygon with its three points.
				dynamic definition = reader.Blocks.Item("WR1");
				Assert.Equal(1, (int)definition.Entities.Count());
				Assert.Equal(3, (int)definition.Entities.Item(1).Vertexes.Count());

				// Centred text: x0 moves to the centre, the superscript two becomes a plain 2.
				dynamic text = entities.Item(2);
				Assert.Equal("TEXT", (string)text.EntityType);
				Assert.Equal("4 m2", (string)text.Text);
				// x 14 equals 10 + 8/2, the middle of the 8-wide text box, and y 21 equals 20 +
				// 2/2.
				Assert.Equal(14.0, (double)text.X0, 3);
				Assert.Equal(21.0, (double)text.Y0, 3);
				Assert.Equal(1.5, (double)text.G40, 3);

				// Polygon points are shifted by the element's position; its colour maps to ACI red.
				dynamic polyline = entities.Item(3);
				Assert.Equal("POLYLINE", (string)polyline.EntityType);
				// The colour comes back as a short, hence the double cast.
				Assert.Equal(1, (int)(short)polyline.Color);
				Assert.Equal(2, (int)polyline.Vertexes.Count());
				// (100, 50) + (2, 3) = (102, 53), and (100, 50) + (7, 3) gives x 107.
				Assert.Equal(102.0, (double)polyline.Vertexes.Item(1).X0, 3);
				Assert.Equal(53.0, (double)polyline.Vertexes.Item(1).Y0, 3);
				Assert.Equal(107.0, (double)polyline.Vertexes.Item(2).X0, 3);

				dynamic round = entities.Item(4);
				Assert.Equal("CIRCLE", (string)round.EntityType);
				// The circle at (10, 20) with size (10, 10) has its centre at 10 + 10/2 = 15 and
				// 20 + 10/2 = 25, and G40 holds the radius 10/2 = 5.
				Assert.Equal(15.0, (double)round.X0, 3);
				Assert.Equal(25.0, (double)round.Y0, 3);
				Assert.Equal(5.0, (double)round.G40, 3);
			}
			finally {
				File.Delete(file);
			}
		}

		[Fact]
		public void UnreadableDxfFileReachesTheErrorHandler() {
			var file = TempFile();
			// After the ENTITIES header comes a line that is not a numeric group code, so the
			// parser cannot read on.
			File.WriteAllText(file, "  0\r\nSECTION\r\n  2\r\nENTITIES\r\nnot a group code\r\nLINE\r\n");
			try {
				var painter = new DxfGraficPainter();
				DxfGenerationErrorArg reported = null;
				// The handler only records the argument; the assertions follow OpenFile directly,
				// so the report must arrive during that call.
				painter.ErrorHandler = (sender, arg) => reported = arg;
				painter.OpenFile(file);
				Assert.NotNull(reported);
				Assert.True(reported.errorCode > 0);
				Assert.Contains("group code", reported.errorString);
			}
			finally {
				File.Delete(file);
			}
		}

		[Fact]
		public void ExportToAnUnwritablePathReportsFailure() {
			var painter = new DxfGraficPainter();
			painter.DrawItems(new List<PlanElement> { new PlanCircle(new Vector2(0, 0), new Vector2(2, 2)) });
			// The random folder does not exist, so the file cannot be written, and SaveDxfFile
			// must return false instead of throwing.
			Assert.False(painter.SaveDxfFile(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "missing", "plan.dxf")));
		}
	}
}
