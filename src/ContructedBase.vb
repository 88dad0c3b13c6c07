' Adds to the feature base a construction method and the list of features a construction was built
' from. The name-only constructor leaves the feature Defined without an Arm, while the Arm
' constructor forces Measured.
Imports System.Runtime.InteropServices

<ComVisible(False)>
Public MustInherit Class ContructedBase
    Inherits Features.BaseFeature

    ''' <summary>
    ''' Members have no explicit values, so they number from 0 for ConstructByBestFit to 9 for
    ''' ConstructByTransform.
    ''' </summary>
    Public Enum EConstructionType As Integer
        ConstructByBestFit
        ConstructBySymmetry
        ConstructByProjection
        ConstructByMovement
        ConstructByIntersection
        ConstructByTangent
        ConstructByParallel
        ConstructByPerpendicular
        ConstructByOffset
        ConstructByTransform
    End Enum

    Protected Sub New(ByVal name As String, ByVal type As EConstructionType, ByVal features As List(Of Features.BaseFeature))
        MyBase.New(name)
        Me._constructionType = type
        Me._features = features
    End Sub

    Protected Sub New(ByVal name As String, ByVal arm As Arm, ByVal type As EConstructionType, ByVal features As List(Of Features.BaseFeature))
        MyBase.New(name, arm, EDefinedMeasured.Measured)
        Me._constructionType = type
        Me._features = features
    End Sub

    Public ReadOnly Property ConstructionType As EConstructionType
        Get
            Return _constructionType
        End Get
    End Property

    Public ReadOnly Property Features As List(Of Features.BaseFeature)
        Get
            Return _features
        End Get
    End Property

    Private ReadOnly _constructionType As EConstructionType
    ''' <summary>
    ''' Stored as passed, so later edits to the caller's list show up here; ReadOnly only prevents
    ''' replacing the reference.
    ''' </summary>
    Private ReadOnly _features As List(Of Features.BaseFeature)
End Class
