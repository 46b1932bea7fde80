Namespace Download.De
    ''' <summary>
    ''' Maps country plus kind code to a replacement kind code. For example, GB/A1 gives A, DE/T0
    ''' gives T5, and FR/A1 comes back unchanged.
    ''' </summary>
    Friend Class DeConcordance
        'Unter Umständen hilft eine Concordanz-Tabelle bei einer Abfrage: Aus Land+Kindcode bekommt man ein neues Kindcode

        'sollten wir häufiger etwas ähnliches brauchen muss man es auf eine Interface-Klasse mit Joker hieven...

        Private m_oCcs As Hashtable

        Public Sub New()
            init()

        End Sub
        Private Sub init()
            m_oCcs = New Hashtable


            Dim oSubCcs As Hashtable
            oSubCcs = New Hashtable
            m_oCcs.Add("GB", oSubCcs)
            oSubCcs.Add("A1", "A")
            oSubCcs.Add("B2", "B")

            oSubCcs = New Hashtable
            m_oCcs.Add("DE", oSubCcs)
            oSubCcs.Add("T0", "T5")

        End Sub

        Public Function getKd(ByVal sCc As String, ByVal sKd As String) As String
            ' Hashtable keys compare case-sensitively, and a Nothing key throws
            ' ArgumentNullException.
            If Not m_oCcs.ContainsKey(sCc) Then Return sKd
            Dim o As Hashtable = DirectCast(m_oCcs(sCc), Hashtable)
            If Not o.ContainsKey(sKd) Then Return sKd
            getKd = CStr(o(sKd))
        End Function
    End Class
End Namespace
