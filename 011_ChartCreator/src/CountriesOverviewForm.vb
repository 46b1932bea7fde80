''' <summary>
''' Dialog that lists countries with checkboxes for choosing which ones go into the chart.
''' CountriesAnalyse fills its grid lstTopCc and reads the checkbox column after the dialog closes
''' with OK.
''' </summary>
Public Class CountriesOverviewForm

  Private _isSelAll As Boolean = False

  Public Sub New()

    ' 이 호출은 디자이너에 필요합니다.
    InitializeComponent()

    ' InitializeComponent() 호출 뒤에 초기화 코드를 추가하세요.
    Text = LngSelect.LocalisationDb.GetLng(2777)
  End Sub

  Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click

    DialogResult = System.Windows.Forms.DialogResult.OK
    Close()

  End Sub

  Private Sub CountryOverviewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' The icon is cloned so the form keeps its own copy, and the handle made by GetHicon is then
    ' released with DestroyIcon.
    Dim hIcon As IntPtr = My.Resources.chart_pie.GetHicon
    Using tmpIcon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
      Me.Icon = CType(tmpIcon.Clone(), System.Drawing.Icon)
    End Using
    IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)

  End Sub

  ''' <summary>
  ''' The button toggles: the first click checks every row and the next unchecks every row. The flag
  ''' ignores boxes the user changed by hand.
  ''' </summary>
  Private Sub btnSelAll_Click(sender As Object, e As EventArgs) Handles btnSelAll.Click
    If Not _isSelAll Then
      For Each r As IxsaLix.Controls.SipViewRow In lstTopCc.Rows
        r.Cells(0).Value = True
      Next
      _isSelAll = True
    Else
      For Each r As IxsaLix.Controls.SipViewRow In lstTopCc.Rows
        r.Cells(0).Value = False
      Next
      _isSelAll = False
    End If
  End Sub
End Class
