' Sorts the caller's rows by grid Index and exposes them through Rows as a Hashtable keyed by
' position 0 to n-1, each value being the whole key/row pair. The constructor runs an insertion
' sort: InitPosList picks each slot, and InsertIntoList or InsertInMiddle shift later keys up by
' one.
Imports System.Collections.Generic

Public Class InitGridRowManager
	Private m_rows As Hashtable
	Public Property Rows() As Hashtable
		Get
			Return m_rows
		End Get
		Set
			m_rows = Value
		End Set
	End Property
	Private m_orgrowcol As New Dictionary(Of Long, DataGridViewRow)
	Private m_InitRows As New Dictionary(Of Long, DataGridViewRow)
	Private m_key_lst As New List(Of Long)

	Public Sub New(rowcol As Dictionary(Of Long, DataGridViewRow))
		m_orgrowcol = rowcol
		InitPosList()
	End Sub

	Private Sub InitPosList()
		Dim col As New Hashtable
		For Each row As KeyValuePair(Of Long, DataGridViewRow) In m_orgrowcol

			' Only the first stored row with a larger Index lowers pos, since afterwards i < pos
			' fails; grid indices 5, 2, 8 end at keys 1, 0, 2.
			Dim pos As Long = col.Count
			If col.Count = 0 Then
				pos = 0
			Else
				For i As Long = 0 To col.Count - 1
					If row.Value.Index < CInt(col(i).value.Index) AndAlso i < pos Then
						pos = i
					End If
				Next
			End If
			InsertIntoList(col, row, pos)
		Next

		Rows = col
	End Sub
	Private Sub InsertIntoList(ByRef col As Hashtable, val As Object, pos As Long)
		If pos = 0 Then
			Dim new_col As New Hashtable
			new_col.Add(pos, val)
			For Each entry As DictionaryEntry In col
				new_col.Add(CLng((entry.Key)) + 1, entry.Value)
			Next
			' The ByRef parameter hands the rebuilt table back to the caller.
			col = new_col
		ElseIf pos > col.Count - 1 Then
			col.Add(pos, val)
		Else
			InsertInMiddle(col, val, pos)
		End If
	End Sub

	Private Sub InsertInMiddle(ByRef col As Hashtable, val As Object, pos As Long)
		Dim shifted As New Hashtable()


		Dim entry As DictionaryEntry
		For Each rowentry As Object In col
			entry = DirectCast(rowentry, DictionaryEntry)
			' Keys from pos up are removed before being re-added one higher, which avoids
			' duplicate-key errors.
			If CInt(entry.Key) > pos - 1 Then
				shifted.Add(entry.Key, entry.Value)
			End If
		Next

		Dim entrydel As DictionaryEntry
		For Each rowentry As Object In shifted
			entrydel = DirectCast(rowentry, DictionaryEntry)
			col.Remove(entrydel.Key)
		Next

		col.Add(pos, val)
		Dim entryadd As DictionaryEntry
		For Each rowentry As Object In shifted
			entryadd = DirectCast(rowentry, DictionaryEntry)
			col.Add(CLng((entryadd.Key)) + 1, entryadd.Value)
		Next

	End Sub
End Class
