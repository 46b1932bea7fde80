Imports LngSelect.LocalisedControls
Imports INavOptions

''' <summary>
''' Links the language radio buttons and auto-login check box of a FormOptions to the stored
''' settings, writing back only edited values.
''' </summary>
Public Class SipGeneralTabPage
    Inherits TabPage
    Implements ISipOptionTabPage

    'Controls
    Private optGerman As SipOptRadioButton
    Private optEnglish As SipOptRadioButton
    Private chkAutoLogin As SipOptCheckBox

    ''' <summary>
    ''' Init must run before SaveOptions, because the fields stay empty until then.
    ''' </summary>
    Sub Init(optForm As FormOptions) Implements ISipOptionTabPage.Init
        optEnglish = optForm.optLngEnglish
        optGerman = optForm.optLngGerman
        chkAutoLogin = optForm.chkAutoLogin
        ' Runs after the three assignments because InitOptions reads the fields just taken from
        ' the form.
        InitOptions()
    End Sub

    Private Sub InitOptions()
        'lokale Systemsprache
        If ExtendedInterface.Default.Language.ToUpper().Trim() = "EN" Then
            ' The stored language is trimmed and upper-cased first, so " en " means English; any
            ' other value, empty included, gives German.
            optEnglish.SetIsChecked(True)
        Else
            optGerman.SetIsChecked(True)
        End If

        'wird nur lokal gemacht
        chkAutoLogin.Checked = ExtendedInterface.Default.AutoLogin
    End Sub

    Public Sub SaveOptions() Implements ISipOptionTabPage.SaveOptions
        ' von Benutzer gewünschte Sprache
        If (optGerman.IsChanged) Or optEnglish.IsChanged Then
            ' If neither button is checked, the stored language stays as it was.
            If optGerman.Checked Then
                ExtendedInterface.Default.Language = "DE"
            ElseIf optEnglish.Checked Then
                ExtendedInterface.Default.Language = "EN"
            End If
        End If

        If chkAutoLogin.IsChanged Then
            ' Written through the "autoLogin" key of SimpleInterface.Default, while InitOptions
            ' reads ExtendedInterface.Default.AutoLogin.
            SimpleInterface.Default.OptionBool("autoLogin") = chkAutoLogin.Checked
        End If
    End Sub
End Class
