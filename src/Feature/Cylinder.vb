' Models a cylinder as a circle extended by a height; position, axis, diameter and inner/outer
' handling come from the Circle base. GetDmisDefine emits a FEAT/CYLNDR line and Clone copies
' every value into a new instance.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle cylinder features
	''' </summary>
	Public Class Cylinder
		Inherits Circle

		Private _height As Double

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, innerOuter As Constants.EInOut, point As Vector, normal As Vector, diameter As Double, height As Double)
			MyBase.New(name, alignment, arm, definedMeasured, innerOuter, point, normal, diameter)
			_height = height
		End Sub

		Public Property Height() As Double
			Get
				Return _height
			End Get
			Set(value As Double)
				_height = value
			End Set
		End Property

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/CYLNDR,")
			dmi.Append(InnerOuterString)
			dmi.Append(",CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			dmi.Append(Diameter.ToString(Globalization.CultureInfo.InvariantCulture))
			' The height is optional in the output: zero or negative heights are left out, so e.g.
			' diameter 10 and height 0 end the line with ',10'.
			If Height > 0 Then
				dmi.Append(",")
				dmi.Append(Height.ToString(Globalization.CultureInfo.InvariantCulture))
			End If
			dmi.Append(Environment.NewLine)

			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Cylinder(Name, AlignmentName, Arm, DefinedMeasured, InnerOuter, Coordinate, Normal, Diameter, _height)
		End Function

	End Class
End Namespace
