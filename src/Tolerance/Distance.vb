' Distance tolerance that carries a nominal value and narrows equality to type name plus tolerance
' name.
Namespace Tolerance
    Public Class Distance
        Inherits Tolerances.BaseTolerance

        Private _nominalValue As Double
        Public Sub New(name As String, arm As Arm, nominalValue As Double, lowerTolerance As Double, upperTolerance As Double)
            MyBase.New(name, arm, lowerTolerance, upperTolerance)
            _nominalValue = nominalValue
        End Sub

        Public Property NominalValue As Double
            Get
                Return _nominalValue
            End Get
            Set
                _nominalValue = value
            End Set
        End Property

        ''' <summary>
        ''' Arm, limits and nominal value are ignored here, and Nothing gives False. Exists and
        ''' Remove call this on their argument, so a Distance finds stored tolerances by name.
        ''' </summary>
        Public Overrides Function IsEquals(comparedTolerance As Tolerances.BaseTolerance) As Boolean
            If comparedTolerance Is Nothing Then
                Return False
            Else
                Return Me.GetType().Name = (comparedTolerance.GetType().Name) And Me.Name = comparedTolerance.Name
            End If
        End Function

    End Class
End Namespace
