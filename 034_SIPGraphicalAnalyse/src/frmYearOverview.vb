' Shows the country list with a checkbox in column 0 and raises `okClicked` or `ExcelExport` for
' its owner to handle. The space key and a select-all button toggle those checkboxes.
Imports LngSelect
Imports IxsaLix.Controls
Imports IxsaLix.Types.Analyse

Public Class frmYearOverview
    ''' <summary>
    ''' The state of the select-all toggle; checking single rows does not change it.
    ''' </summary>
    Private mIsSelAll As Boolean = False
    Event okClicked()
    Event ExcelExport()

    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.Text = LocalisationDb.GetLng(2777)

        ' `GetHicon` creates an unmanaged handle, so the icon is cloned before that handle is
        ' destroyed.
        Dim hIcon As IntPtr = My.Resources.diagram4.GetHicon
        Using tmpIcon As Icon = Icon.FromHandle(hIcon)
            Me.Icon = CType(tmpIcon.Clone(), Icon)
        End Using
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        RaiseEvent okClicked()
    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click
        RaiseEvent ExcelExport()
    End Sub

    Private Sub lstTopCc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstTopCc.KeyPress

        ' Space (char 32) flips the checkbox of every selected row.
        If Not e.KeyChar <> Convert.ToChar(32) Then

            For Each row As SipViewRow In Me.lstTopCc.Rows
                If row.Selected Then
                    If row.Cells(0).Value = False Then
                        row.Cells(0).Value = True
                    Else : row.Cells(0).Value = False
                    End If
                End If
            Next

        End If

    End Sub

    Private Sub btnSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelAll.Click

        ' Alternate clicks check all rows and then uncheck all rows.
        If Not mIsSelAll Then

            For Each row As SipViewRow In Me.lstTopCc.Rows
                row.Cells(0).Value = True
            Next

            mIsSelAll = True
        Else
            For Each row As SipViewRow In Me.lstTopCc.Rows
                row.Cells(0).Value = False
            Next

            mIsSelAll = False
        End If
    End Sub

End Class
