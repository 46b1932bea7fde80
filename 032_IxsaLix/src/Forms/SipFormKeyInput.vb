' Tracks which key is held on a control and all of its descendants, and raises an event when a
' registered key combination matches. The constructors and AddForm attach KeyDown, KeyUp and
' ControlAdded handlers recursively, so controls added later are hooked too. KeyDown stores the
' latest key data in mKeyData and checks it against every combination added with
' AddKeyCombination. KeyUp and Clear reset that state, so only the most recent key press counts.
Imports IxsaLix.Diagnostics
Imports System.Threading

Namespace Forms

Public Class SipFormKeyInput
    Private meParentForm As Control = Nothing

    Public Class KeyCombination
        Public Key1 As Keys = Keys.None
        Public Key2 As Keys = Keys.None

        Public Sub New(ByVal k1 As Keys, ByVal k2 As Keys)
            ' Keys.None becomes Integer.MaxValue, which IsKeyDown can never match because it
            ' compares against a value masked to 16 bits. A missing Key2 therefore means "no
            ' second key needed", while a missing Key1 makes the combination unmatchable.
            If k1 = Keys.None Then
                k1 = CType(Integer.MaxValue, Keys)
            End If
            If k2 = Keys.None Then
                k2 = CType(Integer.MaxValue, Keys)
            End If
            Key1 = k1
            Key2 = k2
        End Sub

    End Class

    'Konstruktor, der die Events der Controls auf dem Form an Routinen in diesem Modul zuweißt
    Public Sub New(ByVal inParentForm As Control)
        meParentForm = inParentForm
        'Eigenes Form
        SetEventHandlers(meParentForm)
        ' Controls auf Form
        SetKeyEvents(meParentForm.Controls)
    End Sub

    'Konstruktor, der die Events der Controls auf dem Form an Routinen in diesem Modul zuweißt
    Public Sub New(ByVal inParentForm As Form)
        meParentForm = inParentForm

        'Eigenes Form
        SetEventHandlers(meParentForm)
        ' Controls auf Form
        SetKeyEvents(meParentForm.Controls)
    End Sub

#Region " Private Variables "
    Public Event KeyCombinataionPressed(ByVal k As KeyCombination)
    Public Event KeyPressed(ByVal keyData As Keys)

    Private keyCombList As New List(Of KeyCombination)
    Private mKeyData As Keys = Keys.None

#End Region

#Region " Public Methods "
    Public Sub AddForm(ByVal inForm As Form)
        SetEventHandlers(inForm)
        SetKeyEvents(inForm.Controls)
    End Sub

    Public Function ContainsKey(ByVal k As KeyCombination) As Boolean
        ' Uses the same test as CheckCombination against the currently stored key state, but
        ' raises no event.
        Return (IsKeyDown(k.Key1) And (IsKeyDown(k.Key2) Or k.Key2 = CType(Integer.MaxValue, Keys)))
    End Function
#End Region

#Region " Private Methods "

    Private Sub SetKeyEvents(ByVal ctrlCol As Control.ControlCollection)
        For Each ctrl As Control In ctrlCol
            SetEventHandlers(ctrl)
            If ctrl.Controls.Count > 0 Then
                SetKeyEvents(ctrl.Controls)
            End If
        Next
    End Sub

    Private Sub ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs)
        SetEventHandlers(e.Control)
        SetKeyEvents(e.Control.Controls)
    End Sub

    Private Sub SetEventHandlers(ByVal ctrl As Control)
        ' Removing before adding keeps the handlers from being attached twice when the same
        ' control is registered again, for example through AddForm or ControlAdded.
        RemoveHandler ctrl.KeyDown, AddressOf KeyDown
        RemoveHandler ctrl.KeyUp, AddressOf KeyUp
        RemoveHandler ctrl.ControlAdded, AddressOf ControlAdded
        AddHandler ctrl.KeyDown, AddressOf KeyDown
        AddHandler ctrl.KeyUp, AddressOf KeyUp
        AddHandler ctrl.ControlAdded, AddressOf ControlAdded
    End Sub

    Private Function ConvertKeyData(ByVal k As Keys) As Keys
        ' Only these exact values are collapsed to the modifier flags. Combined values such as S
        ' with Control pass through unchanged.
        If k = Keys.LControlKey Or k = Keys.RControlKey Or k = Keys.ControlKey Or k = Keys.Control Then
            k = Keys.Control
        End If
        If k = Keys.LMenu Or k = Keys.Menu Or k = Keys.Alt Then
            k = Keys.Alt
        End If
        Return k
    End Function

    Private Sub KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Any key release sets this back to Keys.None, so a combination matches only while the
        ' pressed key data is still the latest.
        mKeyData = ConvertKeyData(e.KeyData)

        If CheckCombination(mKeyData) Then
            e.SuppressKeyPress = True
        End If
    End Sub


    Private Sub KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        mKeyData = Keys.None
    End Sub

    Public Sub Clear()
        mKeyData = Keys.None
    End Sub

    Private Function CheckCombination(ByVal key As Keys) As Boolean
        Dim HandleKey As Boolean = False
        If (keyCombList.Count > 0) Then
            ' Only the first matching combination fires. Its event is raised on a new thread, so
            ' handlers run off the UI thread and must marshal any UI work themselves.
            For Each keyComb As KeyCombination In keyCombList
                If (IsKeyDown(keyComb.Key1) And (IsKeyDown(keyComb.Key2) Or keyComb.Key2 = CType(Integer.MaxValue, Keys))) Then
                    HandleKey = True
                    Dim th As New System.Threading.Thread(AddressOf RaiseCombinataonEvent)
                    th.Start(keyComb)
                    Exit For
                End If
            Next
        End If
        Return HandleKey
    End Function

    Private Function IsKeyDown(ByVal inKey As Keys) As Boolean
        Dim key As Keys = ConvertKeyData(inKey)

        ' For the combination (Control, S) and Ctrl+S pressed, mKeyData is S Or Control. The
        ' Control bit test succeeds, and masking with KeyCode gives S, so both keys count as down.
        If (key = Keys.Control Or key = Keys.Shift Or key = Keys.Alt) Then
            Return ((mKeyData And key) = key)
        Else
            Dim keyTemp As Keys = (mKeyData And Keys.KeyCode)
            Return (key = keyTemp)
        End If
    End Function

#Region " Raise Events "

    Private Sub RaiseCombinataonEvent(ByVal k As KeyCombination)
        Try
            RaiseEvent KeyCombinataionPressed(k)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub RaiseKeyDownEvent(ByVal keyData As Keys)
        RaiseEvent KeyPressed(keyData)
    End Sub
#End Region

#End Region

#Region " Public Methods "
    Public Sub AddKeyCombination(ByVal k As KeyCombination)
        keyCombList.Add(k)
    End Sub
#End Region

End Class
End Namespace
