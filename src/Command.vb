''' <summary>
''' class to handle programm lines
''' </summary>
Public Class Command
	Private _arm As Arm
	Private _dmis As String

	Public Property Arm() As Arm
		Get
			Return _arm
		End Get
		Set(value As Arm)
			_arm = value
		End Set
	End Property

	Public Property Dmis() As String
		Get
			Return _dmis
		End Get
		Set(value As String)
			_dmis = value
		End Set
	End Property

	''' <summary>
	''' Handles Nothing first: two Nothing commands count as equal and exactly one Nothing as
	''' unequal; otherwise commands differ when either the arm or the DMIS text differs.
	''' </summary>
	Public Shared Operator <>(ByVal first As Command, ByVal second As Command) As Boolean
		If first Is Nothing AndAlso second Is Nothing Then
			Return False
		ElseIf first Is Nothing OrElse second Is Nothing Then
			Return True
		Else
			Return first.Arm <> second.Arm Or first.Dmis <> second.Dmis
		End If
	End Operator

	Public Shared Operator =(ByVal first As Command, ByVal second As Command) As Boolean
		' Equality is the negation of the inequality operator, so the two always agree.
		Return Not first <> second
	End Operator

	Public Overrides Function Equals(obj As Object) As Boolean
		' Objects that are not commands, including Nothing, are never equal.
		If (TypeOf obj Is Command) = False Then Return False
		Return Me = DirectCast(obj, Command)
	End Function
End Class
