' Builds SpreadsheetML content with the Open XML SDK. GenerateStyle assembles a complete
' Stylesheet of fonts, fills, borders and cell formats; the position of each entry is the style
' index that cells refer to. InsertImages embeds a System.Drawing image as a JPEG picture anchored
' between two cell markers on a worksheet. The two classes share no state. GenerateCellFormats
' returns a detached Stylesheet that the caller must attach to the workbook's styles part, while
' InsertImage creates the worksheet's drawings part on first use and appends to it afterwards, so
' repeated calls on one worksheet collect their pictures in one drawing.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Public Class GenerateStyle
    'Generates cell styles in Excel
    Public Function GenerateCellFormats() As Stylesheet
        ' Every collection here is indexed by position. FontId 1 means the second Font appended,
        ' and a cell's StyleIndex 2 means the third CellFormat, so changing the append order
        ' silently changes how existing cells look.
        Dim SS As Stylesheet = New Stylesheet

        'Set Fonts
        Dim FTS As New Fonts()

        ' Font 0, plain Calibri 11, is the default font that the Normal style and the default cell
        ' format point to.
        Dim FST As Font = New Font()
        Dim FTNST As FontName = New FontName()
        FTNST.Val = StringValue.FromString("Calibri")
        Dim FTSZST As FontSize = New FontSize()
        FTSZST.Val = DoubleValue.FromDouble(11)
        FST.FontName = FTNST
        FST.FontSize = FTSZST
        FTS.Append(FST)
        ' Count is reset after each append so the attribute always equals the number of Font
        ' children.
        FTS.Count = FTS.ChildElements.Count

        'Font 1 - Calibri 11 Bold
        FST = New Font()
        FTNST = New FontName()
        FTNST.Val = StringValue.FromString("Calibri")
        FTSZST = New FontSize()
        FTSZST.Val = DoubleValue.FromDouble(11)
        FST.Bold = New Bold()
        FST.FontName = FTNST
        FST.FontSize = FTSZST
        FTS.Append(FST)
        FTS.Count = FTS.ChildElements.Count

        'Set Fills
        Dim FLS As New Fills()
        ' Fill 0 (None) and fill 1 (Gray125) are the two reserved default fills that spreadsheet
        ' applications expect at these indices, so any custom fill must be appended after them.
        Dim FL As Fill = New Fill()
        Dim PF As PatternFill = New PatternFill()
        PF.PatternType = PatternValues.None
        FL.PatternFill = PF
        FLS.Append(FL)

        FL = New Fill()
        PF = New PatternFill()
        PF.PatternType = PatternValues.Gray125
        FL.PatternFill = PF
        FLS.Append(FL)

        'Set Borders
        Dim BDs As New Borders()
        ' A single border whose sides are all empty becomes border 0, meaning no lines, which
        ' every CellFormat below uses.
        Dim BD As Border = New Border()
        Dim LB As LeftBorder = New LeftBorder()
        Dim RB As RightBorder = New RightBorder()
        Dim TB As TopBorder = New TopBorder()
        Dim BB As BottomBorder = New BottomBorder()
        Dim DB As DiagonalBorder = New DiagonalBorder()
        BD.LeftBorder = LB
        BD.RightBorder = RB
        BD.TopBorder = TB
        BD.BottomBorder = BB
        BD.DiagonalBorder = DB
        BDs.Append(BD)
        BDs.Count = BDs.ChildElements.Count

        'Set Cell Style formats
        Dim CSxfs As New CellStyleFormats()
        ' This is the only cell style format (cellStyleXfs index 0). FormatId 0 in each CellFormat
        ' and the Normal CellStyle both refer to it.
        Dim CS As CellFormat = New CellFormat()
        CS.NumberFormatId = 0
        CS.FontId = 0
        CS.FillId = 0
        CS.BorderId = 0
        CSxfs.Append(CS)
        CSxfs.Count = CSxfs.ChildElements.Count

        'Set cell formats for excel sheet
        Dim NFId As UInt32 = 164
        ' Number format ids 0 to 163 are built in, so custom ones start above that. NFId is
        ' incremented before use, so the single custom format gets 165.
        Dim NFs As New NumberingFormats()
        Dim CFs As New CellFormats()

        'Default font
        CS = New CellFormat()
        ' cellXfs index 0 is the default format used by any cell without a StyleIndex.
        CS.NumberFormatId = 0
        CS.FontId = 0
        CS.FillId = 0
        CS.BorderId = 0
        CS.FormatId = 0
        CFs.Append(CS)

        'Text (general format) font 0
        Dim NumberingFormat0 As NumberingFormat = New NumberingFormat()
        NFId += 1
        NumberingFormat0.NumberFormatId = NFId
        NumberingFormat0.FormatCode = StringValue.FromString("General")
        NFs.Append(NumberingFormat0)

        ' cellXfs index 1 uses custom format 165 ("General") with font 0 and wraps text.
        CS = New CellFormat()
        CS.NumberFormatId = NumberingFormat0.NumberFormatId
        CS.FontId = 0
        CS.FillId = 0
        CS.BorderId = 0
        CS.FormatId = 0
        CS.ApplyNumberFormat = True
        ' The Alignment is a child element rather than an attribute. WrapText makes long text
        ' break onto new lines within the column width.
        Dim AL0 As Alignment = New Alignment()
        AL0.WrapText = True
        CS.Append(AL0)
        CFs.Append(CS)

        'Bold
        CS = New CellFormat()
        ' cellXfs index 2 differs from index 1 only by FontId 1 (bold) and by having no Alignment,
        ' so its text does not wrap.
        CS.NumberFormatId = NumberingFormat0.NumberFormatId
        CS.FontId = 1
        CS.FillId = 0
        CS.BorderId = 0
        CS.FormatId = 0
        CS.ApplyNumberFormat = True
        CFs.Append(CS)

        'Valuta
        CS = New CellFormat()
        ' cellXfs index 3 has the same number format, font, fill and border as index 1 but no
        ' Alignment child, so it differs only by not wrapping.
        CS.NumberFormatId = NumberingFormat0.NumberFormatId
        CS.FontId = 0
        CS.FillId = 0
        CS.BorderId = 0
        CS.FormatId = 0
        CS.ApplyNumberFormat = True
        CFs.Append(CS)

        'Set number formats from styleSheet
        NFs.Count = NFs.ChildElements.Count
        ' The Stylesheet schema fixes the child order: numFmts, fonts, fills, borders,
        ' cellStyleXfs, cellXfs, cellStyles. The appends below follow that order.
        SS.Append(NFs)

        '2 default font types
        SS.Append(FTS)

        'Fills
        FLS.Count = FLS.ChildElements.Count
        SS.Append(FLS)
        SS.Append(BDs)
        SS.Append(CSxfs)

        CFs.Count = CFs.ChildElements.Count
        SS.Append(CFs)

        'Set CellStyles
        Dim CSs As CellStyles = New CellStyles()

        ' Normal is built-in style 0 and points at cellStyleXfs entry 0.
        Dim CS1 As CellStyle = New CellStyle()
        CS1.Name = StringValue.FromString("Normal")
        CS1.FormatId = 0
        CS1.BuiltinId = 0
        CSs.Append(CS1)

        CSs.Count = CSs.ChildElements.Count
        SS.Append(CSs)
        Return SS
    End Function

   
End Class

    ''' <summary>
    ''' Adds pictures to an existing worksheet's drawings part.
    ''' </summary>
    Public Class InsertImages
        ''' <summary>
        ''' ws must already belong to a WorksheetPart. idxRow and idxCol are zero-based anchor
        ''' cells. sizeLeft and sizeRight are EMU offsets for the start and end markers. When isLink
        ''' is True, link must be an absolute URI, or New Uri throws.
        ''' </summary>
        Public Sub InsertImage(ByVal ws As DocumentFormat.OpenXml.Spreadsheet.Worksheet, ByVal img As System.Drawing.Image, ByVal idxRow As Integer, ByVal idxCol As Integer, ByVal sizeLeft As Integer, ByVal sizeRight As Integer,
                               Optional ByVal id As Integer = 0, Optional ByVal isLink As Boolean = False, Optional ByVal link As String = "")
            Try
                Dim DP As DrawingsPart
                Dim IP As ImagePart
                Dim WsDrawing As DocumentFormat.OpenXml.Drawing.Spreadsheet.WorksheetDrawing

                Dim WSPart As WorksheetPart = ws.WorksheetPart
                ' The first image on a sheet creates the drawings part and a fresh
                ' WorksheetDrawing. Later images reuse the part and its existing drawing so
                ' earlier anchors are kept.
                If WSPart.DrawingsPart Is Nothing Then
                    DP = WSPart.AddNewPart(Of DocumentFormat.OpenXml.Packaging.DrawingsPart)()
                    ' For a new drawings part, the image's relationship id is set to the id the
                    ' worksheet uses for the drawings part.
                    IP = DP.AddImagePart(ImagePartType.Jpeg, WSPart.GetIdOfPart(DP))
                    WsDrawing = New DocumentFormat.OpenXml.Drawing.Spreadsheet.WorksheetDrawing()
                Else
                    DP = WSPart.DrawingsPart
                    IP = DP.AddImagePart(ImagePartType.Jpeg)
                    DP.CreateRelationshipToPart(IP)
                    WsDrawing = DP.WorksheetDrawing
                End If

                ' The image is re-encoded as JPEG to match the ImagePartType. Position is reset to
                ' 0 because Save leaves the stream at its end, and FeedData would otherwise copy
                ' nothing.
                Using MemoryS As System.IO.MemoryStream = New System.IO.MemoryStream()
                    img.Save(MemoryS, System.Drawing.Imaging.ImageFormat.Jpeg)
                    MemoryS.Position = 0
                    IP.FeedData(MemoryS)
                End Using

                Dim imgPartCnt As Integer = DP.ImageParts.Count()

                ' Only the first image appends the Drawing reference to the worksheet. A second
                ' reference would point at the same part again, so for example the third image
                ' (count 3) skips this.
                If imgPartCnt = 1 Then
                    Dim sheetDrawing As New DocumentFormat.OpenXml.Spreadsheet.Drawing()
                    sheetDrawing.Id = WSPart.GetIdOfPart(DP)
                    ws.Append(sheetDrawing)
                End If

                'Einde opslag
                Dim NvDp As DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualDrawingProperties = New DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualDrawingProperties
                ' Names are numbered by how many image parts exist, so the third picture on a
                ' sheet is named "PatentArt3".
                NvDp.Id = 1025UI
                NvDp.Name = "PatentArt" & imgPartCnt.ToString
                NvDp.Description = ""

                ' The HyperlinkOnClick id and the relationship id are the same string, which is
                ' how the click target resolves. Two linked images in one drawing need different
                ' id values, or their ids collide.
                If isLink = True Then
                    Dim HyperLinkOn As New DocumentFormat.OpenXml.Drawing.HyperlinkOnClick()
                    HyperLinkOn.Id = "r3Id" & id.ToString
                    NvDp.Append(HyperLinkOn)
                    'Opvragen van id
                    DP.AddHyperlinkRelationship(New Uri(link, UriKind.Absolute), True, "r3Id" & id.ToString)
                End If

                ' NoChangeAspect keeps the width-to-height ratio fixed when a user resizes the
                ' picture.
                Dim Picturelocks As DocumentFormat.OpenXml.Drawing.PictureLocks = New DocumentFormat.OpenXml.Drawing.PictureLocks
                Picturelocks.NoChangeAspect = True
                Picturelocks.NoChangeArrowheads = True
                Dim NvPicPro As DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureDrawingProperties = New DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureDrawingProperties()
                NvPicPro.PictureLocks = Picturelocks

                Dim NvPrPi As DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureProperties = New DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureProperties()
                NvPrPi.NonVisualDrawingProperties = NvDp
                NvPrPi.NonVisualPictureDrawingProperties = NvPicPro

                Dim Stretch As DocumentFormat.OpenXml.Drawing.Stretch = New DocumentFormat.OpenXml.Drawing.Stretch()
                Stretch.FillRectangle = New DocumentFormat.OpenXml.Drawing.FillRectangle()

                Dim blipFill As DocumentFormat.OpenXml.Drawing.Spreadsheet.BlipFill = New DocumentFormat.OpenXml.Drawing.Spreadsheet.BlipFill()
                Dim blip As DocumentFormat.OpenXml.Drawing.Blip = New DocumentFormat.OpenXml.Drawing.Blip()
                ' Embed holds the drawing part's relationship id for the image part, which ties
                ' this picture to the JPEG bytes fed above.
                blip.Embed = DP.GetIdOfPart(IP)
                blip.CompressionState = DocumentFormat.OpenXml.Drawing.BlipCompressionValues.Print
                blipFill.Blip = blip

                blipFill.SourceRectangle = New DocumentFormat.OpenXml.Drawing.SourceRectangle()
                blipFill.Append(Stretch)

                Dim TransForm2D As DocumentFormat.OpenXml.Drawing.Transform2D = New DocumentFormat.OpenXml.Drawing.Transform2D()
                Dim Offset As DocumentFormat.OpenXml.Drawing.Offset = New DocumentFormat.OpenXml.Drawing.Offset()
                Offset.X = 0
                Offset.Y = 0
                Dim Extends As DocumentFormat.OpenXml.Drawing.Extents = New DocumentFormat.OpenXml.Drawing.Extents()
                ' Extents are in EMU (914,400 per inch), so 1,000,000 is about 1.09 inch square.
                ' The two-cell anchor markers below set where the picture is drawn.
                Extends.Cx = 1000000
                Extends.Cy = 1000000
                TransForm2D.Extents = Extends

                Dim SpPcRectange As DocumentFormat.OpenXml.Drawing.Spreadsheet.ShapeProperties = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ShapeProperties()
                SpPcRectange.BlackWhiteMode = DocumentFormat.OpenXml.Drawing.BlackWhiteModeValues.Auto

                SpPcRectange.Transform2D = TransForm2D

                Dim PresentationGeom As DocumentFormat.OpenXml.Drawing.PresetGeometry = New DocumentFormat.OpenXml.Drawing.PresetGeometry()
                PresentationGeom.Preset = DocumentFormat.OpenXml.Drawing.ShapeTypeValues.Rectangle
                PresentationGeom.AdjustValueList = New DocumentFormat.OpenXml.Drawing.AdjustValueList()

                SpPcRectange.Append(PresentationGeom)
                SpPcRectange.Append(New DocumentFormat.OpenXml.Drawing.NoFill())

                Dim Image As DocumentFormat.OpenXml.Drawing.Spreadsheet.Picture = New DocumentFormat.OpenXml.Drawing.Spreadsheet.Picture()
                Image.NonVisualPictureProperties = NvPrPi
                Image.BlipFill = blipFill
                Image.ShapeProperties = SpPcRectange

                ' A two-cell anchor ties the picture's corners to cells, so it moves and resizes
                ' with rows and columns.
                Dim TwoCellAnchor As DocumentFormat.OpenXml.Drawing.Spreadsheet.TwoCellAnchor = New DocumentFormat.OpenXml.Drawing.Spreadsheet.TwoCellAnchor()
                Dim FromMark As DocumentFormat.OpenXml.Drawing.Spreadsheet.FromMarker = New DocumentFormat.OpenXml.Drawing.Spreadsheet.FromMarker
                Dim ColId As DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnId = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnId()
                ' Marker values are text. Column and row are zero-based indices, and offsets are
                ' EMU from that cell's top-left corner, here both taken from sizeLeft.
                ColId.Text = idxCol.ToString
                Dim ColOffset As DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnOffset = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnOffset()
                ColOffset.Text = sizeLeft.ToString
                Dim RowId As DocumentFormat.OpenXml.Drawing.Spreadsheet.RowId = New DocumentFormat.OpenXml.Drawing.Spreadsheet.RowId()
                RowId.Text = idxRow.ToString
                Dim RowOffset As DocumentFormat.OpenXml.Drawing.Spreadsheet.RowOffset = New DocumentFormat.OpenXml.Drawing.Spreadsheet.RowOffset()
                RowOffset.Text = sizeLeft.ToString
                FromMark.Append(ColId)
                FromMark.Append(ColOffset)
                FromMark.Append(RowId)
                FromMark.Append(RowOffset)

                ' The end marker uses the same cell as the start marker with sizeRight as both
                ' offsets. For example, idxCol 2, idxRow 4, sizeLeft 0 and sizeRight 900000 give a
                ' box from the corner of that cell to 900000 EMU right and down from it.
                Dim ToMark As DocumentFormat.OpenXml.Drawing.Spreadsheet.ToMarker = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ToMarker()
                Dim C_Id As DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnId = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnId()
                C_Id.Text = idxCol
                Dim C_Offset As DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnOffset = New DocumentFormat.OpenXml.Drawing.Spreadsheet.ColumnOffset()
                C_Offset.Text = sizeRight.ToString
                Dim R_Id As DocumentFormat.OpenXml.Drawing.Spreadsheet.RowId = New DocumentFormat.OpenXml.Drawing.Spreadsheet.RowId()
                R_Id.Text = idxRow.ToString
                Dim R_Offset As DocumentFormat.OpenXml.Drawing.Spreadsheet.RowOffset = New DocumentFormat.OpenXml.Drawing.Spreadsheet.RowOffset()
                R_Offset.Text = sizeRight.ToString
                ToMark.Append(C_Id)
                ToMark.Append(C_Offset)
                ToMark.Append(R_Id)
                ToMark.Append(R_Offset)

                TwoCellAnchor.FromMarker = FromMark
                TwoCellAnchor.ToMarker = ToMark
                TwoCellAnchor.Append(Image)
                ' An empty ClientData element closes every anchor.
                TwoCellAnchor.Append(New DocumentFormat.OpenXml.Drawing.Spreadsheet.ClientData())

                WsDrawing.Append(TwoCellAnchor)
                ' Save serializes the whole drawing DOM into the part. This step is also what
                ' attaches a newly created WorksheetDrawing, which is otherwise never assigned to
                ' the part.
                WsDrawing.Save(DP)
            Catch ex As Exception
                ' The error is reported and then thrown again, so callers still see the failure.
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
                Throw ex
            End Try
        End Sub
    End Class
