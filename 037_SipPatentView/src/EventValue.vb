' Plain payload classes that carry data for named controls. Every class derives from EventValue,
' so each one carries the Control string next to its own public fields. Some fields are filled by
' constructors and others are set directly after creation. Reference-typed arguments such as
' dictionaries, byte arrays and images are stored as references and are not copied.
Imports IxsaLix.Controls.SipFlatTextBox
Imports DocDataDownload
Imports SipServerComm

Public Class EventValue
  ''' <summary>
  ''' This stays an empty string for subclasses whose constructors never set it, such as
  ''' FullTextChangeValue, ProgressValue and the classes that have no constructor.
  ''' </summary>
  Public Control As String = ""
End Class
Public Class TextChangeValue
  Inherits EventValue

  ''' <summary>
  ''' The two-argument form leaves Color at its default of black.
  ''' </summary>
  Public Sub New(inText As String, inCtrl As String)
    Text = inText
    Control = inCtrl
  End Sub

  Public Sub New(inText As String, inCtrl As String, inColor As Drawing.Color)
    Text = inText
    Control = inCtrl
    Color = inColor
  End Sub

  Public Text As String = ""
  Public Color As Drawing.Color = Drawing.Color.Black
  ''' <summary>
  ''' Each instance starts with its own empty LinkList, so AddLink never shares links between
  ''' values.
  ''' </summary>
  Public Links As New LinkList

  Public Sub AddLink(id As Long, txt As String)
    Links.Add(New Link(id, txt))
  End Sub

End Class
Public Class ListAddValue
  Inherits EventValue

  Public Sub New(inControl As String)
    Control = inControl
  End Sub
  ''' <summary>
  ''' The caller's dictionary is stored by reference, so later changes made through either reference
  ''' are visible in both places.
  ''' </summary>
  Public Sub New(inControl As String, inList As Dictionary(Of Long, String))
    Control = inControl
    List = inList
  End Sub
  Public Sub New(inControl As String, inList As Dictionary(Of Long, String), selItm As Long)
    Control = inControl
    List = inList
    Selected = selItm
  End Sub
  Public List As New Dictionary(Of Long, String)
  ''' <summary>
  ''' Selected stays -1 unless the three-argument constructor supplies a value.
  ''' </summary>
  Public Selected As Long = -1
  Public Sub Add(inId As Long, inVal As String)
    ' An id that is already present is ignored instead of raising the exception that
    ' Dictionary.Add would throw. For example, Add(5, "a") followed by Add(5, "b") keeps "a".
    If Not List.ContainsKey(inId) Then List.Add(inId, inVal)
  End Sub
End Class
Public Class DocNoValue
  Inherits EventValue
  Public Sub New(inControl As String, inDocNo As String, inLsText As String, inLsColor As Drawing.Color, inLs As LSType, inDocId As Long)
    Control = inControl
    FullDocNo = inDocNo
    LsText = inLsText
    LsColor = inLsColor
    Ls = inLs
    DocId = inDocId
  End Sub
  Public FullDocNo As String = ""
  Public LsText As String = ""
  Public LsColor As Drawing.Color = Drawing.Color.Black
  ''' <summary>
  ''' The enum field starts from 0 through an implicit conversion.
  ''' </summary>
  Public Ls As LSType = 0
  Public DocId As Long = 0
End Class
Public Class FullTextChangeValue
  Inherits EventValue
  Public Sub New(inFT As FullTextInfo)
    FullText = inFT
  End Sub
  ''' <summary>
  ''' The constructor replaces the initial instance, so passing Nothing leaves FullText as Nothing.
  ''' </summary>
  Public FullText As New FullTextInfo
End Class
Public Class PagesLoadedValue
  Inherits EventValue
  ''' <summary>
  ''' The jagged array is kept by reference together with the pgFrom and pgTo bounds exactly as they
  ''' were given.
  ''' </summary>
  Public Sub New(pgFrom As Integer, pgTo As Integer, img As Byte()())
    PageStart = pgFrom
    PageEnd = pgTo
    Pages = img
  End Sub
  Public Pages As Byte()()
  Public PageStart As Integer = 0
  Public PageEnd As Integer = 0
End Class
Public Class ImageChangeValue
  Inherits EventValue
  ''' <summary>
  ''' The page-only form leaves Image as Nothing and PageCount at -1.
  ''' </summary>
  Public Sub New(inPage As Long)
    Page = inPage
  End Sub
  Public Sub New(inImage As Byte(), inPage As Long, inPageCount As Long)
    Image = inImage
    Page = inPage
    PageCount = inPageCount
  End Sub
  Public Image As Byte()
  Public Page As Long = -1
  Public PageCount As Long = -1
End Class
Public Class ProgressValue
  Inherits EventValue
  Public Sub New(inVal As Integer, inMax As Integer, inIsCancelled As Boolean)
    Value = inVal
    Max = inMax
    ' One flag carries both failure and cancellation, so receivers cannot tell the two apart.
    IsFailedOrCancelled = inIsCancelled
  End Sub
  Public Value As Integer = 0
  Public Max As Integer = 0
  Public IsFailedOrCancelled As Boolean = False
End Class
Public Class SetPDFValue
  Inherits EventValue
  Public Sub New(inAct As Integer)
    Action = inAct
  End Sub
  Public Action As Integer = 0
End Class
Public Class DocNoIcoValue
  Inherits EventValue
  Public Sub New(inVal As Long, inIco As Drawing.Image, inText As String)
    Value = inVal
    Icon = inIco
    Text = inText
  End Sub
  Public Value As Long = -1
  Public Icon As Drawing.Image = Nothing
  Public Text As String = ""
End Class
Public Class SetMosaicZoomEnabledValue
  Inherits EventValue
  Public Sub New(isEnabled As Boolean)
    Enabled = isEnabled
  End Sub

  Public Enabled As Boolean = False
End Class
Public Class SetTransButtonValue
  Inherits EventValue
  Public Sub New(inAvailTrans As Dictionary(Of String, TranslationValue.AvailableTranslationStatus))
    AvailTrans = inAvailTrans
  End Sub
  Public AvailTrans As Dictionary(Of String, TranslationValue.AvailableTranslationStatus)
End Class
Public Class SetTransStatusValue
  Inherits EventValue
  Public Sub New(inStat As Boolean, inErrMsg As String, inDoc As String)
    Status = inStat
    ErrMsg = inErrMsg
    Doc = inDoc
  End Sub
  Public Status As Boolean
  Public ErrMsg As String
  Public Doc As String
End Class
Public Class SetDocCmtStatVal
  Inherits EventValue
  ''' <summary>
  ''' There is no constructor, so callers fill StatusList after creating the object.
  ''' </summary>
  Public StatusList As New List(Of Long)
End Class
Public Class SetHasLinkVal
  Inherits EventValue
  Public Sub New(inHasLink As Boolean)
    HasLink = inHasLink
  End Sub
  Public HasLink As Boolean = False
End Class
Public Class MemStatValue
  Inherits EventValue
  ''' <summary>
  ''' There is no constructor here either, so both flags are set directly after creation.
  ''' </summary>
  Public IsRead As Boolean = False
  Public IsNotRel As Boolean = False
End Class
