''' <summary>
''' Umfasst Funktionen zum Konvertieren von Nummern in das SIP-Format
''' </summary>
Public Class SipNumConverter

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Normalises docno and kd in place for country code cc. Empty and A kind codes leave kd as "".
    ''' </summary>
    Public Sub Ep2EpId(ByVal cc As String, ByRef docno As String, ByRef kd As String)
        Dim year As Integer
        Dim sKd As String

        Select Case cc
            Case "EP"
                ' EP numbers are left-padded with zeros to 7 characters, for example "123456"
                ' becomes "0123456".
                docno = ExtendString(docno, 7, "0")
            Case "WO"
                ' Wenn Document Nummer > 4+3 Stellen, dann prüfen ob Datum vorhanden ist
                If docno.Length >= 9 Then
                    ' Wenn die ersten 4 Stellen den Wert zwischen 2000 und 2003 haben
                    ' sind die ersten 2 Zahlen Füllzahlen und müssen entfernt werden
                    ' Dies ist der Fall bei Nummern die in SCAP1 erfasst wurden oder
                    ' noch erfasst werden
                    year = CInt(docno.Substring(0, 4))
                    ' For example "2002012345" becomes "02012345". CInt throws if the first four
                    ' characters are not digits.
                    If year >= 2000 And year < 2004 Then
                        docno = docno.Substring(2)
                    End If
                End If
        End Select

        ' change KindCodes for CheckOutputProjectDir 
        ' DO NOT CHANGE THE ORDER OF THE CODE WHERE CONDITIONS :
        ' AVOID REPETITION 
        sKd = kd
        ' kd is cleared first, so any code that no rule below accepts ends up empty.
        kd = ""
        Select Case sKd.Length
            Case 0
                Exit Sub
            Case Else
                If sKd.Substring(0, 1) = "A" Then
                    ' ignore A-Documents
                    Exit Sub
                ElseIf Asc(sKd.Substring(0, 1)) >= 68 And Asc(sKd.Substring(0, 1)) <= 90 Then
                    ' accept all letters from D to Z
                    kd = sKd.Substring(0, 1)
                End If

                ' These country rules run after the D-Z filter and override it. B and C are kept
                ' for the listed countries, JP keeps the whole code for B, T, U and Y, and US "RE"
                ' numbers get an empty kd.
                Select Case cc
                    Case "AT", "AU", "BA", "CN", "DK", "FI", "KR", "NL", "NO", "PL", "SK", "TW", "YU"
                        If sKd.Substring(0, 1) = "B" Or sKd.Substring(0, 1) = "C" Then
                            kd = sKd.Substring(0, 1)
                        End If
                    Case "JP"
                        Select Case sKd.Substring(0, 1)
                            Case "B", "T", "U", "Y"
                                kd = sKd
                            Case "C"
                                kd = sKd.Substring(0, 1)
                        End Select
                    Case "US"
                        If docno.Length > 2 Then
                            If docno.Substring(0, 2) = "RE" Then
                                kd = ""
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' fügt einem string solange zeichen hinzu bis die länge ln erreicht wird
    ''' </summary>
    Private Function ExtendString(ByRef str As String, ByRef ln As Integer, Optional ByRef fil As String = "", Optional ByRef right As Boolean = False) As String
        ' Never truncates, so a str already of length ln or more is returned unchanged. A fil
        ' longer than one character can overshoot: "12", 5, "00" gives "000012".
        If fil.Length = 0 Then
            fil = "0"
        End If
        ExtendString = str
        While (ExtendString.Length < ln)
            If right Then
                ' Im Normalfall immer
                ExtendString += fil
            Else
                ' Nur Ausnahmsweise i.e. BAPS
                ExtendString = fil + ExtendString
            End If
        End While
    End Function

End Class
