using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Linq;

using AxDXFREADER2lib;

using SlimDX;

using VBA;

namespace QuareTix.Common.CAD {
	public class DxfGraficPainter	{
		private DxfRaederForm	dxfRaederForm;
		private AxDXFReader		dxfReader;
		private DxfGenerationErrortHandler errorHandler;


		#region Construction
		/// <summary>
		/// Constructor
		/// </summary>
		public DxfGraficPainter()	{
			dxfRaederForm	= new DxfRaederForm();
			dxfReader		= dxfRaederForm.DxfReader;
			InitializeDxfReader();
		}
		#endregion

		#region Properties
		/// <summary>
		/// Instance of dxfReader Error handler
		/// </summary>
		public DxfGenerationErrortHandler ErrorHandler {
			get { return errorHandler; }
			set { errorHandler = value; }
		}
		#endregion



		#region Public area
		/// <summary>
		/// Method to add new layer to dxf file
		/// </summary>
		/// <param name="layer"></param>
		public void CreateLayer(PlanLayer layer) {
			dxfReader.AddLayer(layer.Name);
			dxfReader.CurrentLayer = layer.Name;
		}

		/// <summary>
		/// Method to add items colelction to dxf file
		/// </summary>
		/// <param name="elements"></param>
		public void DrawItems(List<PlanElement> elements) {
			// add blocks to draw list
			var blocks = from e in elements.OfType<PlanBlock>() select e;
			// Blocks are defined and inserted before other elements so each INSERT finds its block
			// definition already present.
			foreach(PlanBlock block in blocks) {
				// define block
				DefineBlock(block);
				// draw block
				DrawBlock(block.BlockName, block.OrtsVector, 0);
			}

			// add items to draw list
			var otherElements = from e in elements where !(e is PlanBlock) select e;
			int? indexOfEntity;
			dynamic entity;
			// An element of none of the three types still gets an empty entity added by AddEntity.
			foreach(var element in otherElements) {
				// create entity
				dxfReader.AddEntity(element.Layer.Name, dxfReader.GetACIColor(ColorTranslator.ToOle(element.LineColor)));

				// The newest entity is fetched by its count, so this relies on Entities being
				// 1-based and AddEntity appending at the end; anything added between the two calls
				// would shift the index.
				indexOfEntity	= dxfReader.Entities.Count();
				entity			= dxfReader.Entities.Item(indexOfEntity);

				if(element is PlanText)
					DrawText(element as PlanText, entity);

				if(element is PlanPolygon)
					DrawPolygon(element as PlanPolygon, entity, (int)indexOfEntity, string.Empty);

				if(element is PlanCircle)
					DrawCircle(element as PlanCircle, entity);
			}
		}

		/// <summary>
		/// Method to load planElements collection from xml file
		/// </summary>
		/// <param name="xmlfileName">xml file name</param>
		/// <returns></returns>
		public List<PlanElement> LoadFromXml(string xmlfileName) {
			List<PlanElement>		planElements	= new List<PlanElement>();
			XElement				xe = XElement.Load(xmlfileName);
			DataContractSerializer	ser = new DataContractSerializer(planElements.GetType());

			using(XmlReader			xr = XmlReader.Create(xmlfileName)) {
				planElements = ser.ReadObject(xr) as List<PlanElement>;
			}

			return planElements;
		}

		/// <summary>
		/// Method to save dxf file
		/// </summary>
		/// <param name="fileName">file name</param>
		/// <returns></returns>
		public bool SaveDxfFile(string fileName) {
			try {
				// rewrite file
				if(File.Exists(fileName)) {
					File.Delete(fileName);
				}

				dxfReader.WriteDXF(fileName, false, 12, 12);
			}
			catch(Exception) {
				return false;
			}
			return true;
		}

		/// <summary>
		/// Method to show debug form
		/// </summary>
		public void ShowDebugFrom() {
			// After the dialog closes the drawing is cleared, so showing the preview discards
			// everything drawn so far.
			dxfReader.Regen();
			dxfReader.ZoomIn();
			dxfRaederForm.ShowDialog();
			dxfReader.NewDrawing();
		}

		/// <summary>
		/// Method to open dxf file
		/// </summary>
		/// <param name="fileName">filename</param>
		public void OpenFile(string fileName) {
			// Clears the current drawing before loading, so the opened file is not mixed with
			// earlier entities.
			dxfReader.NewDrawing();
			dxfReader.FileName = fileName;
			dxfReader.Regen();
		}

		/// <summary>
		/// Error handler
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void DXFReader_Error(object sender, __DXFReader_ErrorEvent e){
			// Only positive error codes are forwarded, and only when a handler is set; others are
			// ignored silently.
			if(e.errorCode > 0 && errorHandler != null)
				errorHandler(this, new DxfGenerationErrorArg { errorCode = e.errorCode, errorString = e.errorString});
		}
		#endregion

		#region Private area
		/// <summary>
		/// Method to define block
		/// </summary>
		/// <param name="block"></param>
		private void DefineBlock(PlanBlock block) {
			string	blockName	= block.BlockName;
			dxfReader.AddBlock(blockName);
			
			// Block origin is pinned to 0,0 so element coordinates inside the block stay relative;
			// DrawBlock places the instance through its own X0/Y0.
			dynamic	blockEntity	= dxfReader.Blocks.Item(blockName);
			blockEntity.X0		= 0;
			blockEntity.Y0		= 0;

			foreach(var element in block.PlanElements) {
				// create entity
				dxfReader.AddBlockEntity(blockName);

				// Same count-as-index lookup as for top-level entities, but against the block's
				// own entity list.
				dynamic indexOfEntity = blockEntity.Entities.Count();
				dynamic entity = blockEntity.Entities.Item(indexOfEntity);
				entity.Color = dxfReader.GetACIColor(ColorTranslator.ToOle(element.LineColor));

				if(element is PlanPolygon)
					DrawPolygon(element as PlanPolygon, entity, indexOfEntity, block.BlockName);

				if(element is PlanText)
					DrawText(element as PlanText, entity);

				if(element is PlanCircle)
					DrawCircle(element as PlanCircle, entity);
			}
		}

		/// <summary>
		/// Method to draw block 
		/// </summary>
		/// <param name="blockName">name of block</param>
		/// <param name="start">start coordinates ot inserted block</param>
		/// <param name="rotation">rotation angle</param>
		private void DrawBlock(string blockName, Vector2 start, double rotation) {
			// Block inserts are always added to the "Blocks" layer in black, whatever the colours
			// inside the block.
			int colorOle = ColorTranslator.ToOle(Color.Black);
			dxfReader.AddEntity("Blocks", dxfReader.GetACIColor(colorOle));

			int	indexOfEntity	= dxfReader.Entities.Count();
			dynamic entity		= dxfReader.Entities.Item(indexOfEntity);

			entity.EntityType	= "INSERT";
			LayerList layerList = new LayerList();
			entity.LayerName	= layerList[0].Name;
			entity.BlockName	= blockName;
			entity.X0			= start.X;
			entity.Y0			= start.Y;
			// Scale factors of 1 keep the block at its defined size.
			entity.G41			= 1f;
			entity.G42			= 1f;
			entity.G43			= 1f;
			entity.G50			= rotation;
		}

		/// <summary>
		/// Method to draw circle
		/// </summary>
		/// <param name="planCircle"></param>
		/// <param name="entity"></param>
		private void DrawCircle(PlanCircle planCircle, dynamic entity) {
			entity.EntityType				= "CIRCLE";
			// The stored position is offset by the radius on both axes, so OrtsVector acts as the
			// lower-left corner of the bounding square and X0/Y0 become the centre. Example:
			// OrtsVector (10, 20) with radius 5 gives centre (15, 25).
			entity.X0						= planCircle.OrtsVector.X + planCircle.Radius;
			entity.Y0						= planCircle.OrtsVector.Y + planCircle.Radius;
			entity.G40						= planCircle.Radius;
		}

		/// <summary>
		/// Method to draw polygon
		/// </summary>
		/// <param name="polygon"></param>
		/// <param name="entity"></param>
		private void DrawPolygon(PlanPolygon polygon, dynamic entity, int indexOfEntity, string blockName) {
			entity.EntityType	= "Polyline";

			foreach(Vector2 coordinates in polygon.Polygon) {
				// add point to the entity
				if(blockName.Equals(string.Empty)) {
					dxfReader.AddVertex(indexOfEntity);
				} else {
					dxfReader.AddVertex(indexOfEntity, blockName);
				}

				// Each new vertex is taken as the last one in Vertexes, so points keep the order
				// of polygon.Polygon.
				var	countOfVertices			= entity.Vertexes.Count();
				var vertix					= entity.Vertexes.Item(countOfVertices);
				// Polygon points are relative and shifted by OrtsVector. Example: point (2, 3)
				// with OrtsVector (100, 50) gives vertex (102, 53).
				vertix.X0					= coordinates.X + polygon.OrtsVector.X;
				vertix.Y0					= coordinates.Y + polygon.OrtsVector.Y;
			}
		}

		/// <summary>
		/// Method to draw text
		/// </summary>
		/// <param name="text"></param>
		/// <param name="entity"></param>
		private void DrawText(PlanText text, dynamic entity) {
			entity.EntityType				= "TEXT";
			// The entity type is already set, so a null text still leaves a TEXT entity in the
			// drawing, only without content or position.
			if(text.Text == null)
				return;
			// The superscript two is replaced by a plain digit, so "m²" is written as "m2".
			entity.Text						= text.Text.Replace('²', '2');
			entity.x0						= text.OrtsVector.X;
			entity.Y0						= text.Center.Y;
			entity.x1						= text.OrtsVector.X + text.Dimension.X;
			entity.y1						= text.Center.Y;
			entity.G40						= TextHeigtFromPlanFontType(text.PlanFontType);

			if(text.TextAlign == PlanTextAlignTypes.LeftAlign) {
				entity.G72					= 0;
				entity.G73					= 0;
			}

			// For centred text x0 moves to the centre and x1/x2 are reset to zero; left-aligned
			// text keeps the span from OrtsVector to OrtsVector plus Dimension.X.
			if(text.TextAlign == PlanTextAlignTypes.CenterAlign) {
				entity.x0					= text.Center.X;
				entity.x1					= 0;
				entity.x2					= 0;
				entity.G72					= 0;
				entity.G73					= 0;
			}
		}
		

		/// <summary>
		/// Method to initialize dxfReader
		/// </summary>
		private void InitializeDxfReader() {
			dxfReader.Error					+= new __DXFReader_ErrorEventHandler(DXFReader_Error);
			dxfReader.ACADVersion			= "AC1009";
			// Colour 256 is the DXF BYLAYER value, so new entities take their layer's colour
			// unless set otherwise.
			dxfReader.CurrentColor			= 256;
			dxfReader.BaseX					= 0;
			dxfReader.BaseY					= 0;
			dxfReader.MinX					= 0;
			dxfReader.MinY					= 0;
			dxfReader.MaxX					= 500;
			dxfReader.MaxY					= 300;
			dxfReader.Width		= 523;
			dxfReader.Height	= 429;
			dxfReader.ScaleX				= 1;
			dxfReader.ScaleY				= 1;
			dxfReader.ViewPortMinX			= 0;
			dxfReader.ViewPortMinY			= 0;
			dxfReader.ViewPortMaxX			= 500;
			dxfReader.ViewPortMaxY			= 300;
			dxfReader.ZoomInOutPercent		= 0;
			// Starts from an empty drawing, so a new painter never holds entities from an earlier
			// use of the control.
			dxfReader.NewDrawing();
			dxfReader.Clear();
		}

		/// <summary>
		/// Helper method for converting PlanFontTypes to Text Heigh in autocad
		/// </summary>
		/// <param name="planFontType"></param>
		/// <returns></returns>
		private float TextHeigtFromPlanFontType(PlanFontTypes planFontType) {
			switch(planFontType) {
				case PlanFontTypes.ExtraSmall:
					return 0.5f;
				case PlanFontTypes.Small:
					return 1.0f;
				case PlanFontTypes.Middle:
					return 1.5f;
				case PlanFontTypes.Big:
					return 2.0f;
				case PlanFontTypes.ExtraBig:
					return 2.5f;
				default:
					// Unknown font types fall back to the Middle height of 1.5.
					return 1.5f;
			}
		}
		#endregion
	}
}
