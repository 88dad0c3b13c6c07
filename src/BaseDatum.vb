''' <summary>
''' Pairs a Name string with a Feature string, both set by the constructor and changeable afterwards
''' through their properties; nothing here validates or looks up either value.
''' </summary>
Public Class BaseDatum
    Private _name As String
    Private _feature As String

    Public Sub New(ByVal name As String, ByVal feature As String)
        _name = name
        _feature = feature
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property Feature() As String
        Get
            Return _feature
        End Get
        Set(ByVal value As String)
            _feature = value
        End Set
    End Property
End Class
