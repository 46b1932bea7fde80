Imports LngSelect.LocalisedControls

''' <summary>
''' Check box whose IsChanged flag records user edits, while programmatic changes through
''' SetIsChecked leave the flag alone.
''' </summary>
Public Class SipOptCheckBox
    Inherits CheckBox
    Implements ISipOptionsControl

    Public Event OptionChange(addr As Object) Implements ISipOptionsControl.OptionChange
    ''' <summary>
    ''' Hides the base CheckedChanged. This one fires only when Checked changes outside
    ''' SetIsChecked.
    ''' </summary>
    Public Event CheckedChanged(sender As Object, e As EventArgs)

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

    Public Sub SetIsChecked(isChecked As Boolean)
        ' The flag must be set before Checked is assigned, because the base event runs during
        ' the assignment.
        mNoCheckEvent = True
        Checked = isChecked
        mNoCheckEvent = False
    End Sub

    Private Sub SipOptCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles MyBase.CheckedChanged
        If Not mNoCheckEvent Then
            SetChanged()
            RaiseEvent CheckedChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' IsChanged stays true even if the user toggles back. Only SetIsChanged clears it.
    ''' </summary>
    Private Sub SetChanged()
        mChanged = True
        RaiseEvent OptionChange(Me)
    End Sub
End Class
