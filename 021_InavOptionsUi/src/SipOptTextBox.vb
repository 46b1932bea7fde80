''' <summary>
''' Text box whose IsChanged flag records edits, while text set through SetText leaves the flag
''' alone.
''' </summary>
Public Class SipOptTextBox
    Inherits TextBox
    Implements ISipOptionsControl

    ''' <summary>
    ''' Hides the base TextChanged. This one fires only for text set outside SetText.
    ''' </summary>
    Public Event TextChanged(sender As Object, e As EventArgs)
    Public Event OptionChange(addr As Object) Implements ISipOptionsControl.OptionChange
    Private mChanged As Boolean = False
    Private mNoCheckEvent As Boolean = False
    ''' <summary>
    ''' Ist die Option verändert worden?
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsChanged As Boolean Implements ISipOptionsControl.IsChanged
        Get
            Return mChanged
        End Get
    End Property
    ''' <summary>
    ''' Setzt den Zustand:
    ''' True: Option wurde verändert (Wechsel der Einstellung)
    ''' False: Option wurde nicht verändert (kein Wechsel)
    ''' </summary>
    ''' <param name="isChanged"></param>
    ''' <remarks></remarks>
    Public Sub SetIsChanged(isChanged As Boolean) Implements ISipOptionsControl.SetIsChanged
        mChanged = isChanged
    End Sub

    ''' <summary>
    ''' Direct assignments to Text, such as a drag-drop, still mark the box changed. Only this
    ''' method avoids that.
    ''' </summary>
    Public Sub SetText(inText As String)
        mNoCheckEvent = True
        Text = inText
        mNoCheckEvent = False
    End Sub


    Private Sub SipOptTextBox_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
        If Not mNoCheckEvent Then
            SetChanged()
            RaiseEvent TextChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' IsChanged stays true until SetIsChanged clears it, even if the text is restored.
    ''' </summary>
    Private Sub SetChanged()
        mChanged = True
        RaiseEvent OptionChange(Me)
    End Sub
End Class
