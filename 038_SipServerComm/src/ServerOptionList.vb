' Treats one string option of a ServerUserOptions object as a list of integer pairs stored as
' "a,b;c,d". Every operation parses the stored string again with GetOptionListCol, and each change
' writes the whole list back with SetFromList. Nothing is cached, so the options object holds the
' only state. Val1 acts as the key: AddOption removes any pair with the same Val1 before
' appending.
#Region " Imports "

#End Region

Public Class ServerOptionList

#Region " Private Classes "

    ''' <summary>
    ''' One stored pair, with Val1 used as the lookup key and Val2 as its value.
    ''' </summary>
    Public Class SvrOpt

        Public Val1 As Integer = 0
        Public Val2 As Integer = 0

        Public Sub New()

        End Sub

        Public Sub New(ByVal inVal1 As Integer, ByVal inVal2 As Integer)
            Val1 = inVal1
            Val2 = inVal2
        End Sub

    End Class

#End Region

#Region " Members "

    Private mOptions As ServerUserOptions = Nothing
    Private meOptionName As String = ""
    Private initDone As Boolean = False

#End Region

#Region " Constructor "

    Public Sub New(ByVal inOptions As ServerUserOptions, ByVal inOptionName As String)
        mOptions = inOptions
        meOptionName = inOptionName
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Example: with "3,1;5,2" stored, AddOption(3, 9) gives "5,2;3,9", so a replaced pair moves to
    ''' the end.
    ''' </summary>
    Public Sub AddOption(ByVal inVal1 As Integer, ByVal inVal2 As Integer)
        RemoveOption(inVal1)

        Dim newOptLst() As SvrOpt = GetOptionList()

        Array.Resize(newOptLst, newOptLst.Length + 1)
        newOptLst(newOptLst.Length - 1) = New SvrOpt(inVal1, inVal2)
        SetFromList(newOptLst)
    End Sub

    ''' <summary>
    ''' Reads the list twice, once in ContainsOption and once here, and writes only when a match
    ''' exists. Every pair with that Val1 is dropped.
    ''' </summary>
    Public Sub RemoveOption(ByVal inVal1 As Integer)
        If ContainsOption(inVal1) Then

            Dim updOptLst() As SvrOpt = GetOptionList()
            Dim remainingOpts As New List(Of SvrOpt)

            For Each optItm As SvrOpt In updOptLst
                If Not optItm.Val1 = inVal1 Then
                    remainingOpts.Add(optItm)
                End If
            Next optItm
            SetFromList(remainingOpts.ToArray)
        End If
    End Sub

    Public Function ContainsOption(ByVal inVal1 As Integer) As Boolean
        Dim optList() As SvrOpt = GetOptionList()

        For Each optItm As SvrOpt In optList
            If optItm.Val1 = inVal1 Then
                Return True
            End If
        Next optItm

        Return False
    End Function

    Public Function GetOptionList() As SvrOpt()
        Return GetOptionListCol.ToArray
    End Function

#End Region

#Region " Private Methods "

    Public Function GetOptionListCol() As List(Of SvrOpt)
        ' Empty parts such as those in ";;" are skipped. A part without a comma gets Val2 0, so
        ' "7" becomes (7, 0). A part that is not an integer makes Convert.ToInt32 throw
        ' FormatException.
        Dim itmLst() As String = mOptions.ValStr(meOptionName).Split(New Char() {";"c})
        Dim rslLst As New List(Of SvrOpt)

        For Each itm As String In itmLst
            If itm.Length = 0 Then Continue For

            Dim val() As String = itm.Split(New Char() {","c})
            Dim toAdd As New SvrOpt

            toAdd.Val1 = Convert.ToInt32(val(0))
            If val.Length > 1 Then
                toAdd.Val2 = Convert.ToInt32(val(1))
            Else
                toAdd.Val2 = 0
            End If
            rslLst.Add(toAdd)
        Next itm

        Return rslLst
    End Function

    ''' <summary>
    ''' Example: (3,1) and (5,2) build ";3,1;5,2", and trimming the leading ";" stores "3,1;5,2"; an
    ''' empty list stores "".
    ''' </summary>
    Private Sub SetFromList(ByVal lst() As SvrOpt)
        Dim newStr As String = ""

        For Each svrOpt As SvrOpt In lst
            newStr &= ";" & svrOpt.Val1.ToString

            newStr &= "," & svrOpt.Val2.ToString
        Next svrOpt
        mOptions.ValStr(meOptionName) = newStr.Trim(";"c)
    End Sub

#End Region

End Class
