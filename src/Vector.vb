' Models a three-component double vector used both as a point and as a direction, with arithmetic,
' comparison, text formatting, XML serialization and rotation helpers. Each component lives in one
' field but is exposed under three names (X/I/R, Y/J/A, Z/K/H), so writing any alias changes the
' others. All arithmetic returns new Vector objects and leaves the operands unchanged, and the
' null-checking helpers throw ArgumentException for Nothing. Operators delegate to named Shared
' functions. Reorient builds on the cross product, dot product, Normalize and scalar products
' defined here.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

''' <summary>
''' The debugger shows the raw fields because all public properties are hidden from it.
''' </summary>
<Serializable, System.Diagnostics.DebuggerDisplay("{_xir},{_yja},{_zkh}")>
Public Class Vector
    Implements IXmlSerializable

#Region "Konstruktor"

    Public Sub New(ByVal xI As Double, ByVal yJ As Double, ByVal zK As Double)
        _xir = xI
        _yja = yJ
        _zkh = zK
    End Sub

    ''' <summary>
    ''' Leaves all components at 0, which is the state ReadXml starts from when it keeps values
    ''' unchanged.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Serialisierung"
    ''' <summary>
    ''' No schema is supplied; the format is defined only by WriteXml and ReadXml.
    ''' </summary>
    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub WriteXml(writer As XmlWriter) Implements IXmlSerializable.WriteXml
        ' Writes one attribute named "Vector" holding the ToString output, so at most five
        ' decimals survive a round trip: 0.1234567 is stored as "0.12346".
        writer.WriteAttributeString("Vector", ToString())
    End Sub

    Public Sub ReadXml(reader As XmlReader) Implements IXmlSerializable.ReadXml
        ' The attribute must be present, since its value is split without a Nothing check.
        Dim attribute = reader.GetAttribute("Vector")
        ' Skip moves the reader past the whole element after the attribute has been read, so the
        ' caller continues at the next node.
        reader.Skip()
        Dim values() As String = attribute.Split(","c)
        ' Text without exactly three comma-separated parts leaves the vector unchanged. A part
        ' that does not parse as an invariant-culture number sets only that component to 0.
        If values.Length = 3 Then
            If Not Double.TryParse(values(0), NumberStyles.Float, CultureInfo.InvariantCulture, X) Then X = 0
            If Not Double.TryParse(values(1), NumberStyles.Float, CultureInfo.InvariantCulture, Y) Then Y = 0
            If Not Double.TryParse(values(2), NumberStyles.Float, CultureInfo.InvariantCulture, Z) Then Z = 0
        End If
    End Sub

#End Region

#Region "Properties"

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property X As Double
        Get
            Return _xir
        End Get
        Set(value As Double)
            _xir = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property Y As Double
        Get
            Return _yja
        End Get
        Set(value As Double)
            _yja = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property Z As Double
        Get
            Return _zkh
        End Get
        Set(value As Double)
            _zkh = value
        End Set
    End Property

    ''' <summary>
    ''' I, J and K read and write the same fields as X, Y and Z, as do R, A and H below.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property I As Double
        Get
            Return _xir
        End Get
        Set(value As Double)
            _xir = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property J As Double
        Get
            Return _yja
        End Get
        Set(value As Double)
            _yja = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property K As Double
        Get
            Return _zkh
        End Get
        Set(value As Double)
            _zkh = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property R As Double
        Get
            Return _xir
        End Get
        Set(value As Double)
            _xir = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property A As Double
        Get
            Return _yja
        End Get
        Set(value As Double)
            _yja = value
        End Set
    End Property

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property H As Double
        Get
            Return _zkh
        End Get
        Set(value As Double)
            _zkh = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Scaling multiplies each component, so 2 * (1,-2,0.5) gives (2,-4,1).
    ''' </summary>
    Public Shared Operator *(ByVal scalefactor As Double, ByVal vector As Vector) As Vector
        Return Multiply(scalefactor, vector)
    End Operator

    Public Shared Function Multiply(ByVal scalefactor As Double, ByVal vector As Vector) As Vector
        If vector Is Nothing Then Throw New ArgumentException("Vector ist nothing")
        Return New Vector(vector.X * scalefactor, vector.Y * scalefactor, vector.Z * scalefactor)
    End Function

    Public Shared Operator *(ByVal vector As Vector, ByVal scalefactor As Double) As Vector
        Return Multiply(vector, scalefactor)
    End Operator

    Public Shared Function Multiply(ByVal vector As Vector, ByVal scalefactor As Double) As Vector
        Return Multiply(scalefactor, vector)
    End Function

    ''' <summary>
    ''' Vector times vector is the cross product, not a component-wise product.
    ''' </summary>
    Public Shared Operator *(ByVal vector1 As Vector, ByVal vector2 As Vector) As Vector
        Return Multiply(vector1, vector2)
    End Operator

    Public Shared Function Multiply(ByVal vector1 As Vector, ByVal vector2 As Vector) As Vector
        If vector1 Is Nothing OrElse vector2 Is Nothing Then Throw New ArgumentException("Vector1 order Vector2 ist nothing")

        ' Follows the right-hand rule: (1,0,0) * (0,1,0) gives (0*0-0*0, 0*0-0*1, 1*1-0*0) =
        ' (0,0,1). Swapping the operands flips the sign.
        Return New Vector(vector1.Y * vector2.Z - vector2.Y * vector1.Z,
                          vector1.Z * vector2.X - vector2.Z * vector1.X,
                          vector1.X * vector2.Y - vector2.X * vector1.Y)
    End Function

    Public Shared Operator /(ByVal vector As Vector, ByVal scalefactor As Double) As Vector
        Return Divide(vector, scalefactor)
    End Operator

    Public Shared Function Divide(ByVal vector As Vector, ByVal scalefactor As Double) As Vector
        ' A zero factor does not throw; double division gives infinities, or NaN for components
        ' that are themselves zero.
        If vector Is Nothing Then Throw New ArgumentException("Vector ist nothing")
        Return New Vector(vector.X / scalefactor,
                          vector.Y / scalefactor,
                          vector.Z / scalefactor)
    End Function

    Public Shared Operator +(ByVal summand1 As Vector, ByVal summand2 As Vector) As Vector
        Return Add(summand1, summand2)
    End Operator

    Public Shared Function Add(ByVal summand1 As Vector, ByVal summand2 As Vector) As Vector
        If summand1 Is Nothing OrElse summand2 Is Nothing Then Throw New ArgumentException("Vector1 order Vector2 ist nothing")
        Return New Vector(summand1.X + summand2.X,
                          summand1.Y + summand2.Y,
                          summand1.Z + summand2.Z)
    End Function

    Public Shared Operator -(ByVal summand1 As Vector, ByVal summand2 As Vector) As Vector
        Return Subtract(summand1, summand2)
    End Operator

    Public Shared Function Subtract(ByVal summand1 As Vector, ByVal summand2 As Vector) As Vector
        If summand1 Is Nothing OrElse summand2 Is Nothing Then Throw New ArgumentException("Vector1 order Vector2 ist nothing")
        Return New Vector(summand1.X - summand2.X,
                          summand1.Y - summand2.Y,
                          summand1.Z - summand2.Z)
    End Function

    Public Shared Operator -(ByVal summand As Vector) As Vector
        Return Negate(summand)
    End Operator

    Public Shared Function Negate(ByVal summand As Vector) As Vector
        If summand Is Nothing Then Throw New ArgumentException("Vector ist nothing")
        Return New Vector(-summand.X,
                          -summand.Y,
                          -summand.Z)
    End Function

    Public Shared Operator =(ByVal firstVector As Vector, ByVal secondVector As Vector) As Boolean
        ' Each component must differ by less than 1e-7, so (1,2,3) and (1,2,3.00000005) compare
        ' equal. Both operands must be non-Nothing, because their components are read directly.
        If Not (Math.Abs(firstVector.X - secondVector.X) < 0.0000001) OrElse
            Not (Math.Abs(firstVector.Y - secondVector.Y) < 0.0000001) OrElse
            Not (Math.Abs(firstVector.Z - secondVector.Z) < 0.0000001) Then Return False
        Return True
    End Operator

    Public Shared Operator <>(ByVal firstVector As Vector, ByVal secondVector As Vector) As Boolean
        Return Not firstVector = secondVector
    End Operator

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Any non-Vector argument, including Nothing, gives False; otherwise the tolerant =
        ' comparison decides.
        If TypeOf obj IsNot Vector Then Return False
        Return Me = DirectCast(obj, Vector)
    End Function

    Public Shared Function DotProduct(ByVal vector1 As Vector, ByVal vector2 As Vector) As Double
        If vector1 Is Nothing OrElse vector2 Is Nothing Then Throw New ArgumentException("Vector1 order Vector2 ist nothing")
        Return vector1.X * vector2.X + vector1.Y * vector2.Y + vector1.Z * vector2.Z
    End Function

    Public ReadOnly Property ToVectorString As String
        Get
            ' Gives up to seven decimals and always at least one, so 2 becomes "2.0" and
            ' 0.123456789 becomes "0.1234568". The en-US culture fixes the decimal point.
            Return X.ToString("0.0######", New CultureInfo("en-US")) & "," & Y.ToString("0.0######", New CultureInfo("en-US")) & "," & Z.ToString("0.0######", New CultureInfo("en-US"))
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Like ToVectorString but with up to five decimals; WriteXml and ConstructedPoint.ToString
        ' both emit this form.
        Return X.ToString("0.0####", New CultureInfo("en-US")) & "," & Y.ToString("0.0####", New CultureInfo("en-US")) & "," & Z.ToString("0.0####", New CultureInfo("en-US"))
    End Function

    Public Overloads Function ToString(ByVal format As String) As String
        ' The caller's format string applies to all three components, with the invariant culture's
        ' period as decimal separator.
        Return _
            X.ToString(format, CultureInfo.InvariantCulture) & "," & Y.ToString(format, CultureInfo.InvariantCulture) &
            "," & Z.ToString(format, CultureInfo.InvariantCulture)
    End Function

    Public Function Length() As Double
        Return Math.Sqrt((_xir * _xir) + (_yja * _yja) + (_zkh * _zkh))
    End Function

    Public Function Normalize() As Vector
        ' Divides by the Euclidean length; a zero vector gives NaN components instead of an error.
        Dim dLength As Double = Length()
        Return New Vector(_xir / dLength, _yja / dLength, _zkh / dLength)
    End Function

    ''' <summary>
    ''' Gibt einen rotierten Vektor um die X-Achse wieder
    ''' </summary>
    ''' <param name="angle">Winkel in Grad</param>
    ''' <returns>Vector</returns>
    Public Function RotateAroundX(ByVal angle As Double) As Vector
        ' Converts degrees to radians and applies the right-handed rotation about X. Rotating
        ' (0,1,0) by 90 gives (0, about 6e-17, 1), since the cosine of 90 degrees is not exactly
        ' zero in doubles.
        Return New Vector(Me._xir,
                          Math.Cos(angle * Math.PI / 180) * Me._yja - Math.Sin(angle * Math.PI / 180) * Me._zkh,
                          Math.Sin(angle * Math.PI / 180) * Me._yja + Math.Cos(angle * Math.PI / 180) * Me._zkh)
    End Function

    ''' <summary>
    ''' Gibt einen rotierten Vektor um die Y-Achse wieder
    ''' </summary>
    ''' <param name="angle">Winkel in Grad</param>
    ''' <returns>Vector</returns>
    Public Function RotateAroundY(ByVal angle As Double) As Vector
        ' Rotation about Y turns Z toward X: (0,0,1) rotated by 90 gives (1,0,about 0).
        Return New Vector(Math.Cos(angle * Math.PI / 180) * Me._xir + Math.Sin(angle * Math.PI / 180) * Me._zkh,
                          Me._yja,
                          -Math.Sin(angle * Math.PI / 180) * Me._xir + Math.Cos(angle * Math.PI / 180) * Me._zkh)
    End Function

    ''' <summary>
    ''' Gibt einen rotierten Vektor um die Z-Achse wieder
    ''' </summary>
    ''' <param name="angle">Winkel in Grad</param>
    ''' <returns>Vector</returns>
    Public Function RotateAroundZ(ByVal angle As Double) As Vector
        ' Rotation about Z turns X toward Y: (1,0,0) rotated by 90 gives (about 0,1,0).
        Return New Vector(Math.Cos(angle * Math.PI / 180) * Me._xir + -Math.Sin(angle * Math.PI / 180) * Me._yja,
                          Math.Sin(angle * Math.PI / 180) * Me._xir + Math.Cos(angle * Math.PI / 180) * Me._yja,
                          Me._zkh)
    End Function

    ''' <summary>
    ''' Gibt einen transformierten Vektor zurück, bezogen auf die neue Basis
    ''' </summary>
    ''' <param name="oldbase">Alte Basis (Unit-Vector der alten Basis)</param>
    ''' <param name="newbase">Neue Basis (Unit-Vector der neuen Basis)</param>
    ''' <returns>Transformierten Vektor zurück, bezogen auf die neue Basis</returns>
    Public Function Reorient(ByVal oldbase As Vector, ByVal newbase As Vector) As Vector
        If oldbase Is Nothing OrElse newbase Is Nothing Then Throw New ArgumentException("Oldbase oder Newbase ist nothing")

        ' Angle between the two bases from their normalized dot product, in radians from 0 to pi.
        Dim angle As Double = Math.Acos(Vector.DotProduct(oldbase, newbase) / oldbase.Length / newbase.Length)
        ' The rotation axis is newbase cross oldbase. Parallel or opposite bases give a zero cross
        ' product, NaN after Normalize, and so a NaN result.
        Dim normal As Vector = (newbase * oldbase).Normalize

        ' Rodrigues' rotation of this vector by angle about normal, where normal * Me is the cross
        ' product and is scaled by the sine afterwards. With oldbase (1,0,0) and newbase (0,1,0),
        ' normal is (0,0,-1), so (1,0,0) maps to (0,-1,0) up to rounding.
        Return Me * Math.Cos(angle) + (1 - Math.Cos(angle)) * Vector.DotProduct(normal, Me) * normal + normal * Me * Math.Sin(angle)
    End Function

    ''' <summary>
    ''' Gibt eine Koordinate abhängig von einem Referenzvektor zurück
    ''' </summary>
    ''' <param name="dependencyVector">Referenzvektor</param>
    ''' <returns>Koordinate abhängig vom großten Wert des Referenzvektors</returns>
    Public Function GetCoordinateDependingOnVector(ByVal dependencyVector As Vector) As Double
        If dependencyVector Is Nothing Then Throw New ArgumentException("DependencyVector ist nothing")

        ' Returns this vector's component on the axis where dependencyVector has its largest
        ' absolute value; ties prefer X, then Y. For example, (0.2,-0.9,0.1) selects Y. A NaN
        ' component fails every test and selects Z.
        If Math.Abs(dependencyVector.I) >= Math.Abs(dependencyVector.J) And Math.Abs(dependencyVector.I) >= Math.Abs(dependencyVector.K) Then Return Me.X
        If Math.Abs(dependencyVector.J) >= Math.Abs(dependencyVector.I) And Math.Abs(dependencyVector.J) >= Math.Abs(dependencyVector.K) Then Return Me.Y

        Return Me.Z
    End Function

    ''' <summary>
    ''' Ersetzt die Koordinate in abhänigkeit vom Referenzvektor IJK durch einen Neuen koordinatenwert
    ''' </summary>
    ''' <param name="newCoordinate">Neuer Koordinatenwert</param>
    ''' <param name="dependencyVector">Referenzvektor</param>
    ''' <param name="useSign">Berücksichtigung des Vorzeichens</param>
    ''' <returns>Ergebnis-Vektor</returns>
    Public Function ReplaceCoordinateDependingOnVector(newCoordinate As Double, dependencyVector As Vector, useSign As Boolean) As Vector
        ' With useSign, a negative dominant component stores the negated value. This (1,2,3) with
        ' newCoordinate 5 and dependency (0,0,-1) gives (1,2,-5); without useSign the result is
        ' (1,2,5).
        If dependencyVector Is Nothing Then Throw New ArgumentException("DependencyVector ist nothing")

        ' As in GetCoordinateDependingOnVector, ties go to X, then Y: (1,1,0) replaces X.
        If Math.Abs(dependencyVector.I) >= Math.Abs(dependencyVector.J) And Math.Abs(dependencyVector.I) >= Math.Abs(dependencyVector.K) Then
            If useSign And dependencyVector.I < 0 Then
                Return New Vector(-newCoordinate, Me.Y, Me.Z)
            Else
                Return New Vector(newCoordinate, Me.Y, Me.Z)
            End If
        End If

        If Math.Abs(dependencyVector.J) >= Math.Abs(dependencyVector.I) And Math.Abs(dependencyVector.J) >= Math.Abs(dependencyVector.K) Then
            If useSign And dependencyVector.J < 0 Then
                Return New Vector(Me.X, -newCoordinate, Me.Z)
            Else
                Return New Vector(Me.X, newCoordinate, Me.Z)
            End If
        End If

        ' The strict > here excludes nothing new, because any tie involving K has already matched
        ' the X or Y test above.
        If Math.Abs(dependencyVector.K) > Math.Abs(dependencyVector.I) And Math.Abs(dependencyVector.K) > Math.Abs(dependencyVector.J) Then
            If useSign And dependencyVector.K < 0 Then
                Return New Vector(Me.X, Me.Y, -newCoordinate)
            Else
                Return New Vector(Me.X, Me.Y, newCoordinate)
            End If
        End If

        ' Reached only when a component is NaN; all three components then become newCoordinate.
        Return New Vector(newCoordinate, newCoordinate, newCoordinate)
    End Function

    ''' <summary>
    ''' Storage behind the X/I/R aliases; the Y and Z fields below work the same way, and all three
    ''' default to 0.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _xir As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _yja As Double
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _zkh As Double
End Class
