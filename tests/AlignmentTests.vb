Public Class AlignmentTests

    <Fact>
    Public Sub AddMethodsStackStepsAndWriteDmisCommands()
        Dim alignment As New Alignment()
        alignment.AddTransValue("A1", 10, 0, -5.25)
        Assert.Equal("D(A1) = TRANS / XORIG, 10.000, YORIG, 0.000, ZORIG, -5.250", alignment.Current.DmisCommand)
        alignment.AddRotateZValue("A2", 90)
        Assert.Equal("D(A2) = ROTATE / ZAXIS, 90.000", alignment.Current.DmisCommand)
        alignment.AddTransValue("A3", New Vector(0, 0, 1.5))
        Assert.Equal("D(A3) = TRANS / XORIG, 0.000, YORIG, 0.000, ZORIG, 1.500", alignment.Current.DmisCommand)
        alignment.AddRotateXValue("A4", 45)
        Assert.Equal("D(A4) = ROTATE / XAXIS, 45.000", alignment.Current.DmisCommand)
        alignment.AddRotateYValue("A5", -30.5)
        Assert.Equal("D(A5) = ROTATE / YAXIS, -30.500", alignment.Current.DmisCommand)
        Assert.Equal(5, alignment.Count)

        ' Translation first, then the rotation around Z: (0,0,0) -> (10,0,-5.25) -> (0,10,-5.25).
        VectorTests.AssertVector(New Vector(0, 10, -5.25), alignment.GetAlignment("A2").Matrix.TransformPoint(New Vector(0, 0, 0)))
        Assert.Throws(Of ArgumentException)(Sub() alignment.AddTransValue("A6", Nothing))
        Assert.Equal(5, alignment.Count)
    End Sub

    <Fact>
    Public Sub NamedLookupsMatchExactlyAndNewestWins()
        Dim alignment As New Alignment()
        alignment.AddTransValue("Base", 1, 0, 0)
        alignment.AddTransValue("Base", 2, 0, 0)
        Assert.Contains("XORIG, 2.000", alignment.GetAlignment("Base").DmisCommand)
        Assert.Null(alignment.GetAlignment("base"))
        Assert.True(alignment.Exists("Base"))
        Assert.False(alignment.Exists("Bas"))
    End Sub

    <Fact>
    Public Sub LocalizeUsesCurrentAndGlobalizeFindsByPrefix()
        Dim alignment As New Alignment()
        Dim p As New Vector(1, 2, 3)
        Assert.Same(p, alignment.GetLocalizedPoint(p))
        Assert.Same(p, alignment.GetLocalizedVector(p))

        alignment.AddTransValue("Origin", -1, -1, -1)
        alignment.AddRotateZValue("Turned", 90)
        VectorTests.AssertVector(New Vector(-1, 0, 2), alignment.GetLocalizedPoint(p))
        VectorTests.AssertVector(New Vector(-2, 1, 3), alignment.GetLocalizedVector(p))
        VectorTests.AssertVector(p, alignment.GetGlobalizedPoint(New Vector(-1, 0, 2), "turn"))
        VectorTests.AssertVector(New Vector(1, 1, 2), alignment.GetGlobalizedPoint(New Vector(0, 0, 1), "ORIG"))
        VectorTests.AssertVector(p, alignment.GetGlobalizedVector(New Vector(-2, 1, 3), "Tu"))
        Assert.Same(p, alignment.GetGlobalizedPoint(p, "Other"))
        Assert.Same(p, alignment.GetGlobalizedVector(p, "Other"))
    End Sub

    <Fact>
    Public Sub CloneIsIndependentOfTheOriginal()
        Dim alignment As New Alignment()
        alignment.AddTransValue("A1", 1, 2, 3)
        Dim copy As Alignment = DirectCast(alignment.Clone(), Alignment)
        copy.Current.Matrix(0, 3) = 50
        copy.AddRotateXValue("A2", 10)
        Assert.Equal(1.0, alignment.Current.Matrix(0, 3))
        Assert.Equal(1, alignment.Count)
        Assert.Equal(2, copy.Count)
        Assert.Equal("A1", alignment.Current.Name)
    End Sub

    Private Shared ReadOnly X As New Vector(1, 0, 0)
    Private Shared ReadOnly Y As New Vector(0, 1, 0)
    Private Shared ReadOnly Z As New Vector(0, 0, 1)

    ' Each function with the two axes of its rotation plane and its target direction.
    Private Shared ReadOnly RotateFunctions As (Turn As Func(Of Alignment, Vector, Double), U As Vector, V As Vector, Target As Vector)() = {
        (Function(a, d) a.RotateAroundYtoXPlusDir("R", d), X, Z, X),
        (Function(a, d) a.RotateAroundYtoXMinusDir("R", d), X, Z, -X),
        (Function(a, d) a.RotateAroundYtoZPlusDir("R", d), X, Z, Z),
        (Function(a, d) a.RotateAroundYtoZMinusDir("R", d), X, Z, -Z),
        (Function(a, d) a.RotateAroundZtoXPlusDir("R", d), X, Y, X),
        (Function(a, d) a.RotateAroundZtoXMinusDir("R", d), X, Y, -X),
        (Function(a, d) a.RotateAroundZtoYPlusDir("R", d), X, Y, Y),
        (Function(a, d) a.RotateAroundZtoYMinusDir("R", d), X, Y, -Y),
        (Function(a, d) a.RotateAroundXtoYPlusDir("R", d), Y, Z, Y),
        (Function(a, d) a.RotateAroundXtoYMinusDir("R", d), Y, Z, -Y),
        (Function(a, d) a.RotateAroundXtoZPlusDir("R", d), Y, Z, Z),
        (Function(a, d) a.RotateAroundXtoZMinusDir("R", d), Y, Z, -Z)}

    <Fact>
    Public Sub RotateToDirectionTurnsEveryDirectionOntoItsTarget()
        For Each f In RotateFunctions
            Dim directions As New List(Of Vector)
            For degree As Integer = 0 To 345 Step 15
                directions.Add(Math.Cos(degree * Math.PI / 180) * f.U + Math.Sin(degree * Math.PI / 180) * f.V)
            Next
            For Each axis As Vector In {f.U, f.V, -f.U, -f.V}
                Dim other As Vector = If(Math.Abs(Vector.DotProduct(axis, f.U)) > 0.5, f.V, f.U)
                directions.AddRange({axis, axis + 0.000000001 * other, axis - 0.000000001 * other})
            Next
            For Each dir As Vector In directions
                Dim alignment As New Alignment()
                Dim angle As Double = f.Turn(alignment, dir)
                Dim turned As Vector = alignment.GetLocalizedVector(dir)
                Assert.True((turned - f.Target).Length() < 0.0001, $"{f.Target} from {dir.ToVectorString}: {turned}")
                Assert.Equal(alignment.Count = 0, Math.Abs(angle) <= 0.01)
            Next
        Next
    End Sub

    <Theory>
    <InlineData(8, 0, -1, 0, "XAXIS, 180.000", -180)>
    <InlineData(8, 0, 0, -1, "XAXIS, 90.000", -90)>
    <InlineData(8, 0, 0.000000001, -1, "XAXIS, 90.000", -90)>
    <InlineData(6, -1, 0, 0, "ZAXIS, -90.000", 90)>
    <InlineData(9, 0, 0, 1, "XAXIS, 90.000", -90)>
    <InlineData(9, 0, 0.000000001, 1, "XAXIS, 90.000", -90)>
    <InlineData(9, 0, -0.000000001, 1, "XAXIS, 90.000", -90)>
    <InlineData(7, -1, 0, 0, "ZAXIS, 90.000", -90)>
    Public Sub RotateToDirectionWritesTheTurn(index As Integer, i As Double, j As Double, k As Double, command As String, expected As Double)
        Dim alignment As New Alignment()
        Assert.Equal(expected, RotateFunctions(index).Turn(alignment, New Vector(i, j, k)), 4)
        Assert.Equal("D(R) = ROTATE / " & command, alignment.Current.DmisCommand)
    End Sub

    <Fact>
    Public Sub RotateToDirectionRefusesNothing()
        Dim alignment As New Alignment()
        Assert.Throws(Of ArgumentException)(Function() alignment.RotateAroundZtoXPlusDir("R", Nothing))
    End Sub

End Class
