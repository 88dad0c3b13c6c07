''' <summary>
''' Describes a probe head by a free-text type description, a fixed or indexable type, a mount
''' direction vector and a rotation in degrees. It is built either from those values directly or
''' from two axis names. In that case the first name picks the mount direction as a unit vector
''' along plus or minus X, Y or Z, and the second picks the rotation from a fixed table. Clone
''' rebuilds the head through the value constructor.
''' </summary>
Public Class Head
    Implements ICloneable

    Public Enum EHeadType As Integer
        Fixed = 0
        Indexable = 1
    End Enum

    Public Sub New(ByVal typedescription As String, ByVal type As EHeadType, ByVal mountOrientation As Vector, ByVal rotation As Double)
        _typedescription = typedescription
        _type = type
        _mountOrientation = mountOrientation
        _rotation = rotation
    End Sub

    ''' <summary>
    ''' m00 and m90180 are axis names such as "XPLUS" or "ZMINUS", matched case-sensitively. For
    ''' example, ("YMINUS", "ZPLUS") gives mount (0,-1,0) and rotation 270.
    ''' </summary>
    Public Sub New(ByVal typedescription As String, ByVal type As EHeadType, ByVal m00 As String, ByVal m90180 As String)
        _typedescription = typedescription
        _type = type

        ' An unknown m00 leaves MountOrientation as Nothing and Rotation at 0. An unknown m90180,
        ' or one naming the mount axis itself, keeps Rotation at 0.
        Select Case m00
            Case "XPLUS"
                Me.MountOrientation = New Vector(1, 0, 0)
                Select Case m90180
                    Case "YPLUS"
                        Me.Rotation = 90
                    Case "YMINUS"
                        Me.Rotation = 270
                    Case "ZPLUS"
                        Me.Rotation = 180
                    Case "ZMINUS"
                        Me.Rotation = 0
                End Select
            Case "XMINUS"
                Me.MountOrientation = New Vector(-1, 0, 0)
                ' The XMINUS table repeats the XPLUS values.
                Select Case m90180
                    Case "YPLUS"
                        Me.Rotation = 90
                    Case "YMINUS"
                        Me.Rotation = 270
                    Case "ZPLUS"
                        Me.Rotation = 180
                    Case "ZMINUS"
                        Me.Rotation = 0
                End Select
            Case "YPLUS"
                Me.MountOrientation = New Vector(0, 1, 0)
                Select Case m90180
                    Case "XPLUS"
                        Me.Rotation = 180
                    Case "XMINUS"
                        Me.Rotation = 0
                    Case "ZPLUS"
                        Me.Rotation = 90
                    Case "ZMINUS"
                        Me.Rotation = 270
                End Select
            Case "YMINUS"
                Me.MountOrientation = New Vector(0, -1, 0)
                ' Unlike the X and Z pairs, YMINUS swaps the ZPLUS and ZMINUS rotations relative
                ' to YPLUS, giving 270 and 90 instead of 90 and 270.
                Select Case m90180
                    Case "XPLUS"
                        Me.Rotation = 180
                    Case "XMINUS"
                        Me.Rotation = 0
                    Case "ZPLUS"
                        Me.Rotation = 270
                    Case "ZMINUS"
                        Me.Rotation = 90
                End Select
            Case "ZPLUS"
                Me.MountOrientation = New Vector(0, 0, 1)
                Select Case m90180
                    Case "XPLUS"
                        Me.Rotation = 180
                    Case "XMINUS"
                        Me.Rotation = 0
                    Case "YPLUS"
                        Me.Rotation = 90
                    Case "YMINUS"
                        Me.Rotation = 270
                End Select
            Case "ZMINUS"
                Me.MountOrientation = New Vector(0, 0, -1)
                ' The ZMINUS table repeats the ZPLUS values.
                Select Case m90180
                    Case "XPLUS"
                        Me.Rotation = 180
                    Case "XMINUS"
                        Me.Rotation = 0
                    Case "YPLUS"
                        Me.Rotation = 90
                    Case "YMINUS"
                        Me.Rotation = 270
                End Select
        End Select
    End Sub

    Public Property Type As EHeadType
        Get
            Return _type
        End Get
        Set(value As EHeadType)
            _type = value
        End Set
    End Property

    Public Property MountOrientation As Vector
        Get
            Return _mountOrientation
        End Get
        Set(value As Vector)
            _mountOrientation = value
        End Set
    End Property

    ''' <summary>
    ''' In degrees; the axis-name constructor only ever produces 0, 90, 180 or 270.
    ''' </summary>
    Public Property Rotation As Double
        Get
            Return _rotation
        End Get
        Set(value As Double)
            _rotation = value
        End Set
    End Property

    Public Property TypeDescription As String
        Get
            Return _typedescription
        End Get
        Set(value As String)
            _typedescription = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MountOrientation is passed as the same Vector reference, so editing X, Y or Z of the
        ' clone's mount vector also changes the original's.
        Return New Head(Me.TypeDescription, Me.Type, Me.MountOrientation, Me.Rotation)
    End Function

    Private _typedescription As String
    Private _type As EHeadType
    Private _mountOrientation As Vector
    Private _rotation As Double
End Class
