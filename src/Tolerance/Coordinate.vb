' Tolerance tied to one axis. Besides the base limits it stores an axis, and that axis takes part
' in equality and in the type string that the collection's Find methods filter on.
Namespace Tolerance
    Public Class Coordinate
        Inherits Tolerances.BaseTolerance

        Private _axis As BasisLib.Constants.EAxis
        Public Sub New(name As String, arm As Arm, axis As BasisLib.Constants.EAxis, lowerTolerance As Double, upperTolerance As Double)
            MyBase.New(name, arm, lowerTolerance, upperTolerance)
            _axis = axis
        End Sub

        Public Property Axis As BasisLib.Constants.EAxis
            Get
                Return _axis
            End Get
            Set
                _axis = value
            End Set
        End Property

        ''' <summary>
        ''' DirectCast runs only after the base check has passed, and that check requires equal type
        ''' names. Coordinates on different axes are never equal.
        ''' </summary>
        Public Overrides Function IsEquals(comparedTolerance As Tolerances.BaseTolerance) As Boolean
            Return ( _
                MyBase.IsEquals(comparedTolerance) _
                AndAlso Axis = DirectCast(comparedTolerance, Coordinate).Axis _
            )
        End Function

        Public Overrides Function GetToleranceType() As String
            Dim ret As String = ""
            ' Gives "Coordinate.Y" for Yaxis. Any other axis value leaves the suffix empty, which
            ' gives "Coordinate.".
            Select Case _axis
                Case BasisLib.Constants.EAxis.Xaxis
                    ret = "X"
                Case BasisLib.Constants.EAxis.Yaxis
                    ret = "Y"
                Case BasisLib.Constants.EAxis.Zaxis
                    ret = "Z"
            End Select
            Return Me.GetType().Name() & "." & ret
        End Function
    End Class
End Namespace
