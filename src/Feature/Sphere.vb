' Models a sphere on top of Circle, reusing its position, normal, diameter and inner/outer flag
' without adding state. GetDmisDefine writes a FEAT/SPHERE line with the normal before the
' diameter, and Clone copies every value into a new Sphere.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle sphere features
	''' </summary>
	Public Class Sphere
		Inherits Circle

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, innerOuter As Constants.EInOut, coordinate As Vector, normal As Vector, diameter As Double)
			MyBase.New(name, alignment, arm, definedMeasured, innerOuter, coordinate, normal, diameter)
		End Sub

		Public Overrides Function GetDmisDefine() As String

			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/SPHERE,")
			dmi.Append(InnerOuterString)
			dmi.Append(",CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			' Invariant culture keeps the period as the decimal separator whatever the machine's
			' locale.
			dmi.Append(Diameter.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(Environment.NewLine)

			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Sphere(Name, AlignmentName, Arm, DefinedMeasured, InnerOuter, Coordinate, Normal, Diameter)
		End Function

	End Class
End Namespace
