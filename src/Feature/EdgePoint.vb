' Models an edge point: a point whose inherited normal serves as the primary axis and which
' carries a second direction vector. PrimaryAxis reads and writes the base Normal, so both names
' always refer to the same stored vector. GetDmisDefine writes a FEAT/EDGEPT line with position
' and both axes, and Clone passes everything back through the constructor.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handking edge point
	''' </summary>
	Public Class EdgePoint
		Inherits Point

		Private _secondaryAxis As Vector

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, coordinate As Vector, primaryAxis As Vector, secondaryAxis As Vector)
			MyBase.New(name, alignment, arm, definedMeasured, coordinate, primaryAxis)
			Me._secondaryAxis = secondaryAxis
		End Sub

		Public Property PrimaryAxis() As Vector
			Get
				Return Me.Normal
			End Get
			Set(value As Vector)
				Me.Normal = value
			End Set
		End Property

		Public Property SecondaryAxis() As Vector
			Get
				Return _secondaryAxis
			End Get
			Set(value As Vector)
				_secondaryAxis = value
			End Set
		End Property

		Public Overrides ReadOnly Property IsPointFeature() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property IsLinearFeature() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/EDGEPT,CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			' The secondary axis follows the primary one, giving position, primary, secondary in
			' that order.
			dmi.Append(SecondaryAxis.ToVectorString)
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New EdgePoint(Name, AlignmentName, Arm, DefinedMeasured, Coordinate, PrimaryAxis, SecondaryAxis)
		End Function

	End Class
End Namespace
