' Element types beyond plain text. RTFSource passes prepared RTF through unchanged, Table writes
' one row definition followed by rows of cells, and Image embeds a bitmap as a hex-encoded Windows
' metafile. Table keeps its Colors set in step with its cells through an event chain. The cell
' collection, the row and the row collection each re-raise cell events upward until Table rebuilds
' Colors, so Document can pull cell colours into the colour table. Collections key their members
' from 1 to Count in insertion order, and copy their own Parent onto each member, which the owning
' constructor sets first.
Imports System.Drawing, System.Text
Imports System.Runtime.InteropServices

Namespace Data
Partial Public Class RTF

    Public Class RTFSource 
    Inherits RTF.Element
	
	Public RTFText As String = ""
	
	Public Sub New(ByVal inRTFText As String)
	    RTFText = inRTFText
	End Sub
    
	Public Overrides Sub AddRTF(outText As System.Text.StringBuilder)
        ' The text is appended as-is, so it must already be valid RTF at its position in the
        ' document.
        outText.Append(RTFText)
    End Sub
    
    Public Overrides ReadOnly Property RTF As String  
        Get
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
	        AddRTF(sb)
	        Return sb.ToString
        End Get
        
    End Property
	End Class
	
	Public Class Table
	Inherits RTF.Element
	
	Public Rows As New RowCollection
	Public Columns As New ColumnCollection
	
    Public Left As Integer = 0
    Public Align As Alignment = Alignment.Left
	
	Public Sub New()
	    ' Parent must be set before any Add, because the collections copy it onto each row and
	    ' column they receive.
	    Me.Rows.Parent = Me
	    Me.Columns.Parent = Me
	    AddHandler Rows.CellValueChanged, AddressOf Cell_ValueChanged
	    AddHandler Rows.CellAdded, AddressOf Cell_Added
	    AddHandler Rows.RowAdded, AddressOf Row_Added
	End Sub
	
	Public Overrides Sub AddRTF(rtfText As System.Text.StringBuilder)
        Dim rowText As String = ""
        Dim rightSide As Integer = Left
		' Document reads Colors before it calls AddRTF, so the cell and row events are what keep
		' Colors current for the colour table. This call refreshes them again.
		SetCellColors()
		rtfText.Append("{")
		rtfText.Append("\trowd" & Environment.NewLine)
		rtfText.Append("\trgaph108" & Environment.NewLine)
		rtfText.Append("\trleft" & Left.ToString & Environment.NewLine)
		If Align = Alignment.Center Then rtfText.Append("\trqc" & Environment.NewLine)
		If Align = Alignment.Right Then rtfText.Append("\trqr" & Environment.NewLine)
		If Align = Alignment.Left Then rtfText.Append("\trql" & Environment.NewLine)
        ' Each \cellx is a cumulative right edge in twips, measured from Left. With Left 0 and
        ' widths 2000 and 3000, the edges are \cellx2000 and \cellx5000.
        For c As Integer = 1 To Columns.Count
            For Each item As KeyValuePair(Of Integer, Column) In Columns
                If item.Key = c Then
                    rightSide += item.Value.Width
                    rtfText.Append("\cellx" & rightSide.ToString & Environment.NewLine)
                    Exit For
                End If
            Next
        Next
		' Column edges are written once, before all rows.
		rtfText.Append("\pard" & Environment.NewLine)
		For r As Integer = 1 To Rows.Count
		    For Each rowItem As KeyValuePair(Of Integer, Row) In Rows
		        If rowItem.Key = r Then
		            rowText = ""
		            ' Cells are emitted in key order, each followed by \cell. The leading space
		            ' ends the control word before it.
		            For c As Integer = 1 To rowItem.Value.Cells.Count
		                For Each cellItem As KeyValuePair(Of Integer, Cell) In rowItem.Value.Cells
		                    If cellItem.Key = c Then
		                        rowText &= " " & cellItem.Value.RTF & "\cell"
		                        Exit For
		                    End If
		                Next
		            Next
                    ' The row height comes from Row.Height, giving \trrh50 by default.
                    rtfText.Append("\intbl\trrh" & rowItem.Value.Height.ToString & rowText & "\row" & Environment.NewLine)
		        End If
		    Next
		Next
		rtfText.Append("\pard}" & Environment.NewLine)
	End Sub
	
	Public Overrides ReadOnly Property RTF() As String  
	    Get
	        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
	        AddRTF(sb)
	        Return sb.ToString
	    End Get
	End Property
	
	Private Sub SetCellColors()
	    ' Rebuilds Colors from every element in every cell. ColorCollection keys by object, so a
	    ' colour shared by several elements is added once.
	    Me.Colors.Clear()
	    For Each r As Row In Me.Rows.Values
	        For Each cel As Cell In r.Cells.Values
	            For Each el As Element In cel.Elements.Values
	                For Each clr As Color In el.Colors.Values
	                    Me.Colors.Add(clr)
	                Next
	            Next
	        Next
	    Next
	End Sub
	
	Private Sub Cell_ValueChanged(ByVal sender As RTF.Table.Cell)
	    SetCellColors()
	End Sub
	
	Private Sub Cell_Added(ByVal c As RTF.Table.Cell)
	    SetCellColors()
	End Sub
	
	Private Sub Row_Added(ByVal r As RTF.Table.Row)
	    SetCellColors()
	End Sub
	
	<ComVisible(False)> Public Class RowCollection
	Inherits Dictionary(Of Integer, Table.Row)
	
	Public Sub Add(ByVal inRow As Table.Row)
        inRow.Parent = Parent
        MyBase.Add(Count + 1, inRow)
        ' RowAdded is raised before the row's own cell events are wired, but the resulting
        ' SetCellColors already sees the cells the row holds, because the row is stored first.
        RaiseEvent RowAdded(inRow)
	    ' Events from the row's cells are forwarded through this collection to Table.
	    AddHandler inRow.CellValueChanged, AddressOf Cell_ValueChanged
	    AddHandler inRow.CellAdded, AddressOf NewCellAdded
	End Sub
	
	Public Parent As Table
	
	Public Event CellAdded(ByVal c As Table.Cell)
	Private Sub NewCellAdded(ByVal c As Table.Cell)
	    RaiseEvent CellAdded(c)
	End Sub
	
	Public Event CellValueChanged(ByVal sender As Table.Cell)
	Private Sub Cell_ValueChanged(ByVal sender As Table.Cell)
	    RaiseEvent CellValueChanged(sender)
	End Sub
	
	Public Event RowAdded(ByVal r As Table.Row)
	
	End Class
	
	<ComVisible(False)> Public Class ColumnCollection
	Inherits Dictionary(Of Integer, Table.Column)
	
	Public Parent As Table
	
	Public Sub Add(ByVal inCol As Table.Column)
        inCol.Parent = Parent
        MyBase.Add(Count + 1, inCol)
	End Sub
	
	End Class

    <ComVisible(False)> Public Class CellCollection
    Inherits Dictionary(Of Integer, Table.Cell)
	
	Public Parent As Table.Row
	
	Public Sub Add(ByVal inCell As Table.Cell)
        inCell.Parent = Parent
        MyBase.Add(Count + 1, inCell)
	    ' Adding a cell is announced up the chain, so Table recomputes Colors. The cell's own
	    ' ValueChanged is forwarded the same way.
	    RaiseEvent CellAdded(inCell)
	    AddHandler inCell.ValueChanged, AddressOf Cell_ValueChanged
	End Sub
	
	Public Event CellAdded(ByVal c As Table.Cell)
	Public Event CellValueChanged(ByVal sender As Table.Cell)
	
	Private Sub Cell_ValueChanged(ByVal sender As Table.Cell)
	    RaiseEvent CellValueChanged(sender)
	End Sub
	
	End Class
	
	Public Class Column
	
	Public Parent As Table
	
	''' <summary>
	''' Width in twips, added to the running right edge in Table.AddRTF.
	''' </summary>
	Public Width As Integer
	
	Public Sub New(ByVal inWidth As Integer)
	    Me.Width = inWidth
	End Sub
	
	End Class

Public Class Cell
	
	Public Event ValueChanged(sender As Table.Cell)
	
	Public Elements As New ElementCollection
	Public Parent As Table.Row
	
	Public ReadOnly Property RTF() As String  
	    Get
	        Dim sb As New System.Text.StringBuilder
	        Try
                ' Elements are written in Index order, each on a new line. On failure, the error
                ' is reported and what was built so far is returned.
                For index As Integer = 1 To Elements.Count
                    For Each e As Element In Elements.Values
                        If e.Index = index Then
                            sb.Append(Environment.NewLine & e.RTF)
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            Return sb.ToString
	    End Get
	End Property
	
	Private meText As String = ""

    Public Sub New(ByVal inText As String)
	    ' Plain text becomes a single Text element with default formatting.
	    Elements.Add(New RTF.Text(inText))
    End Sub
	
	Public Sub New(ByVal inElement As RTF.Element)
	    Elements.Add(inElement)
	End Sub
	
	Public Sub New(ByVal inElements() As RTF.Element)
	    For Each el As RTF.Element In inElements
	        Elements.Add(el)
	    Next
	End Sub
	
	End Class
	
	Public Class Row
	
	Public Event CellValueChanged(ByVal sender As Table.Cell)
	Public Event CellAdded(ByVal c As Table.Cell)
	
	Public Cells As New CellCollection
	Public Parent As Table
	''' <summary>
	''' Row height in twips, written as \trrh.
	''' </summary>
	Public Height As Integer = 50
	
	Public Sub New()
	    Me.Cells.Parent = Me
	    AddHandler Cells.CellValueChanged, AddressOf Cell_ValueChanged
	    AddHandler Cells.CellAdded, AddressOf NewCellAdded
	End Sub
	
	Private Sub Cell_ValueChanged(ByVal sender As Table.Cell)
	    RaiseEvent CellValueChanged(sender)
	End Sub
	
	Private Sub NewCellAdded(ByVal c As Table.Cell)
	    RaiseEvent CellAdded(c)
	End Sub
	
	End Class
	
	Public Enum Alignment
	      Center = 1
	      Left = 2
	      Right = 4
	End Enum
	
	End Class
	
	Public Class Image
	Inherits Element

    ''' <summary>
    ''' Pixel size, copied from the image by the Image setter.
    ''' </summary>
    Public Width As Integer = 10
    Public Height As Integer = 10
	
	''' <summary>
	''' Display size in twips. It is computed only when Image is set, so later changes to Width or
	''' Height do not alter it.
	''' </summary>
	Private twWidth As Integer = 10
	Private twHeight As Integer = 10
	
    Private Const HORZSIZE As Long = 4
    Private Const VERTSIZE As Long = 6
    Private Const HORZRES As Long = 8
    Private Const VERTRES As Long = 10
    
    ''' <summary>
    ''' A fixed 96 DPI is used for all pixel conversions.
    ''' </summary>
    Private xDpi As Integer = 96
    Private yDpi As Integer = 96
    Private screenHSize As Long = 0
    Private screenVSize As Long = 0
    Private screenHRes As Long = 0
    Private screenVRes As Long = 0
	
	Public Sub New(ByVal inImage As System.Drawing.Image)
	    Image = inImage
	End Sub

	Private meImage As System.Drawing.Image = Nothing
	Public Property Image() As System.Drawing.Image
	    Get
	        Return meImage
	    End Get
	    Set(Value As System.Drawing.Image)
	        ' Nothing is ignored and the previous image stays. Width and Height are assigned
	        ' before SetResolutionSettings because that method converts them.
	        If Not Value Is Nothing Then
	            meImage = Value
	            Width = meImage.Width
	            Height = meImage.Height
	            SetResolutionSettings(meImage)
	        End If
	    End Set
	End Property
	
	Private Sub SetResolutionSettings(inImage As System.Drawing.Image)
	    Try
	        Dim bUseAPI As Boolean = False
            If Not bUseAPI Then
                ' Twips from pixels: for example, 192 pixels at 96 DPI is 2 inches, multiplied by
                ' Screen.TWIPS_PER_INCH.
                Me.twWidth = GetWidthTwips(Me.Width)
                Me.twHeight = GetHeightTwips(Me.Height)
			
                screenHRes = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
                screenVRes = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
                screenHSize = screenHRes * 35.26F
                screenVSize = screenVRes * 35.26F
            End If
		Catch ex As Exception
		    Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

	Public Overrides Sub AddRTF(rtfText As System.Text.StringBuilder)
	    If Not meImage Is Nothing Then
	        ' \wmetafile8 marks the data as a Windows metafile in mapping mode 8 (anisotropic).
	        ' \picw and \pich give the natural size in hundredths of a millimetre, and the goal
	        ' values give the display size in twips.
	        rtfText.Append("{\pict\wmetafile8" & Environment.NewLine)
	        rtfText.Append("\picw" & GetWidthHmm(meImage.Width).ToString & Environment.NewLine)
	        rtfText.Append("\pich" & GetHeightHmm(meImage.Height).ToString &  Environment.NewLine)
	        rtfText.Append("\picwgoal" & twWidth.ToString & Environment.NewLine)
	        rtfText.Append("\pichgoal" & twHeight.ToString &  Environment.NewLine)
            ' The hex data follows directly. If AddImageHex fails, it reports the error and the
            ' group may hold no picture data.
            AddImageHex(meImage, rtfText)
            rtfText.Append(Environment.NewLine)
            rtfText.Append("}" & Environment.NewLine)
        End If
	End Sub
	
	Public Overrides ReadOnly Property RTF() As String  
	    Get
	        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
	        AddRTF(sb)
	        Return sb.ToString
	    End Get
	End Property
	
	Private Function GetWidthHmm(ByVal inWidth As Integer) As Integer
	    ' Converts pixels to inches at xDpi, then to hundredths of a millimetre, and CType rounds
	    ' the result to an Integer.
	    Return CType(inWidth / xDpi * Screen.HMM_PER_INCH, Integer)
	End Function
	
	Private Function GetHeightHmm(ByVal inHeight As Integer) As Integer
        Return CType(inHeight / yDpi * Screen.HMM_PER_INCH, Integer)
	End Function
	
	Private Function GetWidthTwips(ByVal inWidth As Integer) As Integer
        Return CType(inWidth / xDpi * Screen.TWIPS_PER_INCH, Integer)
	End Function
	
	Private Function GetHeightTwips(ByVal inHeight As Integer) As Integer
        Return CType(inHeight / yDpi * Screen.TWIPS_PER_INCH, Integer)
	End Function
	
	Private Sub AddImageHex(ByVal inImage As System.Drawing.Image, ByVal inText As System.Text.StringBuilder)
        Dim imgBytes() As Byte
        Dim count As Integer
		Try
            imgBytes = GetMetaBytes(inImage)
            For count = 0 To imgBytes.Length - 1
                ' Each byte becomes two upper-case hex digits, so 10 becomes 0A.
                inText.Append(String.Format("{0:X2}", imgBytes(count)))
            Next
		Catch ex As Exception
		    Diagnostics.ErrorReporting.ReportError(ex)
		End Try
	End Sub

	Private Function GetMetaBytes(ByVal inImage As System.Drawing.Image) As Byte()
	    ' Graphics.FromImage throws for images with an indexed pixel format, and the exception
	    ' reaches the handler in AddImageHex.
	    Dim g1 As Graphics = Graphics.FromImage(inImage)
        Dim ipHdc1 As IntPtr = g1.GetHdc()

        Dim ms As New IO.MemoryStream
        ' The image's device context serves as the reference for a new enhanced metafile recorded
        ' into ms. The context is released before any drawing.
        Dim mf As New System.Drawing.Imaging.Metafile(ms, ipHdc1)
        g1.ReleaseHdc()
        g1.Dispose()

        Dim g2 As Graphics = Graphics.FromImage(mf)
        ' Draws the image into the metafile at its pixel size.
        g2.DrawImage(inImage, New Rectangle(0, 0, inImage.Width, inImage.Height))
        g2.Dispose()

        Dim hWmf As IntPtr = mf.GetHenhmetafile()
        ' The first call, with no buffer, returns the size needed, and the second call fills the
        ' buffer. 8 is the anisotropic mapping mode that matches \wmetafile8.
        Dim bufferSize As Integer = WindowsAPI.GdiPlus.GdipEmfToWmfBits(hWmf, 0, Nothing, 8, WindowsAPI.Constants.EmfToWmfBitsFlags.EmfToWmfBitsFlagsDefault)
        Dim buffer(bufferSize - 1) As Byte
        Dim convertedSize As Integer = 0

        convertedSize = WindowsAPI.GdiPlus.GdipEmfToWmfBits(hWmf, bufferSize, buffer, 8, WindowsAPI.Constants.EmfToWmfBitsFlags.EmfToWmfBitsFlagsDefault)
        ' The handle from GetHenhmetafile is freed here, before the Metafile object is disposed.
        WindowsAPI.Gdi32.DeleteEnhMetaFile(hWmf)
        mf.Dispose()
        ms.Close()

        g2 = Nothing
        mf = Nothing
        ms = Nothing
        Return buffer
    End Function
	
End Class

    End Class
    
End Namespace
