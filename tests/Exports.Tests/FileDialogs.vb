Imports System.Reflection

''' <summary>
''' A user's answer to the framework's file and folder dialogs (Mono's own WinForms dialogs: a form
''' that holds its dialog object), given on the UI thread while the dialog is shown.
''' </summary>
Public Module FileDialogs

    Private Function DialogOf(ByVal f As Form) As CommonDialog
        Dim fld As FieldInfo = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fld Is Nothing Then Return Nothing
        Return TryCast(fld.GetValue(f), CommonDialog)
    End Function

    Private Function Member(Of T)(ByVal dlg As CommonDialog, ByVal name As String) As T
        Dim tp As Type = dlg.GetType()
        While tp IsNot Nothing
            Dim fld As FieldInfo = tp.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            If fld IsNot Nothing Then Return CType(fld.GetValue(dlg), T)
            tp = tp.BaseType
        End While
        Return Nothing
    End Function

    ''' <summary>Types the file name into a shown save dialog and clicks Save.</summary>
    Public Function SavingAs(ByVal path As String) As Timer
        Return InternServer.Answering(Function(f) TypeOf DialogOf(f) Is SaveFileDialog,
                                      Sub(f)
                                          Dim dlg As CommonDialog = DialogOf(f)
                                          Member(Of ComboBox)(dlg, "fileNameComboBox").Text = path
                                          Member(Of Button)(dlg, "openSaveButton").PerformClick()
                                      End Sub)
    End Function

    ''' <summary>Picks the folder in a shown folder dialog and clicks OK.</summary>
    Public Function ChoosingFolder(ByVal path As String) As Timer
        Return InternServer.Answering(Function(f) TypeOf DialogOf(f) Is FolderBrowserDialog,
                                      Sub(f)
                                          Dim dlg As FolderBrowserDialog = CType(DialogOf(f), FolderBrowserDialog)
                                          dlg.SelectedPath = path
                                          Member(Of Button)(dlg, "okButton").PerformClick()
                                      End Sub)
    End Function

End Module
