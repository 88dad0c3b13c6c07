''' <summary>
''' Klasse zum Handling von Programmen
''' </summary>
Public Class Program
	Implements IEnumerable

	Dim ReadOnly _program As List(Of Command)

	Sub New()
		_program = New List(Of Command)
		'Liste leeren
		_program.Clear()
	End Sub

	Sub Clear()
		_program.Clear()
	End Sub

	''' <summary>
	''' Splits the text at Environment.NewLine and stores each piece, with the newline restored, as
	''' a command for the given arm. The loop skips the last piece: 'A', newline, 'B', newline
	''' yields two commands, and text without a final newline loses its last piece.
	''' </summary>
	Sub Add(arm As Arm, dmis As String)
		Dim c As Command
		For i = 0 To dmis.Split(New String() {Environment.NewLine}, StringSplitOptions.None).GetUpperBound(0) - 1
			'Neuen Eintrag anlegen
			c = New Command()
			c.Arm = arm
			c.Dmis = dmis.Split(New String() {Environment.NewLine}, StringSplitOptions.None)(i) & Environment.NewLine
			'hinzufügen
			_program.Add(c)
		Next
	End Sub

	Public ReadOnly Property NumberOfProgramLines() As Integer
		Get
			Return _program.Count
		End Get
	End Property

	''' <summary>
	''' Zero-based line index; an out-of-range index throws from the list.
	''' </summary>
	Default Public Property Item(lineNo As Integer) As Command
		Get
			Return _program.Item(lineNo)
		End Get
		Set(value As Command)
			_program.Item(lineNo) = value
		End Set
	End Property

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return _program.GetEnumerator()
	End Function
End Class
