Imports System.Windows.Input
Imports WPFCommon

''' <summary>
''' View model of FormAddSegment: the name of the new folder and whether it is member based. The
''' caller adds the folder under its segment once the window is closed with IsOK set.
''' </summary>
Public Class FormAddSegmentModelView
   Inherits WPFCommon.BaseViewModel

#Region "Variables"

   Private meIsOK As Boolean = False
   Private meName As String = ""
   Private meIsMemberbased As Boolean = False
   Private meClose As Action

#End Region ' Variables

#Region "Properties"

   Public ReadOnly Property Title As String
      Get
         Return Glob(1633)
      End Get
   End Property

   Public Property Name As String
      Get
         Return meName
      End Get
      Set(ByVal value As String)
         meName = value
         OnPropertyChanged("Name")
      End Set
   End Property

   Public Property IsMemberbased As Boolean
      Get
         Return meIsMemberbased
      End Get
      Set(ByVal value As Boolean)
         meIsMemberbased = value
         OnPropertyChanged("IsMemberbased")
      End Set
   End Property

   ''' <summary>
   ''' Stays False unless OK runs with a name, so a window closed any other way reads as a cancel.
   ''' </summary>
   Public ReadOnly Property IsOK As Boolean
      Get
         Return meIsOK
      End Get
   End Property

   Public Property CloseAction() As Action
      Get
         Return meClose
      End Get
      Set(ByVal value As Action)
         meClose = value
      End Set
   End Property

#Region "Commandos"

   Private meOkCommand As ICommand
   Public ReadOnly Property OkCommand() As ICommand
      Get
         If meOkCommand Is Nothing Then
            meOkCommand = New RelayCommand(AddressOf OK)
         End If
         Return meOkCommand
      End Get
   End Property

   Private meCancelCommand As ICommand
   Public ReadOnly Property CancelCommand() As ICommand
      Get
         If meCancelCommand Is Nothing Then
            meCancelCommand = New RelayCommand(AddressOf Cancel)
         End If
         Return meCancelCommand
      End Get
   End Property

#End Region ' Commandos

#End Region ' Properties

#Region "Methods"

   ''' <summary>
   ''' A folder under a member-based folder starts member based. inParent is the folder the new
   ''' one goes under.
   ''' </summary>
   Public Sub New(ByVal isMemBased As Boolean, ByVal inParent As Segment)
      meIsMemberbased = isMemBased
   End Sub

   ''' <summary>
   ''' A name of blanks only counts as no name, and the window closes as a cancel.
   ''' </summary>
   Private Sub OK()
      meIsOK = (meName IsNot Nothing AndAlso meName.Trim.Length > 0)
      If meIsOK Then meName = meName.Trim
      meClose.Invoke()
   End Sub

   Private Sub Cancel()
      meIsOK = False
      meClose.Invoke()
   End Sub

#End Region ' Methods

End Class
