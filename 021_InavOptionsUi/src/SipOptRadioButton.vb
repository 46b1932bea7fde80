Imports LngSelect.LocalisedControls

''' <summary>
''' Radio button whose IsChanged flag records user edits, while programmatic changes through
''' SetIsChecked leave the flag alone.
''' </summary>
Public Class SipOptRadioButton
    Inherits RadioButton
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

    ''' <summary>
    ''' With AutoCheck on, checking this button unchecks its siblings. Their events are not
    ''' suppressed, so those siblings get marked changed.
    ''' </summary>
    Public Sub SetIsChecked(isChecked As Boolean)
        ' The flag must be set before Checked is assigned, because the base event runs during
        ' the assignment.
        mNoCheckEvent = True
        Checked = isChecked
        mNoCheckEvent = False
    End Sub

    Private Sub SipOptRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles MyBase.CheckedChanged
        'nur wenn der Radiobutton gecheckt oder ungecheckt wurde; unterdrückt bei manueller Einstellung den Event; 
        'nicht aber wenn dieser Control von einem anderen auf unchecked gesetzt wird
        If Not mNoCheckEvent Then
            SetChanged()
            RaiseEvent CheckedChanged(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' IsChanged stays true until SetIsChanged clears it, even if the user reverts.
    ''' </summary>
    Private Sub SetChanged()
        mChanged = True
        RaiseEvent OptionChange(Me)
    End Sub
End Class
