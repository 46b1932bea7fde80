' A dialog where the user picks a target language and which document parts to machine-translate.
' The combo box lists the display names from the language dictionary. SetAvailTrans must be called
' before the form loads, because loading selects the first language. Each language change disables
' the parts already available in that language and pre-checks one default part.
Option Explicit On
Option Strict On
Imports DocDataDownload
Imports LngSelect
Imports IxsaLix

Public Class FormTranslation
    Dim _lngLst As Dictionary(Of Long, String) = Nothing
    ''' <summary>
    ''' Keyed by language display name, the same strings shown in the combo box; a True flag means
    ''' that part already exists.
    ''' </summary>
    Dim _availTrans As Dictionary(Of String, TranslationValue.AvailableTranslationStatus) = Nothing

    Public Sub New(ByVal inLngLst As Dictionary(Of Long, String))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _lngLst = inLngLst
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = ExtendedInterface.MachineTranslation
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub SetAvailTrans(ByVal inAvailTrans As Dictionary(Of String, TranslationValue.AvailableTranslationStatus))
        _availTrans = inAvailTrans
    End Sub

    Private Sub FormTranslation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitLanguages()
        chkTitle.Checked = False
        chkAbst.Checked = False
        chkClaim.Checked = False
        chkDsc.Checked = False
        ' The list was just refilled, so the selection moves from -1 to 0 and the change handler
        ' runs; at least one language is required.
        cmbLng.SelectedIndex = 0
    End Sub

    Private Sub InitLanguages()
        Dim inLng As Long
        cmbLng.Items.Clear()
        For Each inLng In _lngLst.Keys
            cmbLng.Items.Add(_lngLst(inLng))
        Next
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub cmbLng_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLng.SelectedIndexChanged

        Dim selLng As String = CStr(cmbLng.Items(cmbLng.SelectedIndex))
        Dim key As String
        chkTitle.Enabled = True
        chkAbst.Enabled = True
        chkClaim.Enabled = True
        chkDsc.Enabled = True
        chkTitle.Checked = False
        chkAbst.Checked = False
        chkClaim.Checked = False
        chkDsc.Checked = False
        ' Without availability data, every part stays enabled.
        If Not _availTrans Is Nothing Then
            For Each key In _availTrans.Keys
                If key = selLng Then
                    chkTitle.Enabled = Not _availTrans(key).Title
                    chkAbst.Enabled = Not _availTrans(key).Abst
                    chkClaim.Enabled = Not _availTrans(key).Clm
                    chkDsc.Enabled = Not _availTrans(key).Dsc
                End If
            Next
        End If
        
        ' Picks the first enabled part among abstract, claims and description; the title is never
        ' pre-checked. For example, if the abstract exists but the claims do not, only claims is
        ' checked.
        If chkAbst.Enabled Then chkAbst.Checked = True
        If chkClaim.Enabled And Not chkAbst.Enabled Then chkClaim.Checked = True
        If chkDsc.Enabled And Not chkAbst.Enabled And Not chkClaim.Enabled Then chkDsc.Checked = True

    End Sub
    Public Function GetTranslationLanguage() As String
        ' Returns the display name, not the dictionary's Long key.
        GetTranslationLanguage = CStr(cmbLng.Items(cmbLng.SelectedIndex))
    End Function



End Class
