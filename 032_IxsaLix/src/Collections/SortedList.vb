Imports System.Reflection

Namespace Collections
    ''' <summary>
    ''' Sorts the objects of a list by one of their properties or public fields, named by
    ''' attributeName, and walks through them with First, Next and Last. The AttributeType says
    ''' how the values are compared: Int and Integer as whole numbers, attDateTime as dates, prop
    ''' and PropertyName by the value's own comparison. Objects with the same value keep their
    ''' order from the list.
    ''' </summary>
    Public Class SortedList

        Public Enum AttributeType
            prop = 0
            PropertyName = 1
            Int = 2
            [Integer] = 3
            attDateTime = 4
        End Enum

        Private meItems As New List(Of Object)
        Private mePosition As Integer = -1

        Public Sub New(ByVal list As IEnumerable, ByVal attributeName As String, ByVal attType As AttributeType)
            Dim keyed As New List(Of KeyValuePair(Of Object, Object))
            For Each obj As Object In list
                keyed.Add(New KeyValuePair(Of Object, Object)(GetSortValue(obj, attributeName, attType), obj))
            Next
            ' OrderBy is a stable sort, so equal values stay in list order.
            For Each kv As KeyValuePair(Of Object, Object) In keyed.OrderBy(Function(k) k.Key, Comparer(Of Object).Default)
                meItems.Add(kv.Value)
            Next
        End Sub

        Private Shared Function GetSortValue(ByVal obj As Object, ByVal attributeName As String, ByVal attType As AttributeType) As Object
            Dim value As Object = Nothing
            If obj IsNot Nothing Then
                Dim t As Type = obj.GetType()
                Dim p As PropertyInfo = t.GetProperty(attributeName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If p IsNot Nothing Then
                    value = p.GetValue(obj, Nothing)
                Else
                    Dim f As FieldInfo = t.GetField(attributeName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                    If f Is Nothing Then
                        Throw New ArgumentException("'" & attributeName & "' is no property or field of " & t.FullName)
                    End If
                    value = f.GetValue(obj)
                End If
            End If
            If value Is Nothing Then Return Nothing
            Select Case attType
                Case AttributeType.Int, AttributeType.Integer
                    Return CLng(value)
                Case AttributeType.attDateTime
                    Return CDate(value)
                Case Else
                    Return value
            End Select
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return meItems.Count
            End Get
        End Property

        ''' <summary>
        ''' The object with the smallest value, or Nothing for an empty list. Next continues from
        ''' here.
        ''' </summary>
        Public ReadOnly Property First() As Object
            Get
                mePosition = 0
                Return GetCurrent()
            End Get
        End Property

        ''' <summary>
        ''' The object after the one last returned, or Nothing after the end.
        ''' </summary>
        Public ReadOnly Property [Next]() As Object
            Get
                If mePosition < meItems.Count Then mePosition += 1
                Return GetCurrent()
            End Get
        End Property

        Public ReadOnly Property Last() As Object
            Get
                mePosition = meItems.Count - 1
                Return GetCurrent()
            End Get
        End Property

        Private Function GetCurrent() As Object
            If mePosition >= 0 And mePosition < meItems.Count Then
                Return meItems(mePosition)
            End If
            Return Nothing
        End Function

    End Class
End Namespace
