/*
 * Builds a Word paragraph that holds a small clickable PDF icon. A bundled bitmap is stored as a
 * PNG image part of the main document, and an inline DrawingML picture refers to it while its
 * drawing properties carry an external hyperlink. CreateMyPng is the only public entry point. It
 * registers both package parts through the MainDocumentPart it receives and calls
 * GenerateImagePart1Content itself, so the returned paragraph only makes sense inside that same
 * document. The caller's id is built into both relationship ids and into the drawing id, so each
 * icon in a document needs its own id.
 */
using System;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Drawing;
using DocumentFormat.OpenXml.Drawing.Wordprocessing;
using DocumentFormat.OpenXml.Drawing.Pictures;
using Paragraph = DocumentFormat.OpenXml.Wordprocessing.Paragraph;
using ParagraphProperties = DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties;
using Run = DocumentFormat.OpenXml.Wordprocessing.Run;

namespace WordExport.CreateWordDocument
{
	public class PDFLink
	{

		//图片处理
		private void GenerateImagePart1Content(DocumentFormat.OpenXml.Packaging.MainDocumentPart mdp, int id)
		{
			System.Drawing.Bitmap image = WordExport.Properties.Resources.documentpdf1;
			DocumentFormat.OpenXml.Packaging.ImagePart imagePart1 = mdp.AddNewPart<DocumentFormat.OpenXml.Packaging.ImagePart>("image/png", "rIdPDF" + id.ToString());
			using (System.IO.MemoryStream msImage = new System.IO.MemoryStream())
			{
				image.Save(msImage, System.Drawing.Imaging.ImageFormat.Png);
				// Saving leaves the stream positioned at its end; rewinding lets FeedData read the
				// whole PNG rather than nothing.
				msImage.Position = 0;
				imagePart1.FeedData(msImage);
			};
		}

		/// <summary>
		/// Returns a paragraph whose single run is an inline picture 152400 EMU square, which at
		/// 914400 EMU per inch is one sixth of an inch (12 points). link must be an absolute URI,
		/// or the Uri constructor throws before any relationship or part is added.
		/// </summary>
		public Paragraph CreateMyPng(string txt, DocumentFormat.OpenXml.Packaging.MainDocumentPart mdp, int id, string imageFilename, string link)
		{
			DocumentFormat.OpenXml.Wordprocessing.Paragraph p1 = new Paragraph();

			ParagraphProperties paragraphProperties1 = new ParagraphProperties();

			ParagraphMarkRunProperties paragraphMarkRunProperties1 = new ParagraphMarkRunProperties();
			// Val is in half-points, so "18" sets 9 pt, and only on the paragraph mark; the run
			// that holds the drawing gets no run properties of its own.
			FontSize fontSize1 = new FontSize() { Val = "18" };
			FontSizeComplexScript fontSizeComplexScript1 = new FontSizeComplexScript() { Val = "18" };
			 
			paragraphMarkRunProperties1.Append(fontSize1);
			paragraphMarkRunProperties1.Append(fontSizeComplexScript1);

			paragraphProperties1.Append(paragraphMarkRunProperties1);

			Run r1 = new Run();

			DocumentFormat.OpenXml.Wordprocessing.Drawing drawing1 = new DocumentFormat.OpenXml.Wordprocessing.Drawing();

			DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline inline1 = new DocumentFormat.OpenXml.Drawing.Wordprocessing.Inline() { DistanceFromTop = (UInt32Value)0U, DistanceFromBottom = (UInt32Value)0U, DistanceFromLeft = (UInt32Value)0U, DistanceFromRight = (UInt32Value)0U };
			Extent extent1 = new Extent() { Cx = 152400L, Cy = 152400L };
			DocumentFormat.OpenXml.Drawing.Wordprocessing.EffectExtent effectExtent1 = new DocumentFormat.OpenXml.Drawing.Wordprocessing.EffectExtent() { LeftEdge = 0L, TopEdge = 0L, RightEdge = 0L, BottomEdge = 0L };
			// The docPr id follows the caller's id, so distinct ids give distinct drawing ids in one
			// document.
			DocProperties docProperties1 = new DocProperties() { Id = (UInt32Value)(uint)id, Name = "Png" + id.ToString(), Description = "PngDescription" };

			System.Uri dUri = new System.Uri(link, System.UriKind.Absolute);
			// The click action names relationship "rIdPDFH" plus id, and the next call registers
			// that same string as an external target, so the two must stay in step.
			HyperlinkOnClick hyperlinkOnClick = new HyperlinkOnClick() { Id = "rIdPDFH" + id.ToString() };
			docProperties1.Append(hyperlinkOnClick);
			mdp.AddHyperlinkRelationship(dUri, true, "rIdPDFH" + id.ToString());


			DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties nonVisualGraphicFrameDrawingProperties1 = new DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties();
			// NoChangeAspect makes Word keep the width and height in proportion when the icon is
			// resized.
			DocumentFormat.OpenXml.Drawing.GraphicFrameLocks graphicFrameLocks1 = new DocumentFormat.OpenXml.Drawing.GraphicFrameLocks() { NoChangeAspect = true };

			nonVisualGraphicFrameDrawingProperties1.Append(graphicFrameLocks1);
			// This namespace tells readers that the graphicData element holds a pic:pic picture.
			string uri = "http://schemas.openxmlformats.org/drawingml/2006/picture";
			// The image part is added here under "rIdPDF" plus id, the same id the Blip below
			// embeds.
			GenerateImagePart1Content(mdp, id);


			DocumentFormat.OpenXml.Drawing.Graphic graphic2 = new Graphic();

			DocumentFormat.OpenXml.Drawing.GraphicData graphicData1 = new GraphicData() { Uri = uri };
			DocumentFormat.OpenXml.Drawing.Pictures.Picture picture1 = new DocumentFormat.OpenXml.Drawing.Pictures.Picture();
			DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties nonVisualPictureProperties1 = new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties();
			DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties nonVisualDrawingProperties1 = new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties() { Id = (UInt32Value)0U, Name = imageFilename };

			DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties nonVisualPictureDrawingProperties1 = new DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties();

			nonVisualPictureProperties1.Append(nonVisualDrawingProperties1);
			nonVisualPictureProperties1.Append(nonVisualPictureDrawingProperties1);

			DocumentFormat.OpenXml.Drawing.Pictures.BlipFill blipFill1 = new DocumentFormat.OpenXml.Drawing.Pictures.BlipFill();

			DocumentFormat.OpenXml.Drawing.Blip blip1 = new Blip() { Embed = "rIdPDF" + id.ToString() };

			// A Stretch with an empty fill rectangle scales the image to fill the picture's whole
			// bounds.
			DocumentFormat.OpenXml.Drawing.Stretch stretch1 = new DocumentFormat.OpenXml.Drawing.Stretch();
			DocumentFormat.OpenXml.Drawing.FillRectangle fillRectangle1 = new DocumentFormat.OpenXml.Drawing.FillRectangle();

			stretch1.Append(fillRectangle1);

			blipFill1.Append(blip1);
			blipFill1.Append(stretch1);

			DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties shapeProperties1 = new DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties();

			DocumentFormat.OpenXml.Drawing.Transform2D transform2D1 = new DocumentFormat.OpenXml.Drawing.Transform2D();
			DocumentFormat.OpenXml.Drawing.Offset offset1 = new DocumentFormat.OpenXml.Drawing.Offset() { X = 0L, Y = 0L };
			// Kept equal to the inline Extent above, so the shape is drawn at the same size that
			// Word reserves for it in the line.
			DocumentFormat.OpenXml.Drawing.Extents extents1 = new DocumentFormat.OpenXml.Drawing.Extents() { Cx = 152400L, Cy = 152400L };

			transform2D1.Append(offset1);
			transform2D1.Append(extents1);

			DocumentFormat.OpenXml.Drawing.PresetGeometry presetGeometry1 = new DocumentFormat.OpenXml.Drawing.PresetGeometry() { Preset = DocumentFormat.OpenXml.Drawing.ShapeTypeValues.Rectangle };
			DocumentFormat.OpenXml.Drawing.AdjustValueList adjustValueList1 = new DocumentFormat.OpenXml.Drawing.AdjustValueList();

			presetGeometry1.Append(adjustValueList1);

			shapeProperties1.Append(transform2D1);
			shapeProperties1.Append(presetGeometry1);

			picture1.Append(nonVisualPictureProperties1);
			picture1.Append(blipFill1);
			picture1.Append(shapeProperties1);

			graphicData1.Append(picture1);

			graphic2.Append(graphicData1);

			// The children are appended in the order the schema sets for an inline: extent, effect
			// extent, docPr, frame properties, then the graphic.
			inline1.Append(extent1);
			inline1.Append(effectExtent1);
			inline1.Append(docProperties1);
			inline1.Append(nonVisualGraphicFrameDrawingProperties1);
			inline1.Append(graphic2);

			drawing1.Append(inline1);

			r1.Append(drawing1);

			// Paragraph properties must come before the run inside the paragraph.
			p1.Append(paragraphProperties1);
			p1.Append(r1);

			return p1;
		}
	}
}
