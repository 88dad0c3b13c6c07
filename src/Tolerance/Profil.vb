' Profil tolerance with lower and upper limits that adds nothing to the base tolerance.
Namespace Tolerance
    Public Class Profil
        Inherits Tolerances.BaseTolerance
        Public Sub New(name As String, arm As Arm, lowerTolerance As Double, upperTolerance As Double)
            MyBase.New(name, arm, lowerTolerance, upperTolerance)
        End Sub
    End Class
End Namespace
