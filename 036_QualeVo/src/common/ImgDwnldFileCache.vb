' Stores downloaded patent page images as files in one folder, implementing the ImgDwnldCache
' operations on top of the file system. A document is identified by country code, number and kind.
' Its pages are files named from those parts plus the page number and the configured extension. A
' .txt description file holds the page count followed by five further counters. init must run
' first, since every name is built from the folder and format it stores. GetDocStatus reads the
' description through HandleDoc and compares the recorded page count with the page files actually
' present.
Imports System.IO

Namespace common
    Class ImgDwnldFileCache
        Inherits ImgDwnldCache

        Private m_sFolder As String ' gesicherter Ordner
        Private m_sFileFormat As String ' Format, in dem gecached wurde, z.B.: "tif"
        ''' <summary>
        ''' A trailing backslash is appended so names can be concatenated directly. The format is
        ''' lowercased so the Case labels in convertToDestFormat also match input such as "TIF". The
        ''' function always returns True.
        ''' </summary>
        Public Function init(ByVal sFolder As String, ByVal sFileFormat As String) As Boolean
            Me.m_sFolder = sFolder
            If Not Me.m_sFolder.EndsWith("\") Then
                Me.m_sFolder += "\"
            End If
            Me.m_sFileFormat = sFileFormat.ToLower
            Return True
        End Function

        Public Overrides Sub Close()
            ' nothing to do
        End Sub

        ' ermittelt den Namen bzw. den Dateifilter für Seitendateien
        Private Function getFileFilter(ByVal cc As String, ByVal docno As String, ByVal kd As String, Optional ByVal pgno As Long = 0) As String
            ' A pgno of 0 turns the page part into a wildcard. For cc "EP", docno "123", kd "A1"
            ' and format "tif", this gives "EP123-A1-*.tif", matching every page file, while pgno
            ' 4 gives "EP123-A1-4.tif".
            Return String.Format("{0}{1}-{2}-{3}.{4}", _
                                                       cc, _
                                                       docno, _
                                                       kd, _
                                                       IIf(pgno = 0, "*", pgno.ToString), _
                                                       Me.m_sFileFormat)
        End Function

        ' ermittelt den Namen einer Seitendatei
        Public Function getPageFile(ByVal cc As String, ByVal docno As String, ByVal kd As String, ByVal pgno As Long) As String
            ' Builds the same name as getFileFilter does for a nonzero page, prefixed with the
            ' folder.
            Return Me.m_sFolder & String.Format("{0}{1}-{2}-{3}.{4}", cc, docno, kd, pgno, Me.m_sFileFormat)
        End Function

        ' ermittelt den Namen einer Dokumentbeschreibungsdatei
        Private Function getDocFile(ByVal cc As String, ByVal docno As String, ByVal kd As String) As String
            ' The description file has no page part and always uses the .txt extension, e.g.
            ' "EP123-A1.txt".
            Return Me.m_sFolder & String.Format("{0}{1}-{2}.txt", cc, docno, kd)
        End Function

        ''' <summary>
        ''' Reverses the naming scheme. The first two characters become cc and the rest is split on
        ''' '-'; for example "EP123-A1-4.tif" gives cc "EP", docno "123", kd "A1". A name shorter
        ''' than two characters, or one without a '-', throws.
        ''' </summary>
        Private Function getFileDocument(ByVal sFile As String) As BasicPatentDocument
            Dim oBasicPatentDocument As New BasicPatentDocument
            Dim sCCDocKind() As String
            oBasicPatentDocument.cc = sFile.Substring(0, 2)
            sFile = sFile.Substring(2)
            sCCDocKind = sFile.Split("-"c)
            oBasicPatentDocument.docno = sCCDocKind(0)
            oBasicPatentDocument.kd = sCCDocKind(1)
            Return oBasicPatentDocument
        End Function

        Public Overrides Function deleteDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String) As Boolean
            ' lösche alle Seitendateien und die Dokumentdatei
            Dim sFile As String
            ' The wildcard filter removes every page file of the document. File.Delete then
            ' removes the description file and does not fail if it is absent. The result is True
            ' whenever no exception occurs.
            For Each sFile In Directory.GetFiles(Me.m_sFolder, getFileFilter(cc, docno, kd))
                File.Delete(sFile)
            Next
            File.Delete(getDocFile(cc, docno, kd))
            Return True
        End Function

        Public Overrides Function getConnectionId() As String
            ' The id depends only on the folder and format, so two caches on the same folder with
            ' the same format report the same id.
            Return Me.m_sFolder & "##" & Me.m_sFileFormat
        End Function

        Public Overrides Function GetContent() As String
            Dim oTools As New iNavTools
            ' ThrowException logs the call stack and always throws, so this method never returns
            ' normally.
            oTools.ThrowException("Not implemented")
            GetContent = ""
        End Function

        Public Overrides Function GetDocStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, Optional ByRef iPgCnt As Integer = 0) As Integer
            ' ermittle, ob eine Info-Datei vorliegt
            Dim sDocFile As String = getDocFile(cc, docno, kd)
            Dim iReadyPgCnt As Integer = 0
            Dim bibs As Integer = 0
            Dim dscs As Integer = 0
            Dim clms As Integer = 0
            Dim figs As Integer = 0
            Dim reps As Integer = 0
            ' Without a description file the document counts as not cached, whatever page files
            ' exist.
            If Not File.Exists(sDocFile) Then
                Return IsDefs.IStatusCode.DC_LOCALNA
            End If
            Dim bRead As Boolean
            Try
                ' iPgCnt-style value iReadyPgCnt is 0 here, so HandleDoc runs in read mode and
                ' fills it and the counters from the file. A missing line reaches Integer.Parse as
                ' Nothing and raises ArgumentNullException. Non-numeric or out-of-range text
                ' raises the other two exceptions. All three mark the file as unreadable.
                bRead = Me.HandleDoc(cc, docno, kd, iReadyPgCnt, bibs, dscs, clms, figs, reps)
            Catch ex As FormatException
                bRead = False
            Catch ex As ArgumentNullException
                bRead = False
            Catch ex As OverflowException
                bRead = False
            End Try
            If bRead Then
                ' Infos gelesen -> ermittle, ob alle vorhanden sind
                If (iReadyPgCnt = Directory.GetFiles(Me.m_sFolder, getFileFilter(cc, docno, kd)).Length) Then
                    Return IsDefs.IStatusCode.DC_COMPLETE
                Else
                    Return IsDefs.IStatusCode.DC_INITAVAIL
                End If
            Else
                ' fehlerhafte Infs-Datei -> behandle sie wie nicht vorhanden
                Return IsDefs.IStatusCode.DC_LOCALNA
            End If
        End Function

        Public Overrides Function GetPageStatus(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer) As Integer
            ' Every page is reported as locally unavailable, without checking the folder.
            Return IsDefs.IStatusCode.PG_LOCALNA
        End Function

        Public Overrides Function GetReadyPageCount(ByRef sisid As Integer) As Integer
            Dim oTools As New iNavTools
            ' Like GetContent, this always throws after logging the stack.
            oTools.ThrowException("Not implemented")

        End Function

        ''' <summary>
        ''' pgCnt selects the direction. Above zero, the six values are written to the description
        ''' file. At zero or less, they are read back into the ByRef arguments in the same order.
        ''' </summary>
        Public Overrides Function HandleDoc(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgCnt As Integer, ByRef bibs As Integer, ByRef dscs As Integer, ByRef clms As Integer, ByRef figs As Integer, ByRef reps As Integer) As Boolean
            Dim sDocFile As String = getDocFile(cc, docno, kd)
            Dim bInfoFileExists As Boolean = File.Exists(sDocFile)
            Dim oWriter As StreamWriter = Nothing
            Dim oReader As StreamReader = Nothing
            If pgCnt > 0 Then
                ' Dokumentbeschreibung soll gespeichert werden
                If bInfoFileExists Then
                    ' vorhandene Datei löschen
                    File.Delete(sDocFile)
                End If
                ' und neu speichern
                oWriter = New StreamWriter(File.OpenWrite(sDocFile))
                ' The old file is deleted first because File.OpenWrite does not truncate an
                ' existing file. Writing shorter numbers over it would otherwise leave stale
                ' trailing text.
                oWriter.WriteLine(pgCnt.ToString)
                oWriter.WriteLine(bibs.ToString)
                oWriter.WriteLine(dscs.ToString)
                oWriter.WriteLine(clms.ToString)
                oWriter.WriteLine(figs.ToString)
                oWriter.WriteLine(reps.ToString)
                oWriter.Close()
                Return True
            Else
                ' Dokumentbeschreibung soll geladen werden
                If Not bInfoFileExists Then
                    Return False
                End If
                oReader = New StreamReader(File.OpenRead(sDocFile))
                Try
                    ' Parse exceptions are not caught here; Finally only closes the reader, and
                    ' GetDocStatus decides how to treat them.
                    pgCnt = Integer.Parse(oReader.ReadLine)
                    bibs = Integer.Parse(oReader.ReadLine)
                    dscs = Integer.Parse(oReader.ReadLine)
                    clms = Integer.Parse(oReader.ReadLine)
                    figs = Integer.Parse(oReader.ReadLine)
                    reps = Integer.Parse(oReader.ReadLine)
                Finally
                    oReader.Close()
                End Try
                Return True
            End If
        End Function

        Public Overrides Function HandlePage(ByRef cc As String, ByRef docno As String, ByRef kd As String, ByRef pgno As Integer, ByRef typ As Integer, ByRef data As Byte(), ByRef lRot As Integer, ByRef lZoom As Integer) As Boolean
            Static oIsTools As New IsTools
            Dim sFilter As String = getFileFilter(cc, docno, kd, pgno)
            ' Only data that ContainsData accepts is written, and oIsTools is kept for the life of
            ' this instance. The page file is created or overwritten with the converted bytes, and
            ' False means nothing was stored.
            If oIsTools.ContainsData(data) Then

                Dim bytesConverted As Byte() = convertToDestFormat(data)
                If bytesConverted Is Nothing Then Return False ' Format fehlerhaft; Bild nicht speichern
                Dim oWriter As New BinaryWriter(File.Create(Me.m_sFolder & sFilter))
                oWriter.Write(bytesConverted)
                oWriter.Close()
                Return True
            Else
                Return False
            End If
        End Function

        Private Function convertToDestFormat(ByVal oData As Byte()) As Byte()
            Static m_xpl2sip14 As Object = Nothing
            ' konvertiere den Inhalt auf das eingestellte Format
            Dim bytesConverted As Byte() = Nothing
            ' Only "tif" returns the bytes unchanged. "jpg" and every other format fall through to
            ' Nothing, which makes HandlePage refuse to save the page.
            Select Case Me.m_sFileFormat
                Case "tif"
                    Return oData
                Case "jpg"
            End Select
            Return Nothing
        End Function

    End Class
End Namespace
