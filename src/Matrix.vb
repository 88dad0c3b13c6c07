' Represents a 4 by 4 homogeneous transform stored row by row, with a cached inverse.
' Matrix-valued arithmetic, the rotation, translation and scale factories and CalcInverse refresh
' that cache by inverting a GenMatrix copy with GaussJordan, which throws for singular results.
' Writes through the indexer and ReadXml do not refresh it, so code that edits elements must call
' CalcInverse before Inverse, ReTransformPoint or ReTransformVector. XML holds the 16 values as
' one attribute.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization

Public Class Matrix
    Implements ICloneable
    Implements IXmlSerializable

    Private ReadOnly _matrix As Double(,)
    ''' <summary>
    ''' Holds the inverse from the last CalcInverse call; a Matrix built with New keeps zeros here
    ''' until then.
    ''' </summary>
    Private ReadOnly _inverse As Double(,)
    Private ReadOnly _testUnit As Double(,)

    ''' <summary>
    ''' Starts as the identity, but the cached inverse is not computed here.
    ''' </summary>
    Public Sub New()
        ReDim _matrix(3, 3)
        ReDim _inverse(3, 3)
        ReDim _testUnit(3, 3)

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                _matrix(i, j) = 0.0
            Next
        Next

        _matrix(0, 0) = 1.0
        _matrix(1, 1) = 1.0
        _matrix(2, 2) = 1.0
        _matrix(3, 3) = 1.0
    End Sub

    ''' <summary>
    ''' Copies all three arrays element by element, so a clone shares no storage with its source.
    ''' </summary>
    Private Sub New(matrix As Double(,), inverse As Double(,), testUnit As Double(,))
        ReDim _matrix(3, 3)
        ReDim _inverse(3, 3)
        ReDim _testUnit(3, 3)

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                _matrix(i, j) = matrix(i, j)
                _inverse(i, j) = inverse(i, j)
                _testUnit(i, j) = testUnit(i, j)
            Next
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return New Matrix(_matrix, _inverse, _testUnit)
    End Function

    Public Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    Public Sub WriteXml(writer As XmlWriter) Implements IXmlSerializable.WriteXml
        writer.WriteAttributeString("Matrix", ToString)
    End Sub

    Public Sub ReadXml(reader As XmlReader) Implements IXmlSerializable.ReadXml
        ' The attribute is the comma list written by WriteXml; when it is missing, ?. yields
        ' Nothing and the element is skipped with the matrix unchanged.
        Dim values As String() = reader.GetAttribute("Matrix")?.Split(","c)
        ' Skip moves the reader past this element before any early return, so the caller continues
        ' at the next node.
        reader.Skip()
        If values Is Nothing Then Return
        ' Only exactly 16 values are applied, row by row: index 6 goes to row 6 \ 4 = 1, column 6
        ' Mod 4 = 2. Any other count leaves the matrix as it was, and a value that fails to parse
        ' becomes 0.0.
        If values.Length = 16 Then
            For i As Integer = 0 To 15
                If Not Double.TryParse(values(i), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, New Globalization.CultureInfo("en-US"), _matrix(i \ 4, i Mod 4)) Then
                    _matrix(i \ 4, i Mod 4) = 0.0
                End If
            Next
        End If
    End Sub

    Public Overrides Function ToString() As String
        Dim tempStr As String = String.Empty

        For i As Integer = 0 To 15
            ' Fixed en-US formatting keeps the decimal mark a dot, so it cannot clash with the
            ' comma separator; 0.0#### gives one to five decimals, so the identity begins
            ' 1.0,0.0,0.0,0.0,0.0,1.0.
            tempStr &= _matrix(i \ 4, i Mod 4).ToString("0.0####", New Globalization.CultureInfo("en-US")) & ","
        Next i

        Return tempStr.Substring(0, tempStr.Length - 1)
    End Function

    Default Public Property Index(row As Integer, column As Integer) As Double
        Get
            Return _matrix(row, column)
        End Get
        Set(value As Double)
            _matrix(row, column) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a copy of the cached inverse, so editing the result leaves this matrix alone; the
    ''' copy's own inverse stays uncomputed.
    ''' </summary>
    Public ReadOnly Property Inverse As Matrix
        Get
            Dim matrix As Matrix = New Matrix
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    matrix(i, j) = _inverse(i, j)
                Next
            Next
            Return matrix
        End Get
    End Property

    Public Shared Operator +(first As Matrix, second As Matrix) As Matrix
        Return Add(first, second)
    End Operator

    Public Shared Function Add(first As Matrix, second As Matrix) As Matrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("First oder second ist nothing")
        End If

        Dim matrix As Matrix = New Matrix

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                matrix(i, j) = first(i, j) + second(i, j)
            Next
        Next

        ' Each matrix-valued operation recalculates the inverse of its result, so a singular
        ' result, such as a matrix added to its negation, throws from GaussJordan.
        matrix.CalcInverse()
        Return matrix
    End Function

    Public Shared Operator -(first As Matrix, second As Matrix) As Matrix
        Return Subtract(first, second)
    End Operator

    Public Shared Function Subtract(first As Matrix, second As Matrix) As Matrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("First oder second ist nothing")
        End If

        Dim matrix As Matrix = New Matrix

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                matrix(i, j) = first(i, j) - second(i, j)
            Next
        Next

        matrix.CalcInverse()

        Return matrix
    End Function

    ''' <summary>
    ''' Compares all 16 elements with a tolerance of 0.0000001 and ignores the cached inverse;
    ''' operands must not be Nothing.
    ''' </summary>
    Public Shared Operator =(first As Matrix, second As Matrix) As Boolean
        Dim retval As Boolean = True
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                If Math.Abs(first(i, j) - second(i, j)) > 0.0000001 Then
                    retval = False
                    Exit For
                End If
            Next
        Next

        Return retval
    End Operator

    Public Shared Operator <>(first As Matrix, second As Matrix) As Boolean
        Return Not (first = second)
    End Operator

    Public Overrides Function Equals(obj As Object) As Boolean
        If Not (TypeOf obj Is Matrix) Then
            Return False
        End If
        Return Me = DirectCast(obj, Matrix)
    End Function

    Public Shared Operator *(matrix As Matrix, vector As Vector) As Vector
        Return Multiply(matrix, vector)
    End Operator

    ''' <summary>
    ''' Uses only the upper-left 3 by 3 block, like TransformVector, so the translation column and
    ''' row 3 have no effect.
    ''' </summary>
    Public Shared Function Multiply(matrix As Matrix, vector As Vector) As Vector
        If matrix Is Nothing Then
            Throw New ArgumentException("Matrix ist nothing")
        End If

        If vector Is Nothing Then
            Throw New ArgumentException("Vector ist nothing")
        End If

        Dim result As Vector = New Vector()
        result.X = matrix(0, 0) * vector.X + matrix(0, 1) * vector.Y + matrix(0, 2) * vector.Z
        result.Y = matrix(1, 0) * vector.X + matrix(1, 1) * vector.Y + matrix(1, 2) * vector.Z
        result.Z = matrix(2, 0) * vector.X + matrix(2, 1) * vector.Y + matrix(2, 2) * vector.Z

        Return result
    End Function

    Public Shared Operator *(skalar As Double, matrix As Matrix) As Matrix
        Return Multiply(skalar, matrix)
    End Operator

    Public Shared Function Multiply(skalar As Double, matrix As Matrix) As Matrix
        If matrix Is Nothing Then
            Throw New ArgumentException("Matrix ist nothing")
        End If

        ' Row 3 is scaled too: 2 times the identity puts 2 at (3,3), which TransformPoint never
        ' reads. A factor of 0 gives a singular result, and CalcInverse throws.
        Dim matresult As Matrix = New Matrix
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                matresult(i, j) = matrix(i, j) * skalar
            Next
        Next

        matresult.CalcInverse()

        Return matresult
    End Function

    Public Shared Operator *(matrix As Matrix, skalar As Double) As Matrix
        Return Multiply(matrix, skalar)
    End Operator

    Public Shared Function Multiply(matrix As Matrix, skalar As Double) As Matrix
        Return Multiply(skalar, matrix)
    End Function

    Public Shared Operator *(first As Matrix, second As Matrix) As Matrix
        Return Multiply(first, second)
    End Operator

    ''' <summary>
    ''' The product applies second and then first: with first a translation by (10,0,0) and second a
    ''' scale by 2, the point (1,2,3) becomes (2,4,6) and then (12,4,6).
    ''' </summary>
    Public Shared Function Multiply(first As Matrix, second As Matrix) As Matrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("first oder second ist nothing")
        End If

        Dim result As Matrix = New Matrix()

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                Dim sum As Double = 0.0
                For k As Integer = 0 To 3
                    sum += first(i, k) * second(k, j)
                Next k
                result(i, j) = sum
            Next j
        Next i
        result.CalcInverse()

        Return result
    End Function

    ''' <summary>
    ''' The GenMatrix has upper bounds 3 and 3, so it is 4 by 4. GaussJordan throws for a singular
    ''' matrix before _inverse is written, so the previous inverse stays in place.
    ''' </summary>
    Public Sub CalcInverse()
        Dim tempMatrix As GenMatrix = New GenMatrix(3, 3)

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                tempMatrix(i, j) = _matrix(i, j)
            Next
        Next

        GenMatrix.GaussJordan(tempMatrix)

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                _inverse(i, j) = tempMatrix(i, j)
            Next
        Next

        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                Dim sum As Double = 0.0
                For k As Integer = 0 To 3
                    sum += _matrix(i, k) * _inverse(k, j)
                Next k
                _testUnit(i, j) = sum
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Treats the vector as a point with w = 1, so column 3 adds the translation; row 3 is not read
    ''' and there is no division by w. A translation of (10,0,0) takes (1,2,3) to (11,2,3).
    ''' </summary>
    Public Function TransformPoint(vector As Vector) As Vector
        Return New Vector(
                _matrix(0, 0) * vector.X + _matrix(0, 1) * vector.Y + _matrix(0, 2) * vector.Z + _matrix(0, 3),
                _matrix(1, 0) * vector.X + _matrix(1, 1) * vector.Y + _matrix(1, 2) * vector.Z + _matrix(1, 3),
                _matrix(2, 0) * vector.X + _matrix(2, 1) * vector.Y + _matrix(2, 2) * vector.Z + _matrix(2, 3))
    End Function

    ''' <summary>
    ''' Treats the vector as a direction with w = 0, so that same translation leaves (1,2,3)
    ''' unchanged.
    ''' </summary>
    Public Function TransformVector(vector As Vector) As Vector
        Return New Vector(
                _matrix(0, 0) * vector.X + _matrix(0, 1) * vector.Y + _matrix(0, 2) * vector.Z,
                _matrix(1, 0) * vector.X + _matrix(1, 1) * vector.Y + _matrix(1, 2) * vector.Z,
                _matrix(2, 0) * vector.X + _matrix(2, 1) * vector.Y + _matrix(2, 2) * vector.Z)
    End Function

    ''' <summary>
    ''' Applies the cached inverse as TransformPoint applies the matrix, undoing it when CalcInverse
    ''' has run since the last change: (11,2,3) returns to (1,2,3).
    ''' </summary>
    Public Function ReTransformPoint(vector As Vector) As Vector
        Return New Vector(
                _inverse(0, 0) * vector.X + _inverse(0, 1) * vector.Y + _inverse(0, 2) * vector.Z + _inverse(0, 3),
                _inverse(1, 0) * vector.X + _inverse(1, 1) * vector.Y + _inverse(1, 2) * vector.Z + _inverse(1, 3),
                _inverse(2, 0) * vector.X + _inverse(2, 1) * vector.Y + _inverse(2, 2) * vector.Z + _inverse(2, 3)
                )
    End Function

    Public Function ReTransformVector(vector As Vector) As Vector
        Return New Vector(
                _inverse(0, 0) * vector.X + _inverse(0, 1) * vector.Y + _inverse(0, 2) * vector.Z,
                _inverse(1, 0) * vector.X + _inverse(1, 1) * vector.Y + _inverse(1, 2) * vector.Z,
                _inverse(2, 0) * vector.X + _inverse(2, 1) * vector.Y + _inverse(2, 2) * vector.Z
                )
    End Function

    ''' <summary>
    ''' Angles are in degrees and are converted to radians. At 90 degrees the cosine is 0 and the
    ''' sine 1 up to rounding, so (0,1,0) maps to (0,0,1).
    ''' </summary>
    Public Shared Function GetRotationAroundXMatrix(angle As Double) As Matrix
        Dim matrix As Matrix = New Matrix

        matrix(0, 0) = 1.0
        matrix(0, 1) = 0.0
        matrix(0, 2) = 0.0
        matrix(0, 3) = 0.0
        matrix(1, 0) = 0.0
        matrix(1, 1) = Math.Cos(angle * Math.PI / 180.0)
        matrix(1, 2) = -Math.Sin(angle * Math.PI / 180.0)
        matrix(1, 3) = 0.0
        matrix(2, 0) = 0.0
        matrix(2, 1) = Math.Sin(angle * Math.PI / 180.0)
        matrix(2, 2) = Math.Cos(angle * Math.PI / 180.0)
        matrix(2, 3) = 0.0
        matrix(3, 0) = 0.0
        matrix(3, 1) = 0.0
        matrix(3, 2) = 0.0
        matrix(3, 3) = 1.0
        matrix.CalcInverse()

        Return matrix
    End Function

    ''' <summary>
    ''' Positive sine sits above the diagonal here, unlike the X and Z factories, so at 90 degrees
    ''' (0,0,1) maps to (1,0,0).
    ''' </summary>
    Public Shared Function GetRotationAroundYMatrix(angle As Double) As Matrix
        Dim matrix As Matrix = New Matrix

        matrix(0, 0) = Math.Cos(angle * Math.PI / 180.0)
        matrix(0, 1) = 0.0
        matrix(0, 2) = +Math.Sin(angle * Math.PI / 180.0)
        matrix(0, 3) = 0.0
        matrix(1, 0) = 0.0
        matrix(1, 1) = 1.0
        matrix(1, 2) = 0.0
        matrix(1, 3) = 0.0
        matrix(2, 0) = -Math.Sin(angle * Math.PI / 180.0)
        matrix(2, 1) = 0.0
        matrix(2, 2) = Math.Cos(angle * Math.PI / 180.0)
        matrix(2, 3) = 0.0
        matrix(3, 0) = 0.0
        matrix(3, 1) = 0.0
        matrix(3, 2) = 0.0
        matrix(3, 3) = 1.0
        matrix.CalcInverse()

        Return matrix
    End Function

    Public Shared Function GetRotationAroundZMatrix(angle As Double) As Matrix
        Dim matrix As Matrix = New Matrix

        matrix(0, 0) = Math.Cos(angle * Math.PI / 180.0)
        matrix(0, 1) = -Math.Sin(angle * Math.PI / 180.0)
        matrix(0, 2) = 0.0
        matrix(0, 3) = 0.0
        matrix(1, 0) = Math.Sin(angle * Math.PI / 180.0)
        matrix(1, 1) = Math.Cos(angle * Math.PI / 180.0)
        matrix(1, 2) = 0.0
        matrix(1, 3) = 0.0
        matrix(2, 0) = 0.0
        matrix(2, 1) = 0.0
        matrix(2, 2) = 1.0
        matrix(2, 3) = 0.0
        matrix(3, 0) = 0.0
        matrix(3, 1) = 0.0
        matrix(3, 2) = 0.0
        matrix(3, 3) = 1.0
        matrix.CalcInverse()

        Return matrix
    End Function

    ''' <summary>
    ''' Puts the offsets in column 3, which TransformPoint applies and TransformVector ignores; the
    ''' computed inverse shifts by the negated offsets.
    ''' </summary>
    Public Shared Function GetTranslationMatrix(deltaX As Double, deltaY As Double, deltaZ As Double) As Matrix
        Dim matrix As Matrix = New Matrix

        matrix(0, 0) = 1.0
        matrix(0, 1) = 0.0
        matrix(0, 2) = 0.0
        matrix(0, 3) = deltaX
        matrix(1, 0) = 0.0
        matrix(1, 1) = 1.0
        matrix(1, 2) = 0.0
        matrix(1, 3) = deltaY
        matrix(2, 0) = 0.0
        matrix(2, 1) = 0.0
        matrix(2, 2) = 1.0
        matrix(2, 3) = deltaZ
        matrix(3, 0) = 0.0
        matrix(3, 1) = 0.0
        matrix(3, 2) = 0.0
        matrix(3, 3) = 1.0
        matrix.CalcInverse()

        Return matrix
    End Function

    ''' <summary>
    ''' A zero factor makes the matrix singular, so CalcInverse throws and nothing is returned; a
    ''' factor of 2 on x maps (1,1,1) to (2,1,1).
    ''' </summary>
    Public Shared Function GetScaleMatrix(factorX As Double, factorY As Double, factorZ As Double) As Matrix
        Dim matrix As Matrix = New Matrix

        matrix(0, 0) = factorX
        matrix(0, 1) = 0.0
        matrix(0, 2) = 0.0
        matrix(0, 3) = 0.0
        matrix(1, 0) = 0.0
        matrix(1, 1) = factorY
        matrix(1, 2) = 0.0
        matrix(1, 3) = 0.0
        matrix(2, 0) = 0.0
        matrix(2, 1) = 0.0
        matrix(2, 2) = factorZ
        matrix(2, 3) = 0.0
        matrix(3, 0) = 0.0
        matrix(3, 1) = 0.0
        matrix(3, 2) = 0.0
        matrix(3, 3) = 1.0
        matrix.CalcInverse()

        Return matrix
    End Function
End Class
