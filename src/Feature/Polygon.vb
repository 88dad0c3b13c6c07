' Models a polygon feature by center position, normal, a further direction vector, a diameter, a
' number of sides and an inner/outer flag, all kept in fields next to the Point base data. Radius
' is not stored on its own but is derived from the diameter in both directions. It reports itself
' as a point feature, and Clone passes all stored values to a new instance.
Namespace Feature
	''' <summary>
	''' class to handle polygon features
	''' </summary>
	Public Class Polygon
		Inherits Point

		Private _innerOuter As Constants.EInOut
		Private _angleVector As Vector
		Private _diameter As Double
		Private _numberOfSides As Integer

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, innerOuter As Constants.EInOut, coordinate As Vector, normal As Vector, angleVector As Vector, diameter As Double, numberOfSides As Integer)
			MyBase.New(name, alignment, arm, definedMeasured, coordinate, normal)
			Me._innerOuter = innerOuter
			Me._angleVector = angleVector
			Me._diameter = diameter
			Me._numberOfSides = numberOfSides
		End Sub

		Public Property InnerOuter() As Constants.EInOut
			Get
				Return _innerOuter
			End Get
			Set(value As Constants.EInOut)
				_innerOuter = value
			End Set
		End Property

		Public Property AngleVector() As Vector
			Get
				Return _angleVector
			End Get
			Set(value As Vector)
				_angleVector = value
			End Set
		End Property

		Public Property Diameter() As Double
			Get
				Return _diameter
			End Get
			Set(value As Double)
				_diameter = value
			End Set
		End Property

		''' <summary>
		''' Radius and Diameter share one field: setting Radius to 2.5 stores diameter 5, and
		''' diameter 7 reads back as radius 3.5.
		''' </summary>
		Public Property Radius() As Double
			Get
				Return _diameter / 2
			End Get
			Set(value As Double)
				_diameter = value * 2
			End Set
		End Property

		''' <summary>
		''' Every value except Inner gives OUTER.
		''' </summary>
		Public ReadOnly Property InnerOuterString As String
			Get
				If InnerOuter = Constants.EInOut.Inner Then
					Return "INNER"
				Else
					Return "OUTER"
				End If
			End Get
		End Property

		Public Property NumberOfSides() As Integer
			Get
				Return _numberOfSides
			End Get
			Set(value As Integer)
				' Any integer is accepted, including zero or negative counts; no check is made.
				_numberOfSides = value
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
			Return ""
		End Function

		Public Overrides Function Clone() As Object
			Return New Polygon(Name, AlignmentName, Arm, DefinedMeasured, _innerOuter, Coordinate, Normal, AngleVector, Diameter, NumberOfSides)
		End Function

	End Class
End Namespace
