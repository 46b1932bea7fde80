/*
 * Builds Word picture content with the Open XML SDK. GenerateImagePart copies an image file's
 * bytes into a package part and reports the picture's size in EMUs, scaled so its longer side
 * equals a fixed bound. GenerateMainDocumentPart then wraps a picture that refers to that part in
 * a paragraph, and the width and height it takes are in the same units GenerateImagePart returns
 * by reference. With text, the picture floats beside the text, which is plain or highlighted
 * depending on a global option; without text, it sits inline. The picture finds its image only
 * through the relationship id built from picId.
 */
namespace WordExport.CreateWordDocument
{
    using DocumentFormat.OpenXml;
    using DocumentFormat.OpenXml.Drawing;
    using DocumentFormat.OpenXml.Drawing.Pictures;
    using DocumentFormat.OpenXml.Drawing.Wordprocessing;
    using DocumentFormat.OpenXml.Packaging;
    using DocumentFormat.OpenXml.Wordprocessing;
    using System;
    using System.Drawing;
    using System.IO;
    using System.Text.RegularExpressions;
    using Paragraph = DocumentFormat.OpenXml.Wordprocessing.Paragraph;
    using ParagraphProperties = DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties;
    using Run = DocumentFormat.OpenXml.Wordprocessing.Run;
    using Text = DocumentFormat.OpenXml.Wordprocessing.Text;
    using Drawing = DocumentFormat.OpenXml.Wordprocessing.Drawing;
    using Justification = DocumentFormat.OpenXml.Wordprocessing.Justification;
    using HorizontalAlignment = DocumentFormat.OpenXml.Drawing.Wordprocessing.HorizontalAlignment;
    using HorizontalPosition = DocumentFormat.OpenXml.Drawing.Wordprocessing.HorizontalPosition;
    using VerticalPosition = DocumentFormat.OpenXml.Drawing.Wordprocessing.VerticalPosition;
    using PositionOffset = DocumentFormat.OpenXml.Drawing.Wordprocessing.PositionOffset;
    using StartPoint = DocumentFormat.OpenXml.Drawing.Wordprocessing.StartPoint;
    using LineTo = DocumentFormat.OpenXml.Drawing.Wordprocessing.LineTo;
    using NonVisualGraphicFrameDrawingProperties = DocumentFormat.OpenXml.Drawing.Wordprocessing.NonVisualGraphicFrameDrawingProperties;
    using Picture = DocumentFormat.OpenXml.Drawing.Pictures.Picture;
    using NonVisualPictureProperties = DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureProperties;
    using NonVisualDrawingProperties = DocumentFormat.OpenXml.Drawing.Pictures.NonVisualDrawingProperties;
    using NonVisualPictureDrawingProperties = DocumentFormat.OpenXml.Drawing.Pictures.NonVisualPictureDrawingProperties;
    using BlipFill = DocumentFormat.OpenXml.Drawing.Pictures.BlipFill;
    using ShapeProperties = DocumentFormat.OpenXml.Drawing.Pictures.ShapeProperties;
    using Anchor = DocumentFormat.OpenXml.Drawing.Wordprocessing.Anchor;

    internal class Pictures
    {
        /// <summary>
        /// Returns a new paragraph whose picture refers to relationship id "rIdP" + picId, so picId
        /// 3 gives "rIdP3". The image part must be related under exactly that id for the picture to
        /// show. A null txt selects the inline layout; any other value, including an empty string,
        /// selects the anchored layout with text.
        /// </summary>
        public Paragraph GenerateMainDocumentPart(string imageFileName, long imageWidthEMU, long imageHeightEMU, int picId, string txt)
        {
            new Paragraphs();
            new Highlighting();
            // This namespace marks the GraphicData content as a DrawingML picture, so the Picture
            // element inside it is read as an image.
            string uri = "http://schemas.openxmlformats.org/drawingml/2006/picture";
            Paragraph paragraph = new Paragraph();
            if (txt != null)
            {
                // The Anchor aligns the picture to the right margin at offset 0 from the paragraph
                // top and sets it behind the text, with text allowed on its left. The side gaps of
                // 114300 EMU are an eighth of an inch. Extent and Transform2D both carry the
                // passed size, so changing one without the other makes the frame and the image
                // disagree.
                paragraph = new Paragraph(new OpenXmlElement[] { new ParagraphProperties(new OpenXmlElement[] { new Justification { Val = JustificationValues.Both }, new Run(new OpenXmlElement[] { new Drawing(new OpenXmlElement[] { new Anchor(new OpenXmlElement[] { new SimplePosition { X = (Int64Value) 0L, Y = (Int64Value) 0L }, new HorizontalPosition(new OpenXmlElement[] { new HorizontalAlignment("right") }) { RelativeFrom = HorizontalRelativePositionValues.Margin }, new VerticalPosition(new OpenXmlElement[] { new PositionOffset("0") }) { RelativeFrom = VerticalRelativePositionValues.Paragraph }, new Extent { Cx = imageWidthEMU, Cy = imageHeightEMU }, new EffectExtent { LeftEdge = (Int64Value) 0L, TopEdge = (Int64Value) 0L, RightEdge = (Int64Value) 0L, BottomEdge = (Int64Value) 0L }, new WrapTight(new OpenXmlElement[] { new WrapPolygon(new OpenXmlElement[] { new StartPoint { X = (Int64Value) 0L, Y = (Int64Value) 0L }, new LineTo { X = (Int64Value) 0L, Y = (Int64Value) 0x5460L }, new LineTo { X = 0x5460, Y = 0x5460 }, new LineTo { X = 0x5460, Y = (Int64Value) 0L } }) { Edited = false } }) { WrapText = WrapTextValues.Left }, new DocProperties { Id = 2U, Name = imageFileName, Description = imageFileName }, new NonVisualGraphicFrameDrawingProperties(new OpenXmlElement[] { new GraphicFrameLocks { NoChangeAspect = true } }), new Graphic(new OpenXmlElement[] { new GraphicData(new OpenXmlElement[] { new Picture(new OpenXmlElement[] { new NonVisualPictureProperties(new OpenXmlElement[] { new NonVisualDrawingProperties { Id = 0U, Name = imageFileName }, new NonVisualPictureDrawingProperties() }), new BlipFill(new OpenXmlElement[] { new Blip { Embed = "rIdP" + picId }, new Stretch(new OpenXmlElement[] { new FillRectangle() }) }), new ShapeProperties(new OpenXmlElement[] { new Transform2D(new OpenXmlElement[] { new Offset { X = (Int64Value) 0L, Y = (Int64Value) 0L }, new Extents { Cx = imageWidthEMU, Cy = imageHeightEMU } }), new PresetGeometry(new OpenXmlElement[] { new AdjustValueList() }) { Preset = ShapeTypeValues.Rectangle } }) }) }) { Uri = uri } }) }) { DistanceFromTop = 0U, DistanceFromBottom = 0U, DistanceFromLeft = 114300U, DistanceFromRight = 114300U, SimplePos = false, RelativeHeight = 251658240U, BehindDoc = true, Locked = false, LayoutInCell = true, AllowOverlap = false } }) }), this.ParaBoolHighlight(txt) }) });
            }
            else
            {
                // An inline picture uses the same Picture markup as above but has no position or
                // wrap data and zero gaps, so it flows like a character in its own paragraph.
                paragraph = new Paragraph(new OpenXmlElement[] { new Run(new OpenXmlElement[] { new Drawing(new OpenXmlElement[] { new Inline(new OpenXmlElement[] { new Extent { Cx = imageWidthEMU, Cy = imageHeightEMU }, new EffectExtent { LeftEdge = (Int64Value) 0L, TopEdge = (Int64Value) 0L, RightEdge = (Int64Value) 0L, BottomEdge = (Int64Value) 0L }, new DocProperties { Id = 2U, Name = imageFileName, Description = imageFileName + "Description" }, new NonVisualGraphicFrameDrawingProperties(new OpenXmlElement[] { new GraphicFrameLocks { NoChangeAspect = true } }), new Graphic(new OpenXmlElement[] { new GraphicData(new OpenXmlElement[] { new Picture(new OpenXmlElement[] { new NonVisualPictureProperties(new OpenXmlElement[] { new NonVisualDrawingProperties { Id = 0U, Name = imageFileName }, new NonVisualPictureDrawingProperties() }), new BlipFill(new OpenXmlElement[] { new Blip { Embed = "rIdP" + picId }, new Stretch(new OpenXmlElement[] { new FillRectangle() }) }), new ShapeProperties(new OpenXmlElement[] { new Transform2D(new OpenXmlElement[] { new Offset { X = (Int64Value) 0L, Y = (Int64Value) 0L }, new Extents { Cx = imageWidthEMU, Cy = imageHeightEMU } }), new PresetGeometry(new OpenXmlElement[] { new AdjustValueList() }) { Preset = ShapeTypeValues.Rectangle } }) }) }) { Uri = uri } }) }) { DistanceFromTop = 0U, DistanceFromBottom = 0U, DistanceFromLeft = 0U, DistanceFromRight = 0U } }) }) });
            }
            return paragraph;
        }

        /// <summary>
        /// Builds the paragraph that goes next to an anchored picture.
        /// </summary>
        private Paragraph ParaBoolHighlight(string txt)
        {
            Highlighting highlighting = new Highlighting();
            Regex.Split(txt, "\r\n");
            // With highlighting on, the whole paragraph comes from Highlighting.ParaHighlighting.
            // Otherwise the text goes unchanged into a single run.
            if (Options.Word.EnableHighlighting)
            {
                return highlighting.ParaHighlighting(txt);
            }
            Text text = new Text {
                Text = txt
            };
            return new Paragraph(new OpenXmlElement[] { new Run(new OpenXmlElement[] { text }) });
        }

        /// <summary>
        /// Also reads the image's pixel size and resolution to compute its EMU size. abstPic picks
        /// the bound for the longer side: 2500000 EMU when true, 8215301 EMU otherwise. The bytes
        /// are written to the part unchanged; only the reported size is scaled.
        /// </summary>
        public void GenerateImagePart(OpenXmlPart part, string imageFilePath, ref long imageWidthEMU, ref long imageHeightEMU, bool abstPic)
        {
            byte[] buffer;
            Bitmap image;
            using (FileStream stream = File.OpenRead(imageFilePath))
            {
                buffer = new byte[stream.Length];
                stream.Read(buffer, 0, buffer.Length);
                // Bitmap has to decode from the start of the stream, so the position is reset
                // after the Read has advanced it to the end.
                stream.Position = 0L;
                image = new Bitmap(stream);
            }
            // EMUs come from pixels divided by DPI, times 914400 EMU per inch. For example, 600
            // pixels at 96 DPI is 6.25 inches, or 5715000 EMU.
            imageWidthEMU = (long) ((image.Width / image.HorizontalResolution) * 914400.0f);
            imageHeightEMU = (long) ((image.Height / image.VerticalResolution) * 914400.0f);
            if (abstPic)
            {
                this.ImageResizing(ref imageHeightEMU, ref imageWidthEMU, 2500000L);
            }
            else
            {
                this.ImageResizing(ref imageHeightEMU, ref imageWidthEMU, 8215301L);
            }
            // Writes the original file bytes into the part's stream, so the stored image keeps its
            // format and full resolution.
            using (BinaryWriter writer = new BinaryWriter(part.GetStream()))
            {
                writer.Write(buffer);
                writer.Flush();
            }
        }

        /// <summary>
        /// Sets the longer side to newImgSize and scales the other side by the same factor, so the
        /// aspect ratio is kept. In each branch both sub-branches give the same value: other side ×
        /// newImgSize ÷ longer side. A square image takes the second branch.
        /// </summary>
        private void ImageResizing(ref long orgImgHeight, ref long orgImgWidth, long newImgSize)
        {
            double d = 0.0;
            // Example of a wide image: width 1000000 and height 500000 with a bound of 2500000
            // give d = 0.5. The height becomes 500000 + 1500000 × 0.5 = 1250000, and the width
            // becomes 2500000.
            if (orgImgWidth > orgImgHeight)
            {
                d = ((double) orgImgHeight) / ((double) orgImgWidth);
                if (orgImgWidth > newImgSize)
                {
                    orgImgHeight = (long) (orgImgHeight - ((orgImgWidth - newImgSize) * d));
                }
                else
                {
                    orgImgHeight = (long) (orgImgHeight + ((newImgSize - orgImgWidth) * d));
                }
                orgImgWidth = newImgSize;
            }
            else
            {
                // Example of a tall image: height 2000000 and width 1000000 with a bound of
                // 2500000 give d = 0.5. The width becomes 1000000 + 500000 × 0.5 = 1250000, and
                // the height becomes 2500000.
                d = ((double) orgImgWidth) / ((double) orgImgHeight);
                if (orgImgWidth > newImgSize)
                {
                    orgImgWidth = (long) (orgImgWidth - ((orgImgHeight - newImgSize) * d));
                }
                else
                {
                    orgImgWidth = (long) (orgImgWidth + ((newImgSize - orgImgHeight) * d));
                }
                orgImgHeight = newImgSize;
            }
        }
    }
}
