' Models a plane by a point on it and its normal, both kept in the Point base. It is flagged as
' neither a point nor a linear feature, GetDmisDefine writes a FEAT/PLANE line with the two
' vectors, and Clone copies them into a new Plane.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle planes
	''' </summary>
	Public Class Plane
		Inherits Point

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, point As Vector, normal As Vector)
			MyBase.New(name, alignment, arm, definedMeasured, point, normal)
		End Sub

		Public Overrides ReadOnly Property IsPointFeature() As Boolean
			Get
				Return False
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
			dmi.Append(")=FEAT/PLANE,CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(Environment.NewLine)

			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Plane(Name, AlignmentName, Arm, DefinedMeasured, Coordinate, Normal)
		End Function

	End Class
End Namespace
