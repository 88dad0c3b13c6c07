' Roundness tolerance given as one value, kept as the upper limit with a lower limit of 0.
Namespace Tolerance
    Public Class Roundness
        Inherits Tolerances.BaseTolerance

        Public Sub New(name As String, arm As Arm, tolerance As Double)
            MyBase.New(name, arm, 0, tolerance)
        End Sub

    End Class
End Namespace
