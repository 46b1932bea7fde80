' Reflection helpers that copy an object, list its property and field values, test one value, and
' round-trip those values through a flat XML string. GetValueList is the common base:
' HasFieldValue searches its result and ToXML serialises it. FromXML reads that XML back into an
' existing instance, converting each text value by the current type of the target member. Clone
' uses the runtime's shallow copy, while Clone2 builds a new instance and copies readable values
' member by member.
Imports System
Imports system.Reflection

Public Class Objects
    ''' <summary>
    ''' One entry from GetValueList: the member name, its value at the time of reading, and whether
    ''' it came from a property or a field.
    ''' </summary>
    Public Class ObjectAttribute
        Public Name As String
        Public Value As Object
        Public isProperty As Boolean
    End Class

    Public Shared Function Clone(ByVal inObject As Object) As Object
        Dim otype As Type

        otype = inObject.GetType
        Dim oFlags = (BindingFlags.IgnoreCase Or _
                  BindingFlags.Instance Or _
                  BindingFlags.NonPublic Or _
                  BindingFlags.Public Or _
                  BindingFlags.InvokeMethod)

        ' MemberwiseClone is protected on Object, so NonPublic is needed to reach it and
        ' IgnoreCase lets the lowercase name match. The copy is shallow, so reference members
        ' point at the same objects as the source.
        Return otype.InvokeMember("memberwiseclone", oFlags, Nothing, inObject, Nothing)
    End Function

    Public Shared Function Clone2(ByVal inObject As Object) As Object
        Dim oFlags As BindingFlags = BindingFlags.Instance _
                Or BindingFlags.Public _
                Or BindingFlags.NonPublic
        Dim oType As Type = inObject.GetType
        Dim oProperties As PropertyInfo() = oType.GetProperties(oFlags)
        Dim oFields As FieldInfo() = oType.GetFields(oFlags)
        ' The type must have a public parameterless constructor; otherwise Activator throws and
        ' the exception leaves Clone2 before anything is copied.
        Dim oInstance As Object = Activator.CreateInstance(oType)
        Dim oPropertyInfo As PropertyInfo
        Dim oType2 As Type = oInstance.GetType

        Dim oValue As Object

        ' Properties
        For Each oPropertyInfo In oProperties
            Try
                If oPropertyInfo.CanRead Then
                    ' oType2 is the same type as oType, so this finds the same property, and only
                    ' properties with a setter are copied.
                    Dim writeProp As PropertyInfo = oType2.GetProperty(oPropertyInfo.Name, oFlags)
                    If writeProp IsNot Nothing AndAlso writeProp.CanWrite Then
                        oValue = oPropertyInfo.GetValue(inObject, Nothing)
                        ' Nothing values are skipped, so those members keep whatever the
                        ' constructor gave the new instance.
                        If oValue IsNot Nothing Then writeProp.SetValue(oInstance, oValue, Nothing)
                    End If
                End If
            Catch ex As Exception
                ' A member that fails is logged and skipped, and copying continues with the rest.
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        Next

        ' Fields
        For Each oFieldInfo As FieldInfo In oFields
            Try
                oValue = oFieldInfo.GetValue(inObject)
                ' Private fields are included, such as the backing fields of properties, so a
                ' value can be written once through its property and again through its field.
                If oValue IsNot Nothing Then oInstance.GetType().GetField(oFieldInfo.Name, oFlags).SetValue(oInstance, oValue)
            Catch ex As Exception
                Diagnostics.ErrorReporting.ReportError(ex)
            End Try
        Next

        ' Return the cloned object.
        Return oInstance
    End Function

    ''' <summary>
    ''' True for Nothing; otherwise the result comes from HasFieldValue.
    ''' </summary>
    Public Shared Function IsNullOrFieldValue(ByVal inObject As Object, ByVal inFieldName As String, ByVal inFieldValue As Object) As Boolean
        Dim res As Boolean = False
        If inObject Is Nothing Then
            res = True
        Else
            res = HasFieldValue(inObject, inFieldName, inFieldValue)

        End If

        Return res
    End Function

    Public Shared Function HasFieldValue(ByVal inObject As Object, ByVal inFieldName As String, ByVal inFieldValue As Object) As Boolean
        Dim res As Boolean = False
        Dim lList As Hashtable = Objects.GetValueList(inObject)
        Dim myItem As DictionaryEntry
        For Each myItem In lList
            ' The name match ignores case and trims the requested name, e.g. ("count ", 3) matches
            ' a member Count holding 3. The values are compared with late-bound =.
            If myItem.Key.ToString.ToLower.Equals(inFieldName.Trim.ToLower) AndAlso
                (CType(myItem.Value, ObjectAttribute)).Value = inFieldValue Then
                res = True
                Exit For
            End If
        Next

        Return res

    End Function

    Public Shared Function GetValueList(ByVal inObject As Object) As Hashtable
        Dim res As New Hashtable
        Dim oFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim oType As Type = inObject.GetType

        Dim oProperties As PropertyInfo() = oType.GetProperties(oFlags)
        Dim oFields As FieldInfo() = oType.GetFields(oFlags)

        Dim oAttribute As ObjectAttribute
        For Each oPropertyInfo As PropertyInfo In oProperties
            If oPropertyInfo.CanRead Then
                oAttribute = New ObjectAttribute()
                oAttribute.Name = oPropertyInfo.Name
                ' Properties that take index parameters cannot be read without arguments, and
                ' reading one throws out of GetValueList.
                oAttribute.Value = oPropertyInfo.GetValue(inObject, Nothing)
                oAttribute.isProperty = True

                ' Hashtable keys are case-sensitive, so members named Name and name are both kept;
                ' adding the same exact name twice would throw.
                res.Add(oPropertyInfo.Name, oAttribute)
            End If
        Next

        ' Fields
        For Each oFieldInfo As FieldInfo In oFields
            oAttribute = New ObjectAttribute()
            oAttribute.Name = oFieldInfo.Name
            oAttribute.Value = oFieldInfo.GetValue(inObject)
            oAttribute.isProperty = False
            res.Add(oFieldInfo.Name, oAttribute)
        Next

        Return res
    End Function

    Public Shared Function ToXML(ByVal iObject As Object) As String
        Dim lList As Hashtable = Objects.GetValueList(iObject)
        Dim myItem As DictionaryEntry
        Dim res As String

        ' The root element records the full type name, but FromXML ignores it and uses the target
        ' object's own type.
        res = "<Object type='" & iObject.GetType.ToString & "'>"
        For Each myItem In lList
            If Not (myItem.Key Is Nothing Or myItem.Value Is Nothing) Then
                ' Members holding Nothing are left out, so FromXML leaves those members unchanged.
                If (CType(myItem.Value, ObjectAttribute)).Value IsNot Nothing Then

                    res = res & "<"
                    res += myItem.Key
                    res = res & " isProperty='" & CType(myItem.Value, ObjectAttribute).isProperty.ToString & "'"
                    res &= ">"

                    ' Values are written as ToString text passed through FormatToNonXML, while
                    ' member names become element names unchanged.
                    res &= (Data.XML.Manager.FormatToNonXML((CType(myItem.Value, ObjectAttribute)).Value.ToString))

                    res += "</" + myItem.Key + ">"
                End If
            End If
        Next

        res &= "</Object>"

        Return res
    End Function

    Public Shared Function FromXML(ByVal inObject As Object, ByVal iXML As String) As Object
        Dim xmlDoc1 As Xml.XmlDocument = New Xml.XmlDocument()
        Dim oFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or _
            BindingFlags.Public Or BindingFlags.NonPublic
        Dim value As Object

        Dim oType As Type
        Try
            If Not inObject Is Nothing Then
                oType = inObject.GetType()

                xmlDoc1.LoadXml(iXML)
                ' The Object element must be the document's first node, which is the form ToXML
                ' produces.
                For Each node As Xml.XmlNode In xmlDoc1.FirstChild.ChildNodes

                    If Convert.ToBoolean(node.Attributes("isProperty").Value) Then
                        ' The member's current value decides the conversion. A member now holding
                        ' Nothing, or of a type ConvertValue does not handle, yields Nothing and
                        ' is not set.
                        value = Objects.ConvertValue(node.InnerText, oType.GetProperty(node.Name, oFlags).GetValue(inObject, Nothing))
                        If value IsNot Nothing Then oType.GetProperty(node.Name, oFlags).SetValue(inObject, value, Nothing)
                    Else
                        value = Objects.ConvertValue(node.InnerText, oType.GetField(node.Name, oFlags).GetValue(inObject))
                        If value IsNot Nothing Then oType.GetField(node.Name, oFlags).SetValue(inObject, value)
                    End If
                Next

            End If

            Return inObject
        Catch ex As Exception
            ' Bad XML, a missing isProperty attribute or an unknown member name all end here and
            ' return Nothing. Members set before the failure stay changed.
            IxsaLix.Diagnostics.ErrorReporting.ReportError(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Converts by the runtime type of the sample value: Int16, Int32, Int64, String, Boolean or
    ''' DateTime, with Nothing for anything else. For example, "42" with a target of Int32 7 gives
    ''' 42.
    ''' </summary>
    Private Shared Function ConvertValue(ByVal inValue As Object, ByVal inTargetValue As Object) As Object
        Dim res As Object = Nothing

        If TypeOf (inTargetValue) Is Int16 Then
            res = Convert.ToInt16(inValue)
        ElseIf TypeOf (inTargetValue) Is Int32 Then
            res = Convert.ToInt32(inValue)
        ElseIf TypeOf (inTargetValue) Is Int64 Then
            res = Convert.ToInt64(inValue)
        ElseIf TypeOf (inTargetValue) Is String Then
            res = inValue.ToString
        ElseIf TypeOf (inTargetValue) Is Boolean Then
            res = Convert.ToBoolean(inValue)
        ElseIf TypeOf (inTargetValue) Is DateTime Then
            res = Convert.ToDateTime(inValue)
        End If

        Return res
    End Function

End Class
