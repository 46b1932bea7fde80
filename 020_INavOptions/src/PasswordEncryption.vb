''' <summary>
''' encrypts and decrypts stings for passwords
''' </summary>
''' <remarks></remarks>
Public Class PasswordEncryption

    ''' <summary>
    ''' encrypts the string based on the dateTime
    ''' </summary>
    ''' <param name="inString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Encrypt(ByVal inString As String) As String
        ' Each character becomes a pair: the character shifted down by a random step, followed by
        ' that step as a digit. GetRandom returns 2 to 9, and Random.Next excludes its upper
        ' bound, so the step is 1 to 8 and always a single digit, which Decrypt relies on.
        ' Example: 'A' (65) with step 3 gives '>' (62) then "3", i.e. ">3". The same input
        ' encrypts differently from call to call.
        Dim encryptChar As Char
        Dim encryptLst() As Char = inString.ToCharArray
        Dim encryptStepSize As Long = 0
        Dim encryptDiff As Integer = 0
        Dim encryptCounter As Integer = 0
        Dim ranGen As New Random
        Dim encryptSb As New Text.StringBuilder()

        For encryptCounter = 0 To encryptLst.Length - 1
            encryptChar = encryptLst(encryptCounter)

            encryptStepSize = ranGen.Next(1, GetRandom)
            encryptDiff = Convert.ToInt32(encryptChar) - encryptStepSize

            encryptChar = Convert.ToChar(encryptDiff)
            encryptSb.Append(encryptChar.ToString & encryptStepSize.ToString)
        Next
        Return encryptSb.ToString
    End Function

    ''' <summary>
    ''' decrypts the string based on the dateTime
    ''' </summary>
    ''' <param name="inString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Decrypt(ByVal inString As String) As String
        Dim encryptStepSize As Integer = 0
        Dim encryptChar As Char
        Dim encryptLst As Char() = inString.ToCharArray()
        Dim encryptCounter As Integer = 0
        Dim isFirst As Boolean = True
        Dim cFirst As Char
        Dim encryptSb As New Text.StringBuilder()
        ' Reads the input two characters at a time: the first is kept, and the second is parsed as
        ' a digit and added back, so ">3" gives 62 + 3 = 65, 'A'. An unpaired final character is
        ' dropped.
        For encryptCounter = 0 To encryptLst.Length - 1
            encryptChar = encryptLst(encryptCounter)
            If isFirst Then
                isFirst = False
                cFirst = encryptChar
            Else
                isFirst = True
                encryptStepSize = Convert.ToInt32(cFirst) + Convert.ToInt32(encryptChar.ToString)
                encryptChar = Convert.ToChar(encryptStepSize)
                encryptSb.Append(encryptChar)
            End If
        Next
        Return encryptSb.ToString()
    End Function

    ''' <summary>
    ''' returns the random magic number based on the time
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetRandom() As Long
        Dim ranSeconds As Integer = DateTime.Now.Second
        ' Seconds 10 to 59 keep only their last digit, e.g. 47 gives 7. Any result below 2, such
        ' as second 1 or the 0 left by second 30, becomes 7, so the return is always 2 to 9.
        If ranSeconds > 9 Then
            ranSeconds = Convert.ToInt32(ranSeconds.ToString.Substring(1))
            If ranSeconds = 0 Then
                ranSeconds = Convert.ToInt32(ranSeconds.ToString.Substring(0, 1))
            End If
        End If
        If ranSeconds < 2 Then : ranSeconds = 7 : End If
        Return ranSeconds
    End Function
End Class
