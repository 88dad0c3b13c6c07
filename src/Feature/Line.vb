' Models a line feature that is either bounded by two points or unbounded with a direction. For
' bounded lines the constructor turns the end point into a unit direction stored as Normal plus a
' length, and GetEndpoint rebuilds the end from those; for unbounded lines the third vector stays
' as the direction and the length stays 0. GetDmisDefine and Clone both choose the end point or
' the direction by the bound flag, so a clone is built from the same kind of input.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle lines
	''' </summary>
	Public Class Line
		Inherits Point

		Private ReadOnly _length As Double
		Private ReadOnly _bound As Constants.EBound
		Private ReadOnly _surface As Vector

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, startpoint As Vector, bound As Constants.EBound, endPoint As Vector, surface As Vector)
			MyBase.New(name, alignment, arm, definedMeasured, startpoint, endPoint)
			_bound = bound
			_surface = surface
			'Compute length and change values of the normal vector
			If _bound = Constants.EBound.Bounded Then
				' Start (0,0,0) and end (3,4,0) give direction (0.6,0.8,0) and length 5.
				Normal = (endPoint - startpoint).Normalize()
				_length = (endPoint - startpoint).Length()
			End If
		End Sub

		Public ReadOnly Property GetStartpoint As Vector
			Get
				Return Coordinate
			End Get
		End Property

		Public ReadOnly Property GetEndpoint As Vector
			Get
				If _bound = Constants.EBound.Bounded Then
					' Reverses the constructor: (0,0,0) + 5 * (0.6,0.8,0) returns (3,4,0);
					' unbounded lines return the start point.
					Return Coordinate + _length * Normal
				Else
					Return Coordinate
				End If
			End Get
		End Property

		Public ReadOnly Property Bound() As Constants.EBound
			Get
				Return _bound
			End Get
		End Property

		Public ReadOnly Property BoundString As String
			Get
				If _bound = Constants.EBound.Bounded Then
					Return "BND"
				Else
					Return "UNBND"
				End If
			End Get
		End Property

		Public Overrides ReadOnly Property IsPointFeature() As Boolean
			Get
				Return False
			End Get
		End Property

		Public Overrides ReadOnly Property IsLinearFeature() As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()

			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/LINE,")
			dmi.Append(BoundString)
			dmi.Append(",CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(If(_bound = Constants.EBound.Bounded, GetEndpoint.ToString, Normal.ToVectorString))
			dmi.Append(",")
			dmi.Append(_surface.ToVectorString)
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Line(Name, AlignmentName, Arm, DefinedMeasured, Coordinate, _bound, If(_bound = Constants.EBound.Bounded, GetEndpoint, Normal), _surface)
		End Function

	End Class
End Namespace
