' Declares the designer half of a form class built on SipSimpleForm, holding the state its views
' share: family members keyed by Long, the current document and member ids, scroll position,
' per-column sort orders, handlers, translation lookups and several status flags. Five public
' events let outside code react to the form. The constructor calls InitializeComponent first, so
' the controls exist before other code touches them.
Imports IxsaLix.Common
Imports IxsaLix
Imports IxsaLix.Controls
Imports IxsaLix.Forms
Imports IxsaLix.Threading
Imports IxsaLix.FileTunneling
Imports DocDataDownload
Imports SIPFamilyChart
Imports SIPCitationTree
Imports SIPImageDownload
Imports SipServerComm
Imports SIPSearchEngCommon.Common
Imports LngSelect
Imports LngSelect.LocalisedControls
Imports MagazineViewClient
Imports CommentHistory
Imports IPCSelect
Imports NavSelect
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPatentView
    Inherits IxsaLix.Forms.SipSimpleForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend LoadingCircleTrans As WPFCommon.LoadingCircle
    ''' <summary>
    ''' With WithEvents, any Handles clauses on these fields move to the new object each time the
    ''' field is reassigned.
    ''' </summary>
    Friend WithEvents picImage As IxsaLix.Controls.MultipageImage
    Friend WithEvents picMosaic As IxsaLix.Controls.MosaicView

    ''' <summary>
    ''' Public events whose delegate types set the handler signatures; subscribers attach with
    ''' AddHandler or Handles.
    ''' </summary>
    Public Event ButtonClick As ButtonClickEventHandler
    Public Event SearchButtonClick As SearchButtonClickEventHandler
    Public Event PatentChange As PatentChangeEventHandler
    Public Event StartCleverSearch As StartCleverSearchEventHandler
    Public Event MemStatChanged As MemStatChangedEventHandler

    Private tMnuBackground As SipControlBackGround

    Private toolTipLs As New ToolTip()
    Private m_testcnt As Long = 0

    Private meUpldOptLockObj As New Object

    Private meFormBigFig As FormBigFigure = Nothing

    ''' <summary>
    ''' Starts empty for each form instance; keys are Long values.
    ''' </summary>
    Private meFamily As New Dictionary(Of Long, SipPatentMember)
    Private meDocId As Long = 0
    Private meMemId As Long = 0
    Private meScrollPos As Long = 0
    Private mSortOrder As New Dictionary(Of Integer, SortOrder)

    Private meViewHandlerID As Integer = 0
    Private meViewHandler As ViewHandler = Nothing
    Private meFullTextHandler As FullTextHandler = Nothing
    Private meFullText As New FullTextInfo

    ''' <summary>
    ''' Created together with the form, so these event sources exist before InitializeComponent
    ''' runs.
    ''' </summary>
    Private WithEvents chart As New SIPFamilyChart.Itf
    Private WithEvents citTree As New SIPCitationTree.Itf
    ''' <summary>
    ''' Starts as Nothing, so no WithEvents handlers fire until an object is assigned.
    ''' </summary>
    Private WithEvents mDocNoMenu As IxsaLix.Controls.SipContextMenu = Nothing
    Private WithEvents btnShowAllImgBtn As IxsaLix.Controls.ToolStripButtonControl = Nothing
    Private meClickHandler As New MultipleCallHandler

    ''' <summary>
    ''' These flags all start False and noSplitSave starts True.
    ''' </summary>
    Private meFormLoadReady As Boolean = False
    Private meDocCmtStatLoaded As Boolean = False
    Private meStatList As DocCmtStatusList
    Private meDocCmtChanged As Boolean = False
    Private meAddFldChanged As Boolean = False
    Private meLastSortCol As Column = Column.Doc
    Private noSplitSave As Boolean = True
    Private meViewId As Long = 0

    Private meFormTranslation As FormTranslation = Nothing
    Private meLngLst As New Dictionary(Of Long, String)
    Private meAvailTranslation As New Dictionary(Of String, TranslationValue.AvailableTranslationStatus)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the call comes from the finalizer, and managed components
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In the Finally block, the base class still disposes even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
