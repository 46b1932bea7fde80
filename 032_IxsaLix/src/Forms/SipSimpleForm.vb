Imports IxsaLix.Diagnostics

Namespace Forms
''' <summary>
''' Base form of the library's and the program's windows. It passes key combinations added with
''' AddKeyCombination on as KeyCombinataionPressed (through SipFormKeyInput, so handlers run on
''' another thread), can keep its window out of Dispose when closed (DoNotUnloadOnClose), and
''' remembers its bounds in the registry under RegistyName while RememberPosition is on.
''' </summary>
Public Class SipSimpleForm
    Inherits Form

#Region "Private Variables"
    Public Event KeyCombinataionPressed(ByVal k As SipFormKeyInput.KeyCombination)

    Private WithEvents meKeyInput As SipFormKeyInput
    Private meRegistyName As String = ""
    Private meRememberPosition As Boolean = True
    Private meDoNotUnloadOnClose As Boolean = False
    Private meKill As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        ' Controls added later by InitializeComponent are hooked through ControlAdded.
        meKeyInput = New SipFormKeyInput(Me)
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Name of the registry value holding the window bounds. Empty keeps nothing.
    ''' </summary>
    Public Property RegistyName() As String
        Get
            Return meRegistyName
        End Get
        Set(ByVal value As String)
            meRegistyName = value
        End Set
    End Property

    Public Property RememberPosition() As Boolean
        Get
            Return meRememberPosition
        End Get
        Set(ByVal value As Boolean)
            meRememberPosition = value
        End Set
    End Property

    ''' <summary>
    ''' When set, closing the window by the user only hides it, so it can be shown again. Hide(True)
    ''' still closes it.
    ''' </summary>
    Public Property DoNotUnloadOnClose() As Boolean
        Get
            Return meDoNotUnloadOnClose
        End Get
        Set(ByVal value As Boolean)
            meDoNotUnloadOnClose = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Creates the window handle before the form is shown, so Invoke works on it at once.
    ''' </summary>
    Public Shadows Sub CreateHandle()
        MyBase.CreateHandle()
    End Sub

    Public Sub AddKeyCombination(ByVal k As SipFormKeyInput.KeyCombination)
        meKeyInput.AddKeyCombination(k)
    End Sub

    ''' <summary>
    ''' Hides the window; with kill set it is closed instead.
    ''' </summary>
    Public Overloads Sub Hide(ByVal kill As Boolean)
        If kill Then
            meKill = True
            Me.Close()
        Else
            Me.Hide()
        End If
    End Sub
#End Region

#Region "Private Methods"
    Private Sub meKeyInput_KeyCombinataionPressed(ByVal k As SipFormKeyInput.KeyCombination) Handles meKeyInput.KeyCombinataionPressed
        RaiseEvent KeyCombinataionPressed(k)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        LoadPosition()
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        SavePosition()
        If meDoNotUnloadOnClose And Not meKill And Not e.Cancel And e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
        meKill = False
    End Sub

    ''' <summary>
    ''' The bounds are kept as "left;top;width;height", e.g. "100;50;640;480".
    ''' </summary>
    Private Sub SavePosition()
        If Not meRememberPosition Or meRegistyName = "" Then Return
        If Me.WindowState <> FormWindowState.Normal Then Return
        Try
            Dim b As Rectangle = Me.Bounds
            Registry.SaveSetting(Registry.Classes.CURRENT_USER, meRegistyName, b.Left & ";" & b.Top & ";" & b.Width & ";" & b.Height)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub LoadPosition()
        If Not meRememberPosition Or meRegistyName = "" Then Return
        Try
            Dim val As String = Registry.GetSetting(Registry.Classes.CURRENT_USER, meRegistyName)
            If val Is Nothing OrElse val = "" Then Return
            Dim parts() As String = val.Split(";"c)
            If parts.Length <> 4 Then Return
            Dim b As New Rectangle(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
            ' Bounds that are no longer on any screen (a monitor removed) are not restored.
            For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
                If s.WorkingArea.IntersectsWith(b) Then
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Bounds = b
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub
#End Region

End Class
End Namespace
