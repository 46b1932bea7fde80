' Hosts column headers and shares the free horizontal space among the headers whose info has
' DynamicResize set. First the widths of all other child controls are summed. The remainder is
' split evenly among the dynamic columns, with each column kept at or above its MinWidth. This
' layout runs when the panel resizes, when any header's splitter is released, and when
' PerformColumnResize is called. It then raises ColumnResize with the column infos after their
' Width fields have been synced from the controls.
Namespace Controls
    Public Class SipListColumnPanel
        Inherits Panel

        Public Sub New()
        End Sub

        Public Event ColumnResize(ByVal ci() As SipColumnInfo)

        Public Sub PerformColumnResize()
            ResizeColumns()
        End Sub

        Public Overloads Sub Add(ByVal ci As SipColumnInfo)
            ' Routes through the header overload so the splitter handler is attached to the new
            ' header as well.
            Add(New SipListColumnHeader(ci))
        End Sub

        Public Overloads Sub Add(ByVal col As SipListColumnHeader)
            Controls.Add(col)
            ' After this, releasing a header's splitter re-runs the shared layout.
            AddHandler col.SplitterMoved, AddressOf Column_SplitterMoved
        End Sub

        ''' <summary>
        ''' Dragging a fixed column changes the summed fixed width, so the dynamic columns grow or
        ''' shrink to absorb the change. A dragged dynamic column is reset to the even share.
        ''' </summary>
        Private Sub Column_SplitterMoved()
            ResizeColumns()
        End Sub

        Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
            MyBase.OnResize(eventargs)
            ResizeColumns()
        End Sub

        Private Sub ResizeColumns()
            Dim resizeCol() As SipListColumnHeader = GetDynamicColumns()
            ' GetWidth leaves the dynamic columns out, so freeWidth is the space available for
            ' them.
            Dim freeWidth As Integer = Width - GetWidth()
            ' With less than 30 pixels free or no dynamic columns, widths stay unchanged and no
            ' ColumnResize event is raised.
            If freeWidth < 30 Or resizeCol.Length = 0 Then Exit Sub 'just abort the resize

            ' The Double result is rounded to the nearest even number at halves. For example, 301
            ' free pixels over 2 columns gives 150.5, which becomes 150.
            Dim lstColWidth As Integer = CType(freeWidth / resizeCol.Length, Integer)
            For Each col As SipListColumnHeader In resizeCol
                If col.ColumnInfo.MinWidth <= lstColWidth Then
                    col.Width = lstColWidth
                Else
                    col.Width = col.ColumnInfo.MinWidth
                End If
            Next
            RaiseEvent ColumnResize(GetColumnInfos())
        End Sub

        Private Function GetWidth() As Integer
            Dim retSum As Integer = 0
            For Each col As Control In Controls
                Dim useCtrl As Boolean = True
                ' Child controls that are not headers are counted as fixed width too.
                If TypeOf col Is SipListColumnHeader AndAlso (CType(col, SipListColumnHeader)).ColumnInfo.DynamicResize Then useCtrl = False

                If useCtrl Then
                    retSum += col.Width
                End If
            Next
            Return retSum
        End Function

        Public Function GetDynamicColumns() As SipListColumnHeader()
            Dim retCols As New List(Of SipListColumnHeader)
            For Each col As Control In Controls
                If TypeOf col Is SipListColumnHeader AndAlso (CType(col, SipListColumnHeader)).ColumnInfo.DynamicResize Then retCols.Add(CType(col, SipListColumnHeader))
            Next
            Return retCols.ToArray
        End Function
        Public Function GetColumnInfos() As SipColumnInfo()
            Dim retCols As New List(Of SipColumnInfo)
            For Each col As Control In Controls
                If TypeOf col Is SipListColumnHeader Then
                    ' This writes the live control width into the shared info object, so the infos
                    ' in the event match the current layout.
                    CType(col, SipListColumnHeader).ColumnInfo.Width = col.Width
                    retCols.Add(CType(col, SipListColumnHeader).ColumnInfo)
                End If
            Next
            Return retCols.ToArray
        End Function

    End Class

End Namespace
