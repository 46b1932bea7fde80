''' <summary>
''' An option control that records whether the user changed it and reports each change through
''' OptionChange.
''' </summary>
Public Interface ISipOptionsControl
    Event OptionChange(addr As Object)
    ReadOnly Property IsChanged As Boolean
    Sub SetIsChanged(isChanged As Boolean)
End Interface
