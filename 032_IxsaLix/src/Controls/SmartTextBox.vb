Imports IxsaLix.Tools.Text

Namespace Controls
''' <summary>
''' This class represents a standard autodropdown textbox that sorts out singular words in the text value
''' and provides a dropdown context menu with the items that fit the current word.
''' To customize the behviour of the GetMatchItems string method you can overide the CompareStrings method
''' with your individual string compare method.
''' </summary>
''' <remarks></remarks>
Public Class SmartTextBox
    Inherits BaseSmartTextBox

    ''' <summary>
    ''' ItemList is the underlying container that holds the strings for auto-dropdown on string at a time.
    ''' </summary>
    ''' <remarks></remarks>
    Public ItemList As Object

    ''' <summary>
    ''' The GetDropDownItems method will return an array of strings that reflects the correct search words for
    ''' the textbox input. inText is the word to be searched for in ItemList
    ''' </summary>
    ''' <param name="inText">The input string.</param>
    ''' <returns>An array of strings.</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetDropDownItems(ByVal inText As Object) As String()

        Return GetMatchItems(inText)

    End Function

    ''' <summary>
    ''' CompareStrings is used to compare to strings s1 with s2 in GetMatchItems routine.
    ''' Overide this method to change the behaviour of GetMatchItems, e.g. searching for
    ''' a certain part of s1 that contains s2.
    ''' </summary>
    ''' <param name="s1">The String af ItemList to be compared.</param>
    ''' <param name="s2">The String to comare s1 with.</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Protected Overridable Function CompareStrings(ByRef s1 As String, ByRef s2 As String) As Boolean

        ' This is a case-insensitive prefix match. An empty s2 matches every item, so a forced
        ' drop with no word lists the first entries.
        If s1.StartsWith(s2, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' GetMatchItems returns the collection of strings that could be appended to the string inText.
    ''' </summary>
    ''' <param name="inText">The string inText is the pre-string for the autoselection in ItemList.</param>
    ''' <returns>Returns an array of strings.</returns>
    ''' <remarks></remarks>
    Private Function GetMatchItems(ByVal inText As String) As String()

        ' With no match, itmList stays a single Nothing element, which ShowDropDown skips.
        Dim itmList(0) As String
        Dim retList(0) As String
        Dim itmCnt As Integer = 0

        ' ItemList must enumerate strings and is read on the lookup thread, so it should not
        ' change while a lookup runs. If it is Nothing, this throws, and ShowDropDownAsync reports
        ' it.
        For Each s As String In ItemList
            If CompareStrings(s, inText) = True Then
                itmCnt += 1
                Array.Resize(itmList, itmCnt)
                itmList(itmCnt - 1) = s
            End If
        Next

        ' Array vorsortieren
        SortStringList(itmList)

        ' Array beschneiden
        For itmCnt = 0 To itmList.Length - 1
            ' Indexes 0 to 20 are copied, so at most 21 items are returned.
            If itmCnt > 20 Then Exit For
            Array.Resize(retList, itmCnt + 1)
            retList(itmCnt) = itmList(itmCnt)
        Next

        Return retList

    End Function

End Class
End Namespace
