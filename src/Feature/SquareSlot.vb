' Models a slot with flat ends on the Point base: the inherited normal doubles as the primary
' axis, and the class adds a secondary axis, length, width and an inner/outer flag. GetDmisDefine
' writes a FEAT/CPARLN line marked FLAT, and RoundSlot derives from this class to reuse all of its
' state with ROUND output. Clone returns a SquareSlot built from the same values.
Imports System.Text

Namespace Feature
	''' <summary>
	''' class to handle square slots
	''' </summary>
	Public Class SquareSlot
		Inherits Point

		Private _inner As Constants.EInOut
		Private _secondaryAxis As Vector
		Private _length As Double
		Private _width As Double

		Sub New(name As String, alignment As String, arm As Arm, definedMeasured As EDefinedMeasured, inner As Constants.EInOut, coordinate As Vector, primaryAxis As Vector, secondaryAxis As Vector, length As Double, width As Double)
			MyBase.New(name, alignment, arm, definedMeasured, coordinate, primaryAxis)
			_inner = inner
			_secondaryAxis = secondaryAxis
			_length = length
			_width = width
		End Sub

		Public Property Inner() As Constants.EInOut
			Get
				Return _inner
			End Get
			Set(value As Constants.EInOut)
				_inner = value
			End Set
		End Property

		''' <summary>
		''' No field of its own: reading or writing PrimaryAxis reads or writes the base Normal.
		''' </summary>
		Public Property PrimaryAxis() As Vector
			Get
				Return Normal
			End Get
			Set(value As Vector)
				Normal = value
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

		Public Property Length() As Double
			Get
				Return _length
			End Get
			Set(value As Double)
				_length = value
			End Set
		End Property

		Public Property Width() As Double
			Get
				Return _width
			End Get
			Set(value As Double)
				_width = value
			End Set
		End Property

		Public ReadOnly Property InnerOuterString As String
			Get
				If _inner = Constants.EInOut.Inner Then
					Return "INNER"
				Else
					Return "OUTER"
				End If
			End Get
		End Property

		Public Overrides Function GetDmisDefine() As String
			Dim dmi As New StringBuilder()
			dmi.Append("F(")
			dmi.Append(Name)
			dmi.Append(")=FEAT/CPARLN,")
			' Writes the same text InnerOuterString would return; any value other than Inner gives
			' OUTER.
			If _inner = Constants.EInOut.Inner Then
				dmi.Append("INNER")
			Else
				dmi.Append("OUTER")
			End If
			dmi.Append(",FLAT,CART,")
			dmi.Append(Coordinate)
			dmi.Append(",")
			dmi.Append(Normal.ToVectorString)
			dmi.Append(",")
			dmi.Append(SecondaryAxis.ToVectorString)
			dmi.Append(",")
			' Length then width, both in invariant culture, e.g. length 20 and width 8.5 end the
			' line with ',20,8.5'.
			dmi.Append(Length.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(",")
			dmi.Append(Width.ToString(Globalization.CultureInfo.InvariantCulture))
			dmi.Append(Environment.NewLine)
			Return dmi.ToString()
		End Function

		Public Overrides Function Clone() As Object
			Return New SquareSlot(Name, AlignmentName, Arm, DefinedMeasured, _inner, Coordinate, PrimaryAxis, SecondaryAxis, Length, Width)
		End Function

	End Class
End Namespace
