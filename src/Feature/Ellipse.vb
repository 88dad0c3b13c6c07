' Models an ellipse by its two foci, an axis normal, a diameter and an inner/outer flag. The
' constructor hands the midpoint of the foci to the Point base as the coordinate, so the inherited
' Coordinate starts as the ellipse center. GetDmisDefine writes the foci, not the center, into a
' FEAT/ELLIPS line, and Clone rebuilds the object from the foci.
Imports System.Text

Namespace Feature

	''' <summary>
	''' class to handle ellipse features
	''' </summary>
	Public Class Ellipse
		Inherits Point

		Private _diameter As Double
		Private _focus1 As Vector
		Private _focus2 As Vector
		Private _innerOuter As Constants.EInOut

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, innerOuter As Constants.EInOut, focus1 As Vector, focus2 As Vector, normal As Vector, diameter As Double)
			' The center is the foci midpoint: foci (0,0,0) and (4,2,0) give coordinate (2,1,0).
			MyBase.New(name, alignment, arm, definedMeasured, (focus1 + focus2) / 2, normal)
			Me._focus1 = focus1
			Me._focus2 = focus2
			Me._innerOuter = innerOuter
			Me._diameter = diameter
		End Sub

		''' <summary>
		''' Changing a focus does not move the inherited coordinate; it keeps the center computed at
		''' construction.
		''' </summary>
		Public Property Focus1() As Vector
			Get
				Return _focus1
			End Get
			Set(value As Vector)
				_focus1 = value
			End Set
		End Property

		Public Property Focus2() As Vector
			Get
				Return _focus2
			End Get
			Set(value As Vector)
				_focus2 = value
			End Set
		End Property

		Public Property InnerOuter() As Constants.EInOut
			Get
				Return _innerOuter
			End Get
			Set(value As Constants.EInOut)
				_innerOuter = value
			End Set
		End Property

		Public ReadOnly Property InnerOuterString As String
			Get
				If InnerOuter = Constants.EInOut.Inner Then
					Return "INNER"
				Else
					Return "OUTER"
				End If
			End Get
		End Property

		Public Property Diameter() As Double
			Get
				Return _diameter
			End Get
			Set(value As Double)
				_diameter = value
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
			dmi.Append(")=FEAT/ELLIPS,")
			dmi.Append(InnerOuterString)
			dmi.Append(",CART,")
			dmi.Append(Focus1)
			dmi.Append(",")
			dmi.Append(Focus2)
			' The literal MAJOR sits between the second focus and the normal; the diameter is
			' written in invariant culture, so its decimal separator is a period.
			dmi.Append(",MAJOR,")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			dmi.Append(Diameter.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(Environment.NewLine)

			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Ellipse(Name, AlignmentName, Arm, DefinedMeasured, InnerOuter, _focus1, _focus2, Normal, Diameter)
		End Function

	End Class
End Namespace
