Imports IxsaLix.Types
Imports System.Windows.Forms
''' <summary>
''' Entry point. One builder per mode is created on first use and reused, so later calls refresh the
''' same form.
''' </summary>
Public Class Itf

    'Global declarations
    WithEvents tpApAutoClassBuildr As TopAppBuilderAutoClass
    WithEvents tpApUserClassBuildr As TopAppBuilderUserClass
    ''' <summary>
    ''' There are separate events so the caller can tell which mode the picked categories came from.
    ''' </summary>
    Public Event addSipClsToSearch(ByVal lst As Dictionary(Of Long, String))
    Public Event addUsrClsToSearch(ByVal lst As Dictionary(Of Long, String))

    ''' <summary>
    ''' this constructor has been added so that the owner form can be passed in from the calling form.
    ''' this is so that the generated form (forrmTpAppAutoClass) will make use of this in its constructor for 
    ''' setting focus after loaded etc.
    ''' 
    ''' this constructor has been modified from the default to include the multi-viewpoint "owner" argument
    ''' this is so that multiple SIP window structures can be run at the same time (as they might in the 
    ''' future with VPMDI enabled) - it turns out that without doing this we would have a situation where they 
    ''' would almost all try to make themselves owner of a window that is in fact only present in one of them.
    ''' </summary> 
    ''' <remarks></remarks>
    Public Sub New(ByVal owner As IWin32Window)
        'let my Glob know who opened this
        Glob.own = owner
    End Sub


    ''' <summary>
    ''' User and tab id go into the single shared Glob, so each call overwrites them for both modes.
    ''' </summary>
    Public Sub start(ByVal usr As IxsaLix.Types.User, ByVal svrTabId As Long, ByVal useUserClass As Boolean)
        Glob.User = usr
        Glob.serverTabId = svrTabId
        If useUserClass Then
            StartUserClassification()
        Else
            StartAutomaticClassification()
        End If
    End Sub

    Private Sub StartUserClassification()

        If tpApUserClassBuildr Is Nothing Then
            tpApUserClassBuildr = New TopAppBuilderUserClass
        End If
        Me.tpApUserClassBuildr.Start()

    End Sub

    Private Sub StartAutomaticClassification()

        If tpApAutoClassBuildr Is Nothing Then
            tpApAutoClassBuildr = New TopAppBuilderAutoClass
        End If

        ' 100 is the most entries requested, the same as Start's default.
        Me.tpApAutoClassBuildr.Start(100)

    End Sub
    Private Sub addSipClsToSrch(ByVal lst As Dictionary(Of Long, String)) Handles tpApAutoClassBuildr.AddToSearch
        RaiseEvent addSipClsToSearch(lst)
    End Sub
    Private Sub addUsrClsToSrch(ByVal lst As Dictionary(Of Long, String)) Handles tpApUserClassBuildr.AddToSearch
        RaiseEvent addUsrClsToSearch(lst)
    End Sub

    Public Sub refreshAutoClass(ByVal svrTabId As Long)
        'set up the global values needed 
        'we can then go ahead and rebuild the list / form 
        If tpApAutoClassBuildr Is Nothing Then
            tpApAutoClassBuildr = New TopAppBuilderAutoClass
        End If
        ' Only the tab id changes. Glob.User stays as set by the last start call.
        Glob.serverTabId = svrTabId
        tpApAutoClassBuildr.Start(100)

    End Sub

    ''' <summary>
    ''' Returns False until the automatic mode has been started once.
    ''' </summary>
    ReadOnly Property isAutoClassVisible() As Boolean
        Get
            If tpApAutoClassBuildr Is Nothing Then Return False
            If Not tpApAutoClassBuildr.isVisible Then Return False
            Return True
        End Get
    End Property

    'UserClass
    Public Sub RefreshUserClass(ByVal svrTabId As Long)
        'set up the global values needed 
        'we can then go ahead and rebuild the list / form 
        If tpApUserClassBuildr Is Nothing Then
            tpApUserClassBuildr = New TopAppBuilderUserClass
        End If
        Glob.serverTabId = svrTabId
        tpApUserClassBuildr.Start()

    End Sub

    ReadOnly Property isUserClassVisible() As Boolean
        Get
            If tpApUserClassBuildr Is Nothing Then Return False
            If Not tpApUserClassBuildr.isVisible Then Return False
            Return True
        End Get
    End Property

End Class
