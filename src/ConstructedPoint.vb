' Represents a constructed point feature holding a coordinate and a normal vector. Its only
' constructor goes through the arm-taking base constructor, so every instance starts as Measured.
Imports System.Runtime.InteropServices

<ComVisible(False)>
Public Class ConstructedPoint
    Inherits ContructedBase

    Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal type As EConstructionType, features As List(Of Features.BaseFeature), ByVal coordinate As Vector, ByVal normal As Vector)
        MyBase.New(name, arm, type, features)
        Me._coordinate = coordinate
        Me._normal = normal
    End Sub

    Public Property Coordinate As Vector
        Get
            Return _coordinate
        End Get
        Set(value As Vector)
            _coordinate = value
        End Set
    End Property

    Public Property Normal As Vector
        Get
            Return _normal
        End Get
        Set(value As Vector)
            _normal = value
        End Set
    End Property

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

    Public Overrides Function ToString() As String
        ' Produces "F(name)=FEAT/POINT,CART,x,y,z,i,j,k" with each part taken from
        ' Vector.ToString, so values keep at most five decimals. The raw Name is used, without
        ' prefix stripping.
        Return "F(" & Name & ")=FEAT/POINT,CART," & _coordinate.ToString & "," & Normal.ToString()
    End Function

    Public Overrides Function Clone() As Object
        ' The copy shares the same Arm, source feature list and Vector objects with the original,
        ' so editing a coordinate component of one shows in the other.
        Return New ConstructedPoint(Name, Arm, ConstructionType, Features, Coordinate, Normal)
    End Function

    Private _coordinate As Vector
    Private _normal As Vector
End Class
