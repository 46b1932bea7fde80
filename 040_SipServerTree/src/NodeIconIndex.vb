''' <summary>
''' Maps a node's flags to an image index; StdIndex only returns 0, 1 and 4 to 10.
''' </summary>
Public Class NodeIconIndex
    ' Daten aufbereiten, welcher Eintrag angezeigt wird.
    Private mNode As PublicSegmentNode
    ''' <summary>
    ''' Only the constructor sets this. When it is True, StdIndex never reads mNode, so the node is
    ''' dereferenced only for non-assign trees.
    ''' </summary>
    Private mAssign As Boolean = False

    Public Sub New(ByVal isAssign As Boolean, ByVal inNode As PublicSegmentNode)
        mNode = inNode
        mAssign = isAssign
    End Sub

    ReadOnly Property StdIndex() As Integer
        Get
            ' Every branch below overwrites this starting value. Normal is kept here only as the
            ' initial value.
            Dim iconImgIdx As Integer = Me.Normal

            ' Assign trees show one icon for every node, whatever its flags.
            If Me.mAssign = True Then
                iconImgIdx = Me.AssignIconIndex
            Else
                ' So much for the character of the image
                If mNode.IsStandard = True And mNode.IsObservated = True And mNode.HasSearch = True Then
                    iconImgIdx = Me.StandardObservatedHasSearch
                ElseIf mNode.IsStandard = True And mNode.HasSearch = True Then
                    iconImgIdx = Me.StandardHasSearch
                ElseIf mNode.IsStandard = True And mNode.IsObservated = True Then
                    iconImgIdx = Me.StandardObservated
                ElseIf mNode.HasSearch = True And mNode.IsObservated = True Then
                    iconImgIdx = Me.ObservatedHasSearch
                ElseIf mNode.HasSearch = True Then
                    iconImgIdx = Me.HasSearch
                ElseIf mNode.IsObservated = True Then
                    iconImgIdx = Me.Observated
                ElseIf mNode.IsStandard = True Then
                    iconImgIdx = Me.Standard
                Else
                    iconImgIdx = Me.Normal
                End If
            End If

            Return iconImgIdx
        End Get
    End Property

    ''' <summary>
    ''' These values are fixed positions; reordering the images means changing them here.
    ''' </summary>
    ReadOnly Property Normal() As Integer
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property AssignIconIndex() As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Index 2 belongs to this property, and no property in this class returns 3.
    ''' </summary>
    ReadOnly Property DeAssignIconIndex() As Integer
        Get
            Return 2
        End Get
    End Property

    ReadOnly Property Standard() As Integer
        Get
            Return 4
        End Get
    End Property

    ReadOnly Property Observated() As Integer
        Get
            Return 5
        End Get
    End Property

    ReadOnly Property HasSearch() As Integer
        Get
            Return 6
        End Get
    End Property

    ''' <summary>
    ''' These indices are not a bit sum of the single-flag values (4, 5, 6), so each combination
    ''' needs its own property.
    ''' </summary>
    ReadOnly Property ObservatedHasSearch() As Integer
        Get
            Return 7
        End Get
    End Property

    ReadOnly Property StandardObservated() As Integer
        Get
            Return 8
        End Get
    End Property

    ReadOnly Property StandardHasSearch() As Integer
        Get
            Return 9
        End Get
    End Property

    ReadOnly Property StandardObservatedHasSearch() As Integer
        Get
            Return 10
        End Get
    End Property
End Class
