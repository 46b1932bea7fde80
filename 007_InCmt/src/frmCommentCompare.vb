''' <summary>
''' Shows a patent's local and server comment side by side. The user keeps one of them or an
''' edited text (ok), leaves the patent for the next merge (later), or stops the merge (break).
''' </summary>
Public Class frmCommentCompare

    Public Enum ReturnType
        later
        ok
        break
    End Enum

    ''' <summary>
    ''' The answer; closing the window counts as later.
    ''' </summary>
    Public ret As ReturnType = ReturnType.later
    ''' <summary>
    ''' The comment to keep; read after an ok answer.
    ''' </summary>
    Public svrCmt As String

    Private mCmp As DocumentCompareType

    Public Sub New(ByVal cmpTyp As DocumentCompareType)
        InitializeComponent()

        mCmp = cmpTyp
        svrCmt = cmpTyp.svrCmt
        lblDoc.Text = cmpTyp.cc & " " & cmpTyp.docNo & " - " & cmpTyp.title
        txtLcl.Text = cmpTyp.lclCmt
        lblSvr.Text = "Server comment (" & cmpTyp.usrName & ", " & cmpTyp.lMod.ToString() & ")"
        txtSvr.Text = cmpTyp.svrCmt
        txtNew.Text = cmpTyp.svrCmt
    End Sub

    Private Sub btnTakeLcl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTakeLcl.Click
        txtNew.Text = mCmp.lclCmt
    End Sub

    Private Sub btnTakeSvr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTakeSvr.Click
        txtNew.Text = mCmp.svrCmt
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        svrCmt = txtNew.Text
        ret = ReturnType.ok
        Close()
    End Sub

    Private Sub btnLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLater.Click
        ret = ReturnType.later
        Close()
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ret = ReturnType.break
        Close()
    End Sub

End Class
