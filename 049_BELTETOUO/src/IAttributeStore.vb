''' <summary>
''' Lets an object expose named attributes through one call that both reads and writes them: the
''' object's GetAttributes passes each of its fields ByRef to SetAttribute, and the store decides
''' whether to copy the value out or overwrite it. AttributeStore collects values into a dictionary
''' while Read is True and writes stored values back when Read is False. AttributeChanger overwrites
''' only the one attribute it was built for. Because every store is driven by the same GetAttributes
''' pass, reading and writing follow a single list of names.
''' </summary>
Public Interface IAttributeStore
    Sub SetAttribute(attributeName As String, ByRef attributeValue As Object)
    Sub SetAttribute(attributeName As String, ByRef attributeValue As String)
    Sub SetAttribute(attributeName As String, ByRef attributeValue As Boolean)
    Sub SetAttribute(attributeName As String, ByRef attributeValue As Short)
    Sub SetAttribute(attributeName As String, ByRef attributeValue As Integer)
    Sub SetAttribute(attributeName As String, ByRef attributeValue As Long)
End Interface


''' <summary>
''' Overwrites only the attribute whose name matches the one given at construction; every other
''' SetAttribute call leaves its ByRef value untouched, so one GetAttributes pass changes at most
''' that one field.
''' </summary>
Public Class AttributeChanger
    Implements IAttributeStore

    Protected m_attributeName As String
    Protected m_newVal As Object

    Public Sub New(attributeName As String, newval As Object)
        m_attributeName = attributeName
        m_newVal = newval

    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Boolean) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            ' m_newVal is converted to the parameter's type on assignment, so a value that cannot
            ' convert, such as non-numeric text into an Integer, throws here.
            attributeValue = m_newVal
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Integer) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            attributeValue = m_newVal
        End If

    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Long) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            attributeValue = m_newVal
        End If

    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Object) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            attributeValue = m_newVal
        End If

    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Short) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            attributeValue = m_newVal
        End If

    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As String) Implements IAttributeStore.SetAttribute
        If m_attributeName = attributeName Then
            attributeValue = m_newVal
        End If

    End Sub
End Class


''' <summary>
''' Dual-mode store: with Read True, each SetAttribute records the value under its name; with Read
''' False, each one copies the recorded value back into the caller's variable.
''' </summary>
Public Class AttributeStore
    Implements IAttributeStore
    Protected m_read As Boolean = True
    Protected m_attributes As New Dictionary(Of String, Object)
    Public Sub New()


    End Sub

    Public Property Read As Boolean
        Get
            Return m_read
        End Get
        Set(value As Boolean)
            m_read = value
        End Set
    End Property


    ''' <summary>
    ''' Returns Nothing for a name that was never recorded instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Attribute(attributeName As String) As Object
        Get
            If m_attributes.ContainsKey(attributeName) Then
                Return m_attributes(attributeName)
            End If
            Return Nothing
        End Get

    End Property

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Boolean) Implements IAttributeStore.SetAttribute
        If m_read Then
            ' Dictionary.Add throws if the same name is reported twice, so one store instance can
            ' be filled by only a single GetAttributes pass.
            m_attributes.Add(attributeName, attributeValue)
        Else
            ' In write-back mode, a name absent from the dictionary throws KeyNotFoundException.
            attributeValue = CBool(m_attributes(attributeName))
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Integer) Implements IAttributeStore.SetAttribute
        If m_read Then
            m_attributes.Add(attributeName, attributeValue)
        Else
            attributeValue = CInt(m_attributes(attributeName))
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Long) Implements IAttributeStore.SetAttribute
        If m_read Then
            m_attributes.Add(attributeName, attributeValue)
        Else
            attributeValue = CLng(m_attributes(attributeName))
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Object) Implements IAttributeStore.SetAttribute
        If m_read Then
            m_attributes.Add(attributeName, attributeValue)
        Else
            attributeValue = m_attributes(attributeName)
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As Short) Implements IAttributeStore.SetAttribute
        If m_read Then
            m_attributes.Add(attributeName, attributeValue)
        Else
            attributeValue = CShort(m_attributes(attributeName))
        End If
    End Sub

    Public Sub SetAttribute(attributeName As String, ByRef attributeValue As String) Implements IAttributeStore.SetAttribute
        If m_read Then
            m_attributes.Add(attributeName, attributeValue)
        Else
            attributeValue = CStr(m_attributes(attributeName))
        End If
    End Sub

End Class
