Imports System.IO

Namespace Tools
Public Class ByteTools
  ''' <summary>
  ''' Strips leading and trailing bytes of value 13, 32, 10 or 9. For {32, 65, 66, 10} lowBorder
  ''' becomes 1 and highBorder 2, giving {65, 66}. For an empty array, or one made only of such
  ''' bytes, the length works out to zero and the result is empty.
  ''' </summary>
  Public Shared Function Trim(ByVal inByte() As Byte) As Byte()
    Dim lowBorder As Integer = 0
    Dim highBorder As Integer = inByte.Length - 1
    Dim retVal() As Byte = {}
    Dim bA As Integer = 0

    For i As Integer = 0 To inByte.Length - 1
      bA = Convert.ToInt32(inByte(i))
      If (bA = 13) Or (bA = 32) Or (bA = 10) Or (bA = 9) Then
        lowBorder = i + 1
      Else
        Exit For
      End If
    Next i

    ' Stopping at lowBorder keeps the borders from crossing when every byte was stripped.
    For i As Integer = inByte.Length - 1 To lowBorder Step -1
      bA = Convert.ToInt32(inByte(i))
      If (bA = 13) Or (bA = 32) Or (bA = 10) Or (bA = 9) Then
        highBorder = i - 1
      Else
        Exit For
      End If
    Next i

    Array.Resize(retVal, (highBorder - lowBorder) + 1)
    Array.Copy(inByte, lowBorder, retVal, 0, (highBorder - lowBorder) + 1)

    Return retVal
  End Function

  Public Shared Function IndexOf(ByVal inByte() As Byte, ByVal inExp() As Byte, ByVal startPos As Integer) As Integer
    Return IndexOf(inByte, inExp, startPos, True)
  End Function

  ''' <summary>
  ''' Tries start positions from startPos toward the end, or back toward 0 when forward is False,
  ''' and returns the first match or -1. Positions where inExp would run past the end are skipped.
  ''' Searching {1, 2, 3, 2, 3} backward for {2, 3} from 4 skips 4 and matches at 3.
  ''' </summary>
  Public Shared Function IndexOf(ByVal inByte() As Byte, ByVal inExp() As Byte, ByVal startPos As Integer, ByVal forward As Boolean) As Integer
    Dim substr() As Byte = {}
    Dim actPos, indexStart, indexRange, indexStep As Integer
    Dim index As Integer = -1

    If forward = True Then
      actPos = startPos
      indexRange = inByte.Length - 1
      indexStep = 1
    Else
      actPos = startPos
      indexRange = 0
      indexStep = -1
    End If

    Array.Resize(substr, inExp.Length)
    For nextPos As Integer = actPos To indexRange Step indexStep
      If nextPos + inExp.Length > inByte.Length Then Continue For
      For indexStart = 0 To inExp.Length - 1
        ' Each candidate window is copied into substr and then compared whole by Equal.
        substr(indexStart) = inByte(nextPos + indexStart)
      Next
      If ByteTools.Equal(substr, inExp) = True Then
        index = nextPos
        Exit For
      End If
    Next

    Return index
  End Function

  ''' <summary>
  ''' Arrays of different length are unequal; otherwise every byte is compared, even after the first
  ''' difference.
  ''' </summary>
  Public Shared Function Equal(ByVal b1() As Byte, ByVal b2() As Byte) As Boolean
    Dim retvalue As Boolean = True

    If b1.Length <> b2.Length Then Return False
    For i As Integer = 0 To b1.Length - 1
      If Convert.ToInt32(b1(i)) <> Convert.ToInt32(b2(i)) Then
        retvalue = False
      End If
    Next
    Return retvalue
  End Function

  ''' <summary>
  ''' One byte per character; Convert.ToByte throws OverflowException for any character above 255.
  ''' </summary>
  Public Shared Function StoBA(ByVal inString As String) As Byte()
    Dim strChar() As Char = inString.ToCharArray
    Dim retVal() As Byte = {}

    Array.Resize(retVal, strChar.Length)
    For i As Integer = 0 To strChar.Length - 1
      retVal(i) = Convert.ToByte(strChar(i))
    Next
    Return retVal
  End Function

  ''' <summary>
  ''' Each byte becomes the character with the same code, 0 to 255.
  ''' </summary>
  Public Shared Function ToCharArray(ByVal inByte() As Byte) As Char()
    Dim retVal(inByte.Length - 1) As Char
    For i As Integer = 0 To inByte.Length - 1
      retVal(i) = Convert.ToChar(inByte(i))
    Next
    Return retVal
  End Function

  Public Shared Function ToString(ByVal inByte() As Byte) As String
    Return New String(ToCharArray(inByte))
  End Function

  ''' <summary>
  ''' Reads one byte at a time until ReadByte returns -1, growing the array by one each time. A
  ''' stream that cannot be read gives an empty array.
  ''' </summary>
  Public Shared Function FromStream(ByVal inStream As System.IO.Stream) As Byte()
    Dim Buffer() As Byte = {}
    Dim nextByte As Integer

    If inStream.CanRead = True Then
      nextByte = inStream.ReadByte
      While nextByte > -1
        Array.Resize(Buffer, Buffer.Length + 1)
        Buffer(Buffer.Length - 1) = nextByte
        nextByte = inStream.ReadByte
      End While
    End If
    Return Buffer
  End Function
End Class

''' <summary>
''' meBuffer is the allocated capacity, and actBufferPos counts the bytes appended so far, which
''' Length reports.
''' </summary>
Public Class ByteBuffer
  Private meBuffer() As Byte = {}
  Private bufferStep As Long = 100000
  Private actBufferPos As Long = 0

  Public Sub New()
    Init(bufferStep)
  End Sub

  Public Sub New(ByVal inBufferStep As Long)
    Init(inBufferStep)
  End Sub

  Private Sub Init(ByVal inBufferStep As Long)
    Me.bufferStep = inBufferStep
    Array.Resize(meBuffer, 0)
    ExtendBuffer(bufferStep)
  End Sub

  ''' <summary>
  ''' GetValue and SetValue address the whole capacity, not just the appended part, and SetValue
  ''' does not move actBufferPos.
  ''' </summary>
  Public Function GetValue(ByVal p As Integer) As Byte
    Return meBuffer(p)
  End Function

  Public Sub SetValue(ByVal startPos As Integer, ByVal b() As Byte)
    Array.Copy(b, 0, meBuffer, startPos, b.Length)
  End Sub

  ''' <summary>
  ''' If the bytes don't fit, capacity grows by bufferStep when that is enough, otherwise by
  ''' inBytes.Length, which is always enough because capacity is at least actBufferPos. At capacity
  ''' 100000 and position 99000, appending 5000 bytes gives 200000 and appending 150000 gives
  ''' 250000.
  ''' </summary>
  Public Sub Append(ByRef inBytes() As Byte)
    If (Me.actBufferPos + inBytes.Length) > meBuffer.Length Then
      If (meBuffer.Length + bufferStep) >= (Me.actBufferPos + inBytes.Length) Then
        ExtendBuffer(bufferStep)
      Else
        ExtendBuffer(inBytes.Length)
      End If
    End If
    AddBytes(inBytes)
  End Sub

  Private Sub AddBytes(ByRef inBytes() As Byte)
    Array.Copy(inBytes, 0, meBuffer, Me.actBufferPos, inBytes.Length)
    Me.actBufferPos += inBytes.Length
  End Sub

  Private Sub ExtendBuffer(ByVal extendSize As Long)
    Array.Resize(Me.meBuffer, meBuffer.Length + extendSize)
  End Sub

  Public ReadOnly Property Length() As Long
    Get
      Return Me.actBufferPos
    End Get
  End Property

  ''' <summary>
  ''' Copies only the appended bytes, not the spare capacity.
  ''' </summary>
  Public Function ToByteArray() As Byte()
    Dim byteA() As Byte = {}

    Array.Resize(byteA, actBufferPos)

    Array.Copy(meBuffer, 0, byteA, 0, actBufferPos)

    Return byteA
  End Function

End Class
End Namespace
