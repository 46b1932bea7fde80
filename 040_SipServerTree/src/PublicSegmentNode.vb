' Represents one public segment as a tree node: it holds the segment's server fields, keeps the
' node text in step with its name, family count and progress flag, and picks its icons.
' FromSipServerSegment builds a node from a SipServerSegment, sets its font and icons, and greys
' it out in assign mode when the permission is too low. ToSipServerSegment copies the fields back
' into a new SipServerSegment.
Imports System.Drawing
Imports System.Windows.Forms
Imports SipServerComm
Imports System.Collections.Generic
Imports IxsaLix
Imports IxsaLix.Controls

Public Class PublicSegmentNode
    Inherits SipTreeNode

    Public SegmentId As Int64
    Public ParentId As Int64
    Public Pms As Int64
    Public LastModUserId As Int64
    Public LastModTime As DateTime
    Public Comment As String
    Public Description As String
    Public FilterId As Long
    Public SearchId As Long
    Public IsObservated As Boolean
    Public IsGarbageCollector As Boolean
    Public IsTopLevel As Boolean
    Public ChildNodes As Dictionary(Of Long, PublicSegmentNode)
    Public IsMyFolder As Boolean

    Public ReadOnly Property IsLocal() As Boolean
        Get
            ' Ids below 100000000 count as local, so 99999999 is local and 100000000 is not.
            Return (SegmentId < 100000000L)
        End Get
    End Property

    Public Property SegmentText() As String
        Get
            Return meSegmentText
        End Get
        Set(ByVal value As String)
            ' Each name change rebuilds Text, so the visible label always follows SegmentText.
            meSegmentText = value

            SetNodeText()
        End Set
    End Property
    Private meSegmentText As String


    Public Property FamilyCount() As Int64
        Get
            Return meFamilyCount
        End Get
        Set(ByVal value As Int64)
            meFamilyCount = value

            ' A negative count is stored as zero, so setting -3 shows "Name (0)".
            If meFamilyCount < 0 Then
                meFamilyCount = 0
            End If

            SetNodeText()
        End Set
    End Property
    Private meFamilyCount As Int64

    Private meIsProgress As Boolean
    ''' <summary>
    ''' The flag only changes the label; SetNodeText adds or drops the trailing dots.
    ''' </summary>
    Public Sub SetProgress(val As Boolean)
        meIsProgress = val

        SetNodeText()
    End Sub

    Public Function IsStandard() As Boolean
        Return (Glob.Options.DefaultPublicSegment = SegmentId)
    End Function

    Public Function HasFilter() As Boolean
        Return (FilterId > 0)
    End Function

    Public Function HasSearch() As Boolean
        Return (SearchId > 0)
    End Function

    Private Sub SetNodeText()
        ' With SegmentText "Inbox", FamilyCount 12 and progress on, Text becomes "Inbox (12) . .
        ' .". Both property setters call this, so the label is rebuilt whenever either value
        ' changes.
        Dim txt As String = String.Format("{0} ({1})", SegmentText, FamilyCount)
        If meIsProgress Then
            txt &= " . . ."
        End If
        Me.Text = txt
    End Sub

    ''' <summary>
    ''' Pms, IsTopLevel and ChildNodes are not copied into the result.
    ''' </summary>
    Public Function ToSipServerSegment() As SipServerSegment
        Dim res As New SipServerSegment
        res.Id = Me.SegmentId
        res.Name = Me.SegmentText
        res.ParId = Me.ParentId
        res.FamilyCount = Me.FamilyCount
        res.LastModUserId = Me.LastModUserId
        res.LastModTime = Me.LastModTime
        res.Description = Me.Description
        res.Comment = Me.Comment
        res.FilterId = Me.FilterId
        res.SearchId = Me.SearchId
        res.IsGarbageCollector = Me.IsGarbageCollector
        res.IsObservated = Me.IsObservated
        res.IsMyFolder = Me.IsMyFolder
        Return res
    End Function

    ''' <summary>
    ''' Fields are filled before UpdateIconIndexes, because NodeIconIndex is given the node itself
    ''' and reads its state. While SegmentText is set, FamilyCount is still zero, so the label reads
    ''' "(0)" until FamilyCount is assigned.
    ''' </summary>
    Public Shared Function FromSipServerSegment(ByVal inSgt As SipServerSegment, ByVal parCtrl As Control, ByVal isAssign As Boolean) As PublicSegmentNode
        Dim res As New PublicSegmentNode

        res.SegmentId = inSgt.Id
        res.SegmentText = inSgt.Name
        ' A folder with IsMyFolder set always gets Coordinator permission, whatever Pms the server
        ' sent. IIf evaluates both branches before the Int64 cast.
        res.Pms = CType(IIf(inSgt.IsMyFolder, SegmentPermission.Coordinator, inSgt.Pms), Int64)
        res.ParentId = inSgt.ParId
        res.FamilyCount = inSgt.FamilyCount
        res.LastModUserId = inSgt.LastModUserId
        res.LastModTime = inSgt.LastModTime
        res.Comment = inSgt.Comment
        res.Description = inSgt.Description
        res.FilterId = inSgt.FilterId
        res.SearchId = inSgt.SearchId
        res.IsObservated = inSgt.IsObservated
        res.IsGarbageCollector = inSgt.IsGarbageCollector
        res.IsMyFolder = inSgt.IsMyFolder
        res.DrawSmallPoint = False
        res.Font = parCtrl.Font
        res.UpdateIconIndexes(isAssign)
        ' Only in assign mode is a node whose permission is below Assign drawn in gray.
        If res.Pms < SegmentPermission.Assign And isAssign Then
            res.SetSegmentColor(Color.Gray)
        End If

        Return res
    End Function

    ''' <summary>
    ''' The three indexes are kept so that callers can switch icons later through SetIconIndex. The
    ''' node starts on the standard one.
    ''' </summary>
    Public Sub UpdateIconIndexes(isAssign As Boolean)
        Dim ni As New NodeIconIndex(isAssign, Me)
        Me.AssignIconIndex = ni.AssignIconIndex
        Me.DeAssignIconIndex = ni.DeAssignIconIndex
        Me.StdIconIndex = ni.StdIndex

        SetIconIndex(StdIconIndex)
    End Sub

    ''' <summary>
    ''' Setting both indexes keeps the icon the same when the node is selected.
    ''' </summary>
    Public Sub SetIconIndex(ByVal inIdx As Integer)
        ImageIndex = inIdx
        SelectedImageIndex = inIdx
    End Sub
    Public Property AssignIconIndex As Integer
        Get
            Return meAssignIconIndex
        End Get
        Set(ByVal value As Integer)
            meAssignIconIndex = value
        End Set
    End Property
    Private meAssignIconIndex As Integer
    Public Property DeAssignIconIndex As Integer
        Get
            Return meDeAssignIconIndex
        End Get
        Set(ByVal value As Integer)
            meDeAssignIconIndex = value
        End Set
    End Property
    Private meDeAssignIconIndex As Integer

    Public Property StdIconIndex As Integer
        Get
            Return meStdIconIndex
        End Get
        Set(ByVal value As Integer)
            meStdIconIndex = value
        End Set
    End Property
    Private meStdIconIndex As Integer

    Public Sub LockClick(isLock As Boolean)
        ' Locking stores the current ForeColor in meOrgForeColor before any recolouring.
        meClickLocked = isLock
        If isLock Then
            meOrgForeColor = ForeColor
        Else
            If meOrgForeColor.A > 0 Then
            End If
        End If
    End Sub

    Public Sub SetSegmentColor(ByVal inClr As Color)
        ' SetForeColor is called only when the colour actually changes, and it is given the node's
        ' current visibility.
        If ForeColor <> inClr Then
            SetForeColor(inClr, IsVisible)
        End If
    End Sub

    Public ReadOnly Property ClickLocked As Boolean
        Get
            Return meClickLocked
        End Get
    End Property
    Private meClickLocked As Boolean
    Private meOrgForeColor As Color
End Class
