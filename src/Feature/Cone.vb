' Models a cone feature on top of the point feature: the inherited coordinate and normal give its
' position and axis, and the class adds an opening angle, a length and an inner/outer flag.
' GetDmisDefine writes one FEAT/CONE definition line from these values, and Clone rebuilds an
' equal cone through the constructor.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle cone features
	''' </summary>
	Public Class Cone
		Inherits Point

		Private _angle As Double
		Private _length As Double
		Private _innerOuter As Constants.EInOut

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, innerOuter As Constants.EInOut, coordinate As Vector, normal As Vector, angle As Double, length As Double)
			MyBase.New(name, alignment, arm, definedMeasured, coordinate, normal)
			Me.Angle = angle
			Me.Length = length
			Me._innerOuter = innerOuter
		End Sub

		Public Property Angle() As Double
			Get
				Return _angle
			End Get
			Set(value As Double)
				_angle = value
			End Set
		End Property

		Public Property Length() As Double
			Get
				Return _length
			End Get
			Set(value As Double)
				_length = value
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

		''' <summary>
		''' Any value other than Inner maps to OUTER, so an unset or unknown enum value prints as
		''' OUTER.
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

		''' <summary>
		''' Builds e.g. F(C1)=FEAT/CONE,INNER,CART,&lt;coordinate&gt;,&lt;axis&gt;,&lt;angle&gt;
		''' with a trailing newline; the angle uses invariant culture so the decimal separator is
		''' always a period, and Length is not part of this line.
		''' </summary>
		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/CONE,")
			dmi.Append(InnerOuterString)
			dmi.Append(",CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			dmi.Append(Angle.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(Environment.NewLine)

			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New Cone(Name, AlignmentName, Arm, DefinedMeasured, _innerOuter, Coordinate, Normal, _angle, _length)
		End Function

	End Class
End Namespace
