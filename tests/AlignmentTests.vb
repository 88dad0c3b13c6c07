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

    <Fact>
    Public Sub RotateToDirectionAddsTheTurnAndReturnsItsNegation()
        Dim alignment As New Alignment()
        Assert.Equal(-90.0, alignment.RotateAroundYtoXPlusDir("R1", New Vector(0, 0, 1)), 6)
        Assert.Equal("D(R1) = ROTATE / YAXIS, 90.000", alignment.Current.DmisCommand)
        Assert.Equal(0.0, alignment.RotateAroundXtoYPlusDir("R2", New Vector(0, 1, 0)))
        Assert.False(alignment.Exists("R2"))
        Assert.Throws(Of ArgumentException)(Function() alignment.RotateAroundZtoXPlusDir("R3", Nothing))
    End Sub

End Class
