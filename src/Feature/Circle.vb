Imports System.Text

Namespace Feature
Public Class Circle
    Inherits Point

    ''' <summary>
    ''' Base-class fields go to Point's constructor first; only the diameter and the inner/outer
    ''' side are held here.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal alignment As String, ByVal arm As Arm, ByVal definedMeasured As EDefinedMeasured, ByVal innerOuter As Constants.EInOut, ByVal coordinate As Vector, ByVal normal As Vector, ByVal diameter As Double)
        MyBase.New(name, alignment, arm, definedMeasured, coordinate, normal)
        Me._diameter = diameter
        Me._innerOuter = innerOuter
    End Sub

    ''' <summary>
    ''' Reads and writes the same field that Radius halves and doubles, so the two always agree.
    ''' </summary>
    Public Property Diameter As Double
        Get
            Return _diameter
        End Get
        Set(value As Double)
            _diameter = value
        End Set
    End Property

    ''' <summary>
    ''' Only the diameter is stored: setting Radius to 2.5 stores Diameter 5.
    ''' </summary>
    Public Property Radius As Double
        Get
            Return _diameter / 2
        End Get
        Set(value As Double)
            _diameter = value * 2
        End Set
    End Property

    Public Property InnerOuter As Constants.EInOut
        Get
            Return Me._innerOuter
        End Get
        Set(value As Constants.EInOut)
            Me._innerOuter = value
        End Set
    End Property

    ''' <summary>
    ''' Any value other than Inner is written as OUTER.
    ''' </summary>
    Public ReadOnly Property InnerOuterString As String
        Get
            If InnerOuter = Constants.EInOut.Inner Then
                Return "INNER"
            End If

            Return "OUTER"
        End Get
    End Property

    ''' <summary>
    ''' Circle reports itself as a point feature and not a linear one.
    ''' </summary>
    Public Overrides ReadOnly Property IsPointFeature As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property IsLinearFeature As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Uses the full Name without prefix stripping. Coordinate goes through Vector.ToString with
    ''' five decimals, and Normal through ToVectorString with seven.
    ''' </summary>
    Public Overrides Function GetDmisDefine() As String
        Dim sb As New StringBuilder
        ' Builds the definition as F(name)=FEAT/CIRCLE,side,CART,position,direction,diameter with
        ' comma separators in that fixed order.
        sb.Append("F(")
        sb.Append(Name)
        sb.Append(")=FEAT/CIRCLE,")
        sb.Append(InnerOuterString)
        sb.Append(",CART,")
        ' Append(Object) calls Coordinate's ToString, so the position text is whatever that method
        ' produces.
        sb.Append(Coordinate)
        sb.Append(",")
        sb.Append(Normal.ToVectorString)
        sb.Append(",")
        ' Invariant culture keeps a dot as the decimal mark whatever the machine locale, so 12.5
        ' is written as 12.5 and never as 12,5.
        sb.Append(Diameter.ToString(Globalization.CultureInfo.InvariantCulture))
        ' Each definition ends with the platform newline.
        sb.Append(Environment.NewLine)

        Return sb.ToString
    End Function

    Public Overrides Function Clone() As Object
        ' Passes the current values back through the constructor, so the base fields are set up
        ' the same way as for a new Circle.
        Return New Circle(Name, AlignmentName, Arm, DefinedMeasured, _innerOuter, Coordinate, Normal, _diameter)
    End Function

    Private _diameter As Double
    Private _innerOuter As Constants.EInOut
End Class
End Namespace
