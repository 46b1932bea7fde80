Imports IxsaLix.Tools

Namespace Data
''' <summary>
''' Read PDF content
''' </summary>
''' <remarks></remarks>
Public Class PDF
#Region "DocumentParser"
    ''' <summary>
    ''' Read PDF content
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DocumentParser
        ''' <summary>
        ''' Analyze PDF content and resturn all objects in byte array provided
        ''' </summary>
        ''' <param name="inByte"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetObjectList(ByVal inByte() As Byte) As ObjectCollection
            ' Runs the parse in a fixed order that each later pass depends on. Objects are cut out
            ' of the raw bytes first. Options are then read from each object's dictionary text,
            ' and the filter type is derived from those options. Streams are cut out of the object
            ' bytes next. Decoding comes last because it needs both the filter type and the
            ' options, which supply the fax width and height.
            Dim objList As ObjectCollection = ReadObjects(inByte)
            AddOptions(objList)
            SetStreamFilterType(objList)
            AddStreams(objList)
            DecodeStreams(objList)
            Return objList
        End Function
        ''' <summary>
        ''' An object without a recognised /Filter name gets notSet, because GetFilterName then
        ''' returns an empty string and GetFilterType maps that to notSet.
        ''' </summary>
        Private Shared Sub SetStreamFilterType(ByVal objList As ObjectCollection)
            For Each obj As [Object] In objList.Values()
                obj.StreamFilterType = FilterKnownNames.GetFilterType(GetFilterName(obj))
            Next
        End Sub
        ''' <summary>
        ''' Fills every object's option list; this must run before SetStreamFilterType and
        ''' DecodeStreams, which only read the options.
        ''' </summary>
        Private Shared Sub AddOptions(ByVal objList As ObjectCollection)
            For Each obj As [Object] In objList.Values()
                AddOptions(obj)
            Next
        End Sub
        ''' <summary>
        ''' Decodes every stream of every object; this must run after AddStreams and
        ''' SetStreamFilterType.
        ''' </summary>
        Private Shared Sub DecodeStreams(ByRef objList As ObjectCollection)
            For Each obj As [Object] In objList.Values()
                DecodeStreams(obj)
            Next
        End Sub
        Private Shared Sub DecodeStreams(ByRef obj As [Object])
            ' All streams of one object share that object's filter type and options, so a fax
            ' stream's size comes from its object's /Width (or /Columns) and /Height entries.
            For Each strm As Stream In obj.Streams.Values
                strm.DecodedBytes = TryDecodeStream(strm.OriginalBytes, obj.StreamFilterType, obj.Options)
            Next
        End Sub
        Private Shared Sub AddStreams(ByRef objList As ObjectCollection)
            For Each obj As [Object] In objList.Values()
                AddStreams(obj)
            Next
        End Sub
        ''' <summary>
        ''' Collects the bytes between a "stream" keyword and the following "endstream" keyword as
        ''' raw stream data, searching onward from the last end position.
        ''' </summary>
        Private Shared Sub AddStreams(ByRef obj As [Object])
            Dim objBytes() As Byte = obj.Bytes
            Dim strmStart As Integer = 0
            Dim strmEnd As Integer = 0
            Dim strmBytes() As Byte = {}
            While strmEnd > -1
                ' The start is moved past the six bytes of the keyword so the keyword itself is
                ' not part of the data.
                strmStart = (ByteTools.IndexOf(objBytes, ByteTools.StoBA("stream"), strmEnd) + "stream".Length)
                If strmStart > -1 Then
                    strmEnd = ByteTools.IndexOf(objBytes, ByteTools.StoBA("endstream"), strmStart)
                    If strmEnd > -1 Then
                        Dim strm As Stream = New Stream
                        ' The buffer is resized to exactly the gap between the two positions so
                        ' the copy fills it, and the result is passed through ByteTools.Trim
                        ' before being stored.
                        ReDim Preserve strmBytes(strmEnd - strmStart - 1)
                        Array.Copy(objBytes, strmStart, strmBytes, 0, strmEnd - strmStart)
                        strmBytes = ByteTools.Trim(strmBytes)
                        strm.OriginalBytes = strmBytes
                        obj.Streams.Add(strm)
                    End If
                Else
                    strmEnd = (-1)
                End If
            End While
        End Sub
        ''' <summary>
        ''' Splits the object's dictionary text into slash-delimited segments, each of which becomes
        ''' one option, from the first "/" up to the first "&gt;&gt;" in the object. For "/Type
        ''' /XObject /Filter /CCITTFaxDecode /Width 1728&gt;&gt;" the segments are "/Type",
        ''' "/XObject", "/Filter", "/CCITTFaxDecode" and "/Width 1728". Without any "&gt;&gt;",
        ''' optsEnd stays -1, no "/" can lie below it, and no option is added.
        ''' </summary>
        Private Shared Sub AddOptions(ByVal obj As [Object])
            Dim objBytes() As Byte = obj.Bytes
            Dim optsStart As Integer = 0
            Dim optEnd As Integer = 0
            Dim optsEnd As Integer = 0
            Dim optBytes() As Byte = {}
            Dim fin As Boolean = True
            ' Only the first ">>" counts, so any options after the close of a nested dictionary
            ' are not read.
            optsEnd = ByteTools.IndexOf(objBytes, ByteTools.StoBA(">>"), 0)
            While fin
                optsStart = ByteTools.IndexOf(objBytes, ByteTools.StoBA("/"), optEnd)
                If optsStart > -1 And optsStart < optsEnd Then
                    optEnd = ByteTools.IndexOf(objBytes, ByteTools.StoBA("/"), optsStart + 1)
                    ' A segment whose next slash lies at or beyond ">>" is the last one and is cut
                    ' off at ">>"; the same happens when no further slash exists.
                    If optEnd >= optsEnd Then
                        optEnd = optsEnd
                        fin = False
                    End If
                    If optEnd = -1 Then
                        optEnd = optsEnd
                        fin = False
                    End If
                    If optEnd > -1 Then
                        ReDim Preserve optBytes(optEnd - optsStart - 1)
                        Array.Copy(objBytes, optsStart, optBytes, 0, optEnd - optsStart)
                        optBytes = ByteTools.Trim(optBytes)
                        obj.Options.Add(CreateOptionObject(optBytes))
                    Else
                        fin = False
                    End If
                Else
                    fin = False
                End If
            End While
        End Sub
        ''' <summary>
        ''' Turns one segment into an option by splitting on spaces. The first word, stripped of
        ''' "/", "[" and "]", becomes the name, and each later word becomes a parameter. For "/Width
        ''' 1728" that gives Name "Width" and one parameter holding 1728.
        ''' </summary>
        Private Shared Function CreateOptionObject(ByVal inBytes() As Byte) As [Object].[Option]
            Dim strBegin As Integer = 0
            Dim strEnd As Integer = 0
            Dim optionContent() As Byte = {}
            Dim spaceSep() As Byte = {32}
            Dim i As Integer = 0
            Dim fin As Boolean = True
            Dim opt As New [Object].[Option]("")
            Dim optionName As String = ""
            While fin
                ' i counts words so that only the first word becomes the name.
                i = i + 1
                ' The search starts one past strBegin because strBegin points at the space that
                ' ended the previous word.
                strEnd = ByteTools.IndexOf(inBytes, spaceSep, strBegin + 1)
                ' With no further space, the last word runs to the end of the segment and the loop
                ' ends after it.
                If strEnd = -1 Then
                    strEnd = inBytes.Length
                    fin = False
                End If
                ReDim Preserve optionContent(strEnd - strBegin - 1)
                Array.Copy(inBytes, strBegin, optionContent, 0, strEnd - strBegin)
                optionContent = ByteTools.Trim(optionContent)
                If i = 1 Then
                    optionName = ByteTools.ToString(optionContent).Trim()
                    optionName = optionName.Trim("/"c, "["c, "]"c)
                    opt = New [Object].[Option](optionName)
                Else
                    ' The parameter array grows by one slot per word and the new word goes in the
                    ' last slot, so the words keep their order.
                    ReDim Preserve opt.Parameters(opt.Parameters.Length)
                    opt.Parameters(opt.Parameters.Length - 1) = ByteTools.ToString(ByteTools.Trim(optionContent))
                End If
                strBegin = strEnd
            End While
            Return opt
        End Function
        ''' <summary>
        ''' Decodes one stream and never throws. Any failure, such as a non-numeric width parameter
        ''' or corrupt compressed data, is reported through ErrorReporting and yields an empty
        ''' array. Width and height are read only for fax streams and otherwise stay 0, which the
        ''' other filters do not use.
        ''' </summary>
        Private Shared Function TryDecodeStream(ByVal inBytes() As Byte, ByVal inFilterType As FilterType, ByVal opt As OptionCollection) As Byte()
            Dim bytes() As Byte = {}
            Dim w As Integer = 0
            Dim h As Integer = 0
            Try
                If (inFilterType = FilterType.CCITTFaxDecode) Then
                    ' Lookups ignore case and surrounding spaces. /Columns is the fallback when
                    ' /Width is absent, and a missing height leaves h at 0.
                    Dim widthOption As [Object].[Option] = opt("width")
                    Dim heightOption As [Object].[Option] = opt("height")
                    If widthOption Is Nothing Then
                        widthOption = opt("columns")
                        If Not widthOption Is Nothing Then
                            w = Convert.ToInt32(widthOption.Parameters(0))
                        End If
                    Else
                        w = Convert.ToInt32(widthOption.Parameters(0))
                    End If
                    If Not heightOption Is Nothing Then
                        h = Convert.ToInt32(heightOption.Parameters(0))
                    End If
                End If
                bytes = StreamDecoder.Decode(inBytes, inFilterType, w, h)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            Return bytes
        End Function
        ''' <summary>
        ''' Finds the first option named "filter" in any case and returns the name of the option
        ''' right after it, because the filter name forms its own slash segment. Options are keyed
        ''' from 1, hence the loop bounds. The result is empty when there is no filter option, when
        ''' it is the last option, or when the following name is not in FilterKnownNames. Only the
        ''' first filter listed after /Filter is ever seen.
        ''' </summary>
        Private Shared Function GetFilterName(ByVal obj As [Object]) As String
            Dim opt As [Object].[Option]
            Dim filterName As String = ""
            For i As Integer = 1 To obj.Options.Count
                opt = obj.Options.Item(i)
                If opt.Name.ToLower.Equals("filter") Then
                    If i = obj.Options.Count Then
                        Exit For
                    End If
                    opt = obj.Options.Item(i + 1) 'The Name value is allways the next word
                    If Not FilterKnownNames.IsKnown(opt.Name) Then
                        Exit For
                    Else
                        filterName = opt.Name
                        Exit For
                    End If
                End If
            Next
            Return filterName
        End Function
        ''' <summary>
        ''' Collects the objects found across the whole input into a new collection, keyed 1, 2, 3
        ''' in file order.
        ''' </summary>
        Private Shared Function ReadObjects(ByVal inByte() As Byte) As ObjectCollection
            Dim objLst As New ObjectCollection
            AddObjectToList(inByte, objLst, 0)
            Return objLst
        End Function
        ''' <summary>
        ''' Walks the bytes looking for " obj" and the next "endobj". Scanning resumes at the end of
        ''' each copied object and stops as soon as no further " obj" or "endobj" is found.
        ''' </summary>
        Private Shared Sub AddObjectToList(ByRef inBytes() As Byte, ByRef inLst As ObjectCollection, ByVal startPos As Integer)
            Dim objStartPos As Integer = 0
            Dim objStartPos2 As Integer = 0
            Dim objEndPos As Integer = 0
            Dim obj() As Byte = {}
            While startPos > -1
                objStartPos = ByteTools.IndexOf(inBytes, ByteTools.StoBA(" obj"), startPos)
                If objStartPos = -1 Then
                    Exit While
                End If
                objStartPos2 = ByteTools.IndexOf(inBytes, ByteTools.StoBA(" obj"), objStartPos + 1)
                objEndPos = ByteTools.IndexOf(inBytes, ByteTools.StoBA("endobj"), objStartPos)
                If objEndPos = -1 Then
                    Exit While
                End If
                ' Another header before this "endobj" means the current header has no end of its
                ' own, so scanning moves on to that later header. Only the last header before each
                ' "endobj" therefore produces an object.
                If Not (objStartPos2 = -1) And objStartPos2 < objEndPos Then
                    startPos = objStartPos2
                Else
                    objEndPos = objEndPos + "endobj".Length
                    ' ReDim takes an upper bound, so the array holds objEndPos - objStartPos + 1
                    ' bytes. It runs from the space before "obj", leaving out the object and
                    ' generation numbers, through "endobj" plus the byte after it. For "
                    ' obj<<>>endobj\n" at position 0, objEndPos becomes 14 and 15 bytes are
                    ' copied.
                    ReDim obj(objEndPos - objStartPos)
                    Array.Copy(inBytes, objStartPos, obj, 0, obj.Length)
                    inLst.Add(New [Object](obj))

                    startPos = objEndPos
                End If
            End While
        End Sub

        Private Shared Function GetObjStartPos(ByVal inByte() As Byte, ByVal pos As Integer) As Integer
            Dim startPos As Integer = 0
            Dim charCode As Integer
            Dim tmpPos As Integer = 0
            Dim nrCnt As Integer = 0
            Dim bo As Boolean = False
            startPos = 0
            nrCnt = 0
            bo = False
            tmpPos = 0

            For i As Integer = pos To 0 Step -1
                charCode = Convert.ToInt32(inByte(i))

                If charCode > 47 And charCode < 58 Then
                    If bo = False Then
                        nrCnt = nrCnt + 1
                        tmpPos = i
                    End If
                Else
                    If nrCnt = 2 Then
                        Exit For
                    Else
                        bo = False
                    End If
                End If
            Next
            startPos = tmpPos

            Return startPos
        End Function

        Public Sub New()

        End Sub
    End Class
#End Region

#Region "Document"
    ' Representate a document
    Public Class Document
        ''' <summary>
        ''' Empty until one of the parsing constructors fills it.
        ''' </summary>
        Public Objects As New ObjectCollection
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Reads the whole file into memory and parses it in one pass.
        ''' </summary>
        Public Sub New(ByVal inPDFPafh As String)
            Objects = DocumentParser.GetObjectList(IO.File.ReadAllBytes(inPDFPafh))
        End Sub
        Public Sub New(ByVal b() As Byte)
            Objects = DocumentParser.GetObjectList(b)
        End Sub
        ''' <summary>
        ''' Returns the decoded first stream of the last CCITT fax-filtered object, since each match
        ''' overwrites the earlier one. An empty array comes back when no such object exists. It
        ''' also comes back empty when a matching object has no stream, because the key-1 lookup
        ''' then throws and the error is reported.
        ''' </summary>
        Public Function ExtractImage() As Byte()
            Dim imageBytes() As Byte = {}
            Try
                For Each obj As [Object] In Me.Objects.Values()
                    If obj.StreamFilterType = FilterType.CCITTFaxDecode Then
                        imageBytes = obj.Streams(1).DecodedBytes
                    End If
                Next
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                imageBytes = {}
            End Try
            Return imageBytes
        End Function
    End Class
#End Region

#Region "Collections"
    <Runtime.InteropServices.ComVisible(False)> _
    Public Class ObjectCollection
        Inherits Dictionary(Of Integer, [Object])
        ''' <summary>
        ''' Keys are assigned as Count + 1, so they run 1, 2, 3 in insertion order while entries are
        ''' only added.
        ''' </summary>
        Public Overloads Sub Add(ByVal inObject As [Object])
            MyBase.Add(Me.Count + 1, inObject)
        End Sub
    End Class
    <Runtime.InteropServices.ComVisible(False)> _
    Public Class OptionCollection
        Inherits Dictionary(Of Integer, [Object].[Option])
        ''' <summary>
        ''' Create a new Option object to add parameters
        ''' </summary>
        ''' <param name="inOptionName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property [Option](ByVal inOptionName As String) As [Object].[Option]
            Get
                ' Scans all options and keeps the last one whose trimmed, lower-cased name
                ' matches, so with duplicate names the later option wins; Nothing is returned when
                ' none matches.
                Dim opt As [Object].[Option] = Nothing
                For Each tmpOpt As [Object].[Option] In Me.Values
                    If tmpOpt.Name.Trim.ToLower.Equals(inOptionName.Trim.ToLower) Then
                        opt = tmpOpt
                    End If
                Next
                Return opt
            End Get
        End Property
        ''' <summary>
        ''' Add a new filter Option
        ''' </summary>
        ''' <param name="inOption"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal inOption As [Object].[Option])
            MyBase.Add(Me.Count + 1, inOption)
        End Sub
    End Class
    <Runtime.InteropServices.ComVisible(False)> _
    Public Class StreamCollection
        Inherits Dictionary(Of Integer, Stream)
        Public Overloads Sub Add(ByVal inStream As Stream)
            ' Because keys start at 1, Streams(1) is the first stream found in an object.
            MyBase.Add(Me.Count + 1, inStream)
        End Sub
    End Class
#End Region

#Region "Objects"

    ''' <summary>
    ''' Holds one object's raw bytes as cut out by AddObjectToList, together with what the later
    ''' passes derive from them; StreamFilterType stays notSet until SetStreamFilterType runs.
    ''' </summary>
    Public Class [Object]
        Public Class [Option]
            Public Name As String = ""
            Public Parameters() As String = {}
            Public Sub New(ByVal inName As String)
                Name = inName
            End Sub
        End Class
        Public Bytes() As Byte
        Public Options As New OptionCollection
        Public Streams As New StreamCollection
        Public StreamFilterType As FilterType = FilterType.notSet
        Public Sub New(ByVal inBytes() As Byte)
            Bytes = inBytes
        End Sub
    End Class
    ' Describe a Stream value
    Public Class Stream
        ''' <summary>
        ''' Bytes found between the stream keywords, before any filter is applied.
        ''' </summary>
        Public OriginalBytes() As Byte
        ''' <summary>
        ''' Filled by DecodeStreams. It is empty when decoding failed, and it is the very same array
        ''' as OriginalBytes for filters that StreamDecoder passes through.
        ''' </summary>
        Public DecodedBytes() As Byte
        Public Sub New()

        End Sub

    End Class
#End Region

#Region "Decode"
    ''' <summary>
    ''' Each value is a distinct power of two; the parser only ever assigns one of them to an
    ''' object.
    ''' </summary>
    Public Enum FilterType
        ASCIIHexDecode = 1
        ASCII85Decode = 2
        LZWDecode = 4
        FlateDecode = 8
        RunLengthDecode = 16
        CCITTFaxDecode = 32
        JBIG2Decode = 64
        DCTDecode = 128
        JPXDecode = 256
        Crypt = 512
        notSet = &H8000
    End Enum
    Public Class FilterKnownNames
        ''' <summary>
        ''' Canonical spellings; GetKnownName returns these exact strings, which GetFilterType's
        ''' Select Case depends on.
        ''' </summary>
        Public Shared ReadOnly Property Names() As String()
            Get
                Return {"ASCIIHexDecode", _
                        "ASCII85Decode", _
                        "LZWDecode", _
                        "FlateDecode", _
                        "RunLengthDecode", _
                        "CCITTFaxDecode", _
                        "JBIG2Decode", _
                        "DCTDecode", _
                        "JPXDecode", _
                        "Crypt"}
            End Get
        End Property
        Public Shared Function IsKnown(ByVal inFilterName As String) As Boolean
            If GetKnownName(inFilterName) = "" Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Compares case-insensitively after trimming the input and returns the canonical spelling
        ''' from Names, or an empty string when nothing matches; " flatedecode " yields
        ''' "FlateDecode".
        ''' </summary>
        Public Shared Function GetKnownName(ByVal inFilterName As String) As String
            Dim knownName As String = ""
            For Each Name As String In Names
                If Name.ToLower.Equals(inFilterName.Trim.ToLower) Then
                    knownName = Name
                    Exit For
                End If
            Next
            Return knownName
        End Function
        ''' <summary>
        ''' Any unknown or empty name falls through to notSet.
        ''' </summary>
        Public Shared Function GetFilterType(ByVal inFilterName As String) As FilterType
            If IsKnown(inFilterName) Then
                Select Case GetKnownName(inFilterName)
                    Case "ASCIIHexDecode" : Return FilterType.ASCIIHexDecode
                    Case "ASCII85Decode" : Return FilterType.ASCII85Decode
                    Case "LZWDecode" : Return FilterType.LZWDecode
                    Case "FlateDecode" : Return FilterType.FlateDecode
                    Case "RunLengthDecode" : Return FilterType.RunLengthDecode
                    Case "CCITTFaxDecode" : Return FilterType.CCITTFaxDecode
                    Case "JBIG2Decode" : Return FilterType.JBIG2Decode
                    Case "DCTDecode" : Return FilterType.DCTDecode
                    Case "JPXDecode" : Return FilterType.JPXDecode
                    Case "Crypt" : Return FilterType.Crypt
                End Select
            End If
            Return FilterType.notSet
        End Function
        Public Sub New()

        End Sub
    End Class
    ' Provide decode function for streams
    Public Class StreamDecoder
        ''' <summary>
        ''' Only Flate and CCITT fax data are transformed; every other filter, including notSet,
        ''' returns the input array unchanged. w and h are used only by the fax decoder.
        ''' </summary>
        Public Shared Function Decode(ByVal inByte() As Byte, ByVal filter As FilterType, ByVal w As Long, ByVal h As Long) As Byte()
            Select Case filter
                Case FilterType.FlateDecode : Return DecodeDeflateStream(inByte)
                Case FilterType.CCITTFaxDecode : Return DecodeCITTFaxStream(inByte, w, h)
                Case Else : Return inByte
            End Select
        End Function

        ''' <summary>
        ''' Narrowing w and h to Integer throws for values outside its range; that error and any
        ''' decoder failure are reported and give an empty array.
        ''' </summary>
        Public Shared Function DecodeCITTFaxStream(ByVal inBytes() As Byte, ByVal w As Long, ByVal h As Long) As Byte()
            Try
                Dim cfDecoder As New Imaging.CITTFaxDecoder
                Return cfDecoder.Decode(inBytes, CInt(w), CInt(h))
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
                Return {}
            End Try
        End Function
        ''' <summary>
        ''' DeflateStream reads raw deflate data, so the two-byte zlib header of the stream is
        ''' removed first. Errors from bad data propagate to the caller, TryDecodeStream.
        ''' </summary>
        Public Shared Function DecodeDeflateStream(ByVal inBytes() As Byte) As Byte()
            inBytes = RemovePDFStreamHeader(inBytes)
            Using tmpFOutStream As IO.Compression.DeflateStream = New IO.Compression.DeflateStream(New IO.MemoryStream(inBytes), IO.Compression.CompressionMode.Decompress)
                Return ByteTools.FromStream(tmpFOutStream)
            End Using
        End Function
        ' Remove non supported header
        Private Shared Function RemovePDFStreamHeader(ByVal inByte() As Byte) As Byte()
            Dim pos As Integer
            Dim bt() As Byte = {}
            ReDim bt(1)
            bt(0) = 120
            bt(1) = 156
            pos = ByteTools.IndexOf(inByte, bt, 0)
            Dim outBa() As Byte = inByte
            ' The header is recognised by the zlib rule that the first byte times 256 plus the
            ' second byte is a multiple of 31, and the first byte must also be 120. For 120, 156:
            ' 120 * 256 + 156 = 30876 = 31 * 996, so both bytes are dropped.
            If inByte.Length > 1 AndAlso inByte(0) = 120 AndAlso (CInt(inByte(0)) * 256 + CInt(inByte(1))) Mod 31 = 0 Then
                ' ReDim takes an upper bound, so Length - 3 leaves room for exactly Length - 2
                ' bytes, the data after the header.
                ReDim Preserve outBa(outBa.Length - 3)
                Array.Copy(inByte, 2, outBa, 0, outBa.Length)
            End If
            Return outBa
        End Function
    End Class
#End Region

End Class

End Namespace
