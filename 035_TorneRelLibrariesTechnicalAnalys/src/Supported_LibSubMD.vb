Public Class SysCommand
	Public Imported As Boolean = False
	Private _Lists As List(Of Command) = New List(Of Command)

	Public Property Lists As List(Of Command)
		Get
			Return _Lists
		End Get
		Set(value As List(Of Command))
			_Lists = value
		End Set
	End Property

	''' <summary>
	''' The text has the form "name;mapping|name;mapping". Empty segments, such as from a
	''' trailing "|", are skipped. Each remaining segment must contain a ";" or Tmp(1) throws.
	''' An optional third field is the IsOptional flag; text after a third ";" is ignored.
	''' </summary>
	Public Sub Import(ByVal Text As String)
		If Text = "" Then
			Return
		End If

		Dim TempCommand As Command
		Dim I As Integer
		Dim TempCommans As String() = Text.Split("|")
		Dim Tmp() As String

		For I = 0 To TempCommans.GetUpperBound(0)
			If TempCommans(I) <> "" Then
				Tmp = TempCommans(I).Split(";")
				TempCommand = New Command
				With TempCommand
					.Name = Tmp(0)
					.Mapping = Tmp(1)
					If Tmp.Length > 2 Then .IsOptional = Tmp(2)
				End With
				' Entries are appended to the existing list, so importing the same name twice
				' keeps both entries.
				Me.Lists.Add(TempCommand)
			End If
		Next
	End Sub

	Public Function GetCommand(ByVal Name As String) As String
		Dim C As Command
		Dim R As String = ""

		' Name must not be empty, or Substring throws. Names starting with "." take the
		' mapping of the first entry of that name in any case (the list's names are in capitals,
		' some technicals' symbols are not: TechnicalVolume's "Vol"). Of all other names, only "0" maps, to
		' "SYS_TIC". Anything unmatched returns "".
		If Name.Substring(0, 1) = "." Then
			For Each C In Lists
				If String.Equals(C.Name, Name, StringComparison.OrdinalIgnoreCase) Then
					R = C.Mapping
					Exit For
				End If
			Next
		Else
			If Name = "0" Then
				R = "SYS_TIC"
			End If
		End If

		Return R
	End Function

	' The first command named Name (in any case, as GetCommand), or Nothing.
	Public Function GetCommandObject(ByVal Name As String) As Command
		Return Lists.Find(Function(C) String.Equals(C.Name, Name, StringComparison.OrdinalIgnoreCase))
	End Function

	Public Function GetIsOptional(ByVal Name As String) As String
		Dim C As Command = GetCommandObject(Name)
		Return If(C Is Nothing, "", C.IsOptional)
	End Function
End Class

Public Class FieldStruct
	Public DataValue As Single
	Public DataString As String

	Public Sub New(ByVal newValue As Single, newString As String)
		Me.DataValue = newValue
		Me.DataString = newString
	End Sub

End Class

Public Class Note
	Dim m_Period As Integer
	Dim m_Value As Double
	Dim m_Note As String

	Public Sub New()

	End Sub

	Public Sub setPeriod(ByVal Period As Integer)
		m_Period = Period
	End Sub

	Public Sub setValue(ByVal Value As Double)
		m_Value = Value
	End Sub

	Public Sub setNote(ByVal Note As String)
		m_Note = Note
	End Sub

	Public Function getPeriod() As Integer
		Return m_Period
	End Function

	Public Function getValue() As Double
		Return m_Value
	End Function

	Public Function getNote() As String
		Return m_Note
	End Function
End Class
