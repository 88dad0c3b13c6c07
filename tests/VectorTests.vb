Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class VectorTests

    ''' <summary>
    ''' WriteXml writes the Vector attribute onto whatever element is open, so an "Item" element is
    ''' opened around it to give complete XML text.
    ''' </summary>
    Friend Shared Function WriteXmlText(item As IXmlSerializable) As String
        Dim text As New StringWriter()
        Using writer As XmlWriter = XmlWriter.Create(text)
            writer.WriteStartElement("Item")
            item.WriteXml(writer)
            writer.WriteEndElement()
        End Using
        Return text.ToString()
    End Function

    Friend Shared Sub ReadXmlText(item As IXmlSerializable, xml As String)
        ' MoveToContent places the reader on the root element, where ReadXml expects the attribute
        ' to be.
        Using reader As XmlReader = XmlReader.Create(New StringReader(xml))
            reader.MoveToContent()
            item.ReadXml(reader)
        End Using
    End Sub

    ''' <summary>
    ''' Each component is compared to a number of decimal places, 6 by default, because rotations
    ''' and normalization give results that are not exact.
    ''' </summary>
    Friend Shared Sub AssertVector(expected As Vector, actual As Vector, Optional precision As Integer = 6)
        Assert.Equal(expected.X, actual.X, precision)
        Assert.Equal(expected.Y, actual.Y, precision)
        Assert.Equal(expected.Z, actual.Z, precision)
    End Sub

    <Fact>
    Public Sub OperatorsComputeSumsProductsAndLeaveOperandsUnchanged()
        Dim a As New Vector(1, 2, 3)
        Dim b As New Vector(4, -5, 6)
        AssertVector(New Vector(5, -3, 9), a + b)
        AssertVector(New Vector(-3, 7, -3), a - b)
        AssertVector(New Vector(2, 4, 6), 2 * a)
        AssertVector(New Vector(2, 4, 6), a * 2)
        AssertVector(New Vector(0.5, 1, 1.5), a / 2)
        AssertVector(New Vector(-1, -2, -3), -a)
        ' Multiplying two vectors gives the cross product: X times Y is Z, and reversing the order
        ' negates it. For a and b: (2·6−3·(−5), 3·4−1·6, 1·(−5)−2·4) = (27, 6, −13).
        AssertVector(New Vector(0, 0, 1), New Vector(1, 0, 0) * New Vector(0, 1, 0))
        AssertVector(New Vector(0, 0, -1), New Vector(0, 1, 0) * New Vector(1, 0, 0))
        AssertVector(New Vector(27, 6, -13), a * b)
        ' 1·4 + 2·(−5) + 3·6 = 12.
        Assert.Equal(12.0, Vector.DotProduct(a, b))
        ' None of the operators above changed a.
        AssertVector(New Vector(1, 2, 3), a)
        Assert.Equal(5.0, New Vector(3, 4, 0).Length())
        ' The vector (3,0,4) has length 5, so each component is divided by 5.
        AssertVector(New Vector(0.6, 0, 0.8), New Vector(3, 0, 4).Normalize())
    End Sub

    <Fact>
    Public Sub EqualityAllowsOnlyTinyDifferences()
        ' A difference of 1e-8 still counts as equal, but 0.001 does not; comparing with a string
        ' is never equal.
        Assert.True(New Vector(1, 2, 3) = New Vector(1 + 0.00000001, 2, 3))
        Assert.True(New Vector(1, 2, 3) <> New Vector(1, 2, 3.001))
        Assert.False(New Vector(1, 2, 3).Equals("1.0,2.0,3.0"))
    End Sub

    <Fact>
    Public Sub NothingOperandRaisesArgumentException()
        Dim v As New Vector(1, 0, 0)
        ' Each operator and method rejects a Nothing vector with ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() v + Nothing)
        Assert.Throws(Of ArgumentException)(Function() Vector.Subtract(Nothing, v))
        Assert.Throws(Of ArgumentException)(Function() 2.0 * CType(Nothing, Vector))
        Assert.Throws(Of ArgumentException)(Function() v * CType(Nothing, Vector))
        Assert.Throws(Of ArgumentException)(Function() Vector.DotProduct(v, Nothing))
        Assert.Throws(Of ArgumentException)(Function() -CType(Nothing, Vector))
        Assert.Throws(Of ArgumentException)(Function() v.Reorient(Nothing, v))
        Assert.Throws(Of ArgumentException)(Function() v.GetCoordinateDependingOnVector(Nothing))
        Assert.Throws(Of ArgumentException)(Function() v.ReplaceCoordinateDependingOnVector(1, Nothing, False))
    End Sub

    <Fact>
    Public Sub RotationsTurnCounterclockwiseLikeTheMatrices()
        ' Angles are in degrees and turn counterclockwise: about X, Y goes to Z; about Y, Z goes
        ' to X; about Z, X goes to Y.
        AssertVector(New Vector(0, 0, 1), New Vector(0, 1, 0).RotateAroundX(90))
        AssertVector(New Vector(1, 0, 0), New Vector(0, 0, 1).RotateAroundY(90))
        AssertVector(New Vector(0, 1, 0), New Vector(1, 0, 0).RotateAroundZ(90))
        Dim p As New Vector(1, 2, 3)
        ' At 30 degrees, each rotation method must agree with transforming by the matching
        ' rotation matrix.
        AssertVector(Matrix.GetRotationAroundXMatrix(30).TransformVector(p), p.RotateAroundX(30))
        AssertVector(Matrix.GetRotationAroundYMatrix(30).TransformVector(p), p.RotateAroundY(30))
        AssertVector(Matrix.GetRotationAroundZMatrix(30).TransformVector(p), p.RotateAroundZ(30))
    End Sub

    <Fact>
    Public Sub ReorientCarriesNewBaseOntoOldBase()
        Dim oldBase As New Vector(1, 0, 0)
        Dim newBase As New Vector(0, 1, 0)
        ' Carrying newBase (0,1,0) onto oldBase (1,0,0) turns the frame −90° about Z, so X goes to
        ' (0,−1,0) and a vector along Z is unchanged.
        AssertVector(New Vector(1, 0, 0), New Vector(0, 1, 0).Reorient(oldBase, newBase))
        AssertVector(New Vector(0, -1, 0), New Vector(1, 0, 0).Reorient(oldBase, newBase))
        AssertVector(New Vector(0, 0, 2), New Vector(0, 0, 2).Reorient(oldBase, newBase))
    End Sub

    <Fact>
    Public Sub CoordinateDependingOnVectorPicksTheLargestComponent()
        Dim p As New Vector(1, 2, 3)
        ' The coordinate is chosen by the direction's largest absolute component. A tie picks the
        ' earlier axis: (0.6,0.6) gives X and (0.7,0.7) gives Y. The value −1 picks Z by its
        ' magnitude.
        Assert.Equal(1.0, p.GetCoordinateDependingOnVector(New Vector(0.6, 0.6, 0.5)))
        Assert.Equal(2.0, p.GetCoordinateDependingOnVector(New Vector(0, 0.7, 0.7)))
        Assert.Equal(3.0, p.GetCoordinateDependingOnVector(New Vector(0, 0.1, -1)))
        AssertVector(New Vector(5, 2, 3), p.ReplaceCoordinateDependingOnVector(5, New Vector(-1, 0, 0), False))
        ' With True, the sign of the chosen direction component is applied, so −1 gives −5. In the
        ' (0,−0.7,0.7) tie, Y wins and its negative sign gives −5.
        AssertVector(New Vector(-5, 2, 3), p.ReplaceCoordinateDependingOnVector(5, New Vector(-1, 0, 0), True))
        AssertVector(New Vector(1, -5, 3), p.ReplaceCoordinateDependingOnVector(5, New Vector(0, -1, 0.5), True))
        AssertVector(New Vector(1, 2, -5), p.ReplaceCoordinateDependingOnVector(5, New Vector(0, 0, -1), True))
        AssertVector(New Vector(5, 2, 3), p.ReplaceCoordinateDependingOnVector(5, New Vector(1, 1, 0), True))
        AssertVector(New Vector(1, -5, 3), p.ReplaceCoordinateDependingOnVector(5, New Vector(0, -0.7, 0.7), True))
    End Sub

    <Fact>
    Public Sub TextFormsRoundToTheirDecimals()
        Dim v As New Vector(1, -0.123456789, 1234.5)
        ' ToString rounds to 5 decimals and ToVectorString to 7, and both keep at least one
        ' decimal, as in "1.0". A format string is applied to each component.
        Assert.Equal("1.0,-0.12346,1234.5", v.ToString())
        Assert.Equal("1.0,-0.1234568,1234.5", v.ToVectorString)
        Assert.Equal("1.00,-0.12,1234.50", v.ToString("0.00"))
    End Sub

    <Fact>
    Public Sub XmlAttributeRoundTripKeepsFiveDecimals()
        Dim xml As String = WriteXmlText(New Vector(1.23456789, -2, 3.5))
        ' The attribute keeps 5 decimals, so the value read back is exactly 1.23457, checked to 9
        ' places.
        Assert.Contains("Vector=""1.23457,-2.0,3.5""", xml)
        Dim read As New Vector()
        ReadXmlText(read, xml)
        AssertVector(New Vector(1.23457, -2, 3.5), read, 9)

        Dim unparsed As New Vector(7, 8, 9)
        ' A component that fails to parse becomes 0, while the others are parsed, replacing the
        ' earlier 7, 8 and 9.
        ReadXmlText(unparsed, "<P Vector=""1,x,3""/>")
        AssertVector(New Vector(1, 0, 3), unparsed)
    End Sub

    <Fact>
    Public Sub ReadXmlLeavesTheReaderOnTheNextElement()
        ' The matrix attribute uses Matrix.ToString output, and each ReadXml consumes its own
        ' element, leaving the reader on "L".
        Using reader As XmlReader = XmlReader.Create(New StringReader("<H><V Vector=""1,2,3""/><M Matrix=""" & Matrix.GetTranslationMatrix(4, 5, 6).ToString() & """/><L/></H>"))
            reader.ReadStartElement("H")
            Dim v As New Vector()
            v.ReadXml(reader)
            Dim m As New Matrix()
            m.ReadXml(reader)
            Assert.Equal("L", reader.Name)
            AssertVector(New Vector(1, 2, 3), v)
            Assert.True(m = Matrix.GetTranslationMatrix(4, 5, 6))
        End Using
    End Sub

End Class
