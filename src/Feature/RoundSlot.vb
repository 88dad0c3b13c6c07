' Models a slot with rounded ends by reusing the square slot's storage for position, both axes,
' length, width and inner/outer. Only the output differs: GetDmisDefine writes the same
' FEAT/CPARLN line as SquareSlot but with ROUND in place of FLAT, and Clone returns a RoundSlot
' rather than the base type.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle round slots
	''' </summary>
	Public Class RoundSlot
		Inherits SquareSlot


		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, inner As Constants.EInOut, coordinate As Vector, primaryAxis As Vector, secondaryAxis As Vector, length As Double, width As Double)
			MyBase.New(name, alignment, arm, definedMeasured, inner, coordinate, primaryAxis, secondaryAxis, length, width)
		End Sub

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/CPARLN,")
			' Same rule as InnerOuterString: any value other than Inner writes OUTER.
			If Inner = Constants.EInOut.Inner Then
				dmi.Append("INNER")
			Else
				dmi.Append("OUTER")
			End If
			dmi.Append(",ROUND,CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			dmi.Append(SecondaryAxis.ToVectorString)
			dmi.Append(",")
			dmi.Append(Length.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(",")
			dmi.Append(Width.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New RoundSlot(Name, AlignmentName, Arm, DefinedMeasured, Inner, Coordinate, PrimaryAxis, SecondaryAxis, Length, Width)
		End Function

	End Class
End Namespace
