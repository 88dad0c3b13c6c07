' Many feature classes in this namespace derive from this one: it adds an alignment name, a
' position vector and a normal vector to the common feature data, plus a free 3D feature name. X,
' Y, Z and I, J, K expose single components of the position and normal, and subclasses override
' the IsPointFeature and IsLinearFeature flags to classify themselves. GetDmisDefine writes a
' FEAT/POINT line, and Clone copies the constructor values while ThreeDFeatueName starts as
' Nothing in the copy.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle point features
	''' </summary>
	Public Class Point
		Inherits Features.BaseFeature

		Private _alignmentName As String
		Private _coordinate As Vector
		Private _normal As Vector
		''' <summary>
		''' Starts as Nothing and is set only through its property; no other member here reads it.
		''' </summary>
		Private _threeDFeatueName As String = Nothing

		Public Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, coordinate As Vector, normal As Vector)
			MyBase.New(name, arm, definedMeasured)
			Me._alignmentName = alignment
			Me._coordinate = coordinate
			Me._normal = normal
		End Sub

		Public Property AlignmentName() As String
			Get
				Return _alignmentName
			End Get
			Set(value As String)
				_alignmentName = value
			End Set
		End Property

		Public Property Coordinate() As Vector
			Get
				Return Me._coordinate
			End Get
			Set(value As Vector)
				_coordinate = value
			End Set
		End Property

		Public Property Normal() As Vector
			Get
				Return Me._normal
			End Get
			Set(value As Vector)
				_normal = value
			End Set
		End Property

		''' <summary>
		''' X, Y and Z write straight into the coordinate field, changing the stored position in
		''' place.
		''' </summary>
		Public Property X() As Double
			Get
				Return _coordinate.X
			End Get
			Set(value As Double)
				_coordinate.X = value
			End Set
		End Property

		Public Property Y() As Double
			Get
				Return _coordinate.Y
			End Get
			Set(value As Double)
				_coordinate.Y = value
			End Set
		End Property

		Public Property Z() As Double
			Get
				Return _coordinate.Z
			End Get
			Set(value As Double)
				_coordinate.Z = value
			End Set
		End Property

		Public Property I() As Double
			Get
				Return _normal.X
			End Get
			Set(value As Double)
				Normal.X = value
			End Set
		End Property

		Public Property J() As Double
			Get
				Return Normal.Y
			End Get
			Set(value As Double)
				Normal.Y = value
			End Set
		End Property

		Public Property K() As Double
			Get
				Return Normal.Z
			End Get
			Set(value As Double)
				Normal.Z = value
			End Set
		End Property

		Public Property ThreeDFeatueName() As String
			Get
				Return _threeDFeatueName
			End Get
			Set(value As String)
				_threeDFeatueName = value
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
			dmi.Append(")=FEAT/POINT,CART,")
			' The coordinate goes through Append(Object) and so uses the vector's ToString, while
			' the normal uses ToVectorString; e.g. F(P1)=FEAT/POINT,CART,<position>,<normal> plus
			' a newline.
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Point(Name, AlignmentName, Arm, DefinedMeasured, Coordinate, Normal)
		End Function
	End Class
End Namespace
