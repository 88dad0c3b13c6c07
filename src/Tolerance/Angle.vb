Namespace Tolerance
	''' <summary>
	''' class to handle tolerances
	''' </summary>
	Public Class Angle
		Inherits Tolerances.BaseTolerance

		''' <summary>
		''' All tolerance data is held by BaseTolerance.
		''' </summary>
		Sub New(name As String, arm As Arm, lowerTolerance As Double, upperTolerance As Double)
			MyBase.New(name, arm, lowerTolerance, upperTolerance)
		End Sub

	End Class
End Namespace
