''' <summary>
''' A tab page of FormOptions: Init takes the form's controls and shows the stored options,
''' SaveOptions stores what was changed.
''' </summary>
Public Interface ISipOptionTabPage
    Sub Init(optForm As FormOptions)
    Sub SaveOptions()
End Interface
