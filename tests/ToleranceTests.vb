Imports BasisLib.Tolerance

Public Class ToleranceTests

    Private Shared ReadOnly Master As New Arm("M", Arm.EArm.MasterArm, Nothing)
    Private Shared ReadOnly Slave As New Arm("S", Arm.EArm.SlaveArm, Nothing)
    Private Shared ReadOnly Both As New Arm("B", Arm.EArm.BothArms, Nothing)

    <Fact>
    Public Sub AddKeysByNameAndArmAndReplacesTheSameKey()
        Dim ts As New Tolerances()
        Dim onMaster As New Diameter("D1", Master, -0.1, 0.1)
        Dim onSlave As New Diameter("D1", Slave, -0.2, 0.2)
        ts.Add(onMaster)
        ts.Add(onSlave)
        Assert.True(ts.Exists("D1:M Master Arm"))
        Assert.False(ts.Exists("D1"))
        Assert.Same(onMaster, ts("D1:M Master Arm"))
        Assert.Same(onSlave, ts(Slave, "D1"))
        Assert.Same(onMaster, ts(Both, "D1"))
        Assert.Null(ts(Master, "D2"))
        Dim replacement As New Diameter("D1", Master, -0.3, 0.3)
        ts.Add(replacement)
        Assert.Same(replacement, ts("D1:M Master Arm"))
        Assert.Equal(2, ts.Cast(Of Tolerances.BaseTolerance).Count())
        Assert.Throws(Of ArgumentException)(Sub() ts.Add(Nothing))
    End Sub

    <Fact>
    Public Sub CurrentFollowsAddAndTheItemFoundByEquality()
        Dim ts As New Tolerances()
        Dim t As New Diameter("D1", Master, -0.1, 0.1)
        ts.Add(t)
        Assert.Same(t, ts.Current)
        Dim second As New Diameter("D1", Slave, -0.2, 0.2)
        ts.Add(second)
        Assert.Same(second, ts.Current)
        Assert.Same(t, ts(New Diameter("other", Master, -0.1, 0.1)))
        Assert.Same(t, ts.Current)
        Dim replacement As New Diameter("D1", Master, -0.3, 0.3)
        ts.Current = replacement
        Assert.Same(replacement, ts("D1:M Master Arm"))
        Assert.Same(second, ts("D1:S Slave Arm"))
        Assert.Equal(2, ts.Cast(Of Tolerances.BaseTolerance).Count())
    End Sub

    <Fact>
    Public Sub ItemByLabelSearchesAlternateNamesOnThatArm()
        Dim ts As New Tolerances()
        Dim onMaster As New Diameter("D1", Master, -0.1, 0.1)
        Dim onSlave As New Diameter("D2", Slave, -0.1, 0.1)
        onMaster.AddAlternateName("42")
        onSlave.AddAlternateName("42")
        ts.Add(onMaster)
        ts.Add(onSlave)
        Assert.Same(onMaster, ts("42: Master Arm"))
        Assert.Same(onSlave, ts("42: Slave Arm"))
        Assert.Same(onMaster, ts("42: common section"))
        Assert.Same(onMaster, ts("42:Slave Arm"))
        Assert.Null(ts("43: Master Arm"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() ts("42"))
    End Sub

    <Fact>
    Public Sub ExistsAndRemoveCompareTypeArmAndLimits()
        Dim ts As New Tolerances()
        ts.Add(New Diameter("D1", Master, -0.1, 0.1))
        ts.Add(New Distance("L1", Master, 50, -0.5, 0.5))
        Assert.True(ts.Exists(New Diameter("other", Master, -0.1005, 0.1)))
        Assert.False(ts.Exists(New Diameter("D1", Master, -0.1, 0.102)))
        Assert.False(ts.Exists(New Diameter("D1", Slave, -0.1, 0.1)))
        Assert.False(ts.Exists(New Length("D1", Master, -0.1, 0.1)))
        Assert.True(ts.Exists(New Distance("L1", Slave, 0, -9, 9)))
        Assert.False(ts.Exists(New Distance("L2", Master, 50, -0.5, 0.5)))
        Assert.False(ts.Exists(CType(Nothing, Tolerances.BaseTolerance)))
        Assert.Equal("Coordinate.Y", New Coordinate("C", Master, Constants.EAxis.Yaxis, 0, 1).GetToleranceType())
        Assert.False(New Coordinate("C", Master, Constants.EAxis.Xaxis, 0, 1).IsEquals(New Coordinate("C", Master, Constants.EAxis.Yaxis, 0, 1)))

        ts.Remove(New Diameter("x", Master, -0.1, 0.1))
        Assert.False(ts.Exists("D1:M Master Arm"))
        ts.Remove(New Diameter("x", Master, -0.1, 0.1))
        ts.Remove(Nothing)
        Assert.True(ts.Exists("L1:M Master Arm"))
    End Sub

    <Fact>
    Public Sub FindersFilterByArmAndType()
        Dim ts As New Tolerances()
        Dim dia As New Diameter("D1", Master, -0.1, 0.1)
        Dim x As New Coordinate("X1", Slave, Constants.EAxis.Xaxis, -0.1, 0.1)
        Dim y As New Coordinate("Y1", Master, Constants.EAxis.Yaxis, -0.1, 0.1)
        For Each t As Tolerances.BaseTolerance In {dia, x, y}
            t.AddFeatureReference("CIR1")
            ts.Add(t)
        Next
        dia.AddAlternateName("7")
        dia.AddAlternateName("7")
        x.AddAlternateName("7")

        Dim xType As New Coordinate("any", Master, Constants.EAxis.Xaxis, 0, 0)
        Assert.Equal(3, ts.FindByReferenceFeature("CIR1").Count)
        Assert.Empty(ts.FindByReferenceFeature("CIR2"))
        Assert.Equal({dia, y}, ts.FindByReferenceFeature(Master, "CIR1"))
        Assert.Equal(3, ts.FindByReferenceFeature(Both, "CIR1").Count)
        Assert.Equal({x}, ts.FindByReferenceFeature(Both, "CIR1", xType))
        Assert.Empty(ts.FindByReferenceFeature(Master, "CIR1", xType))

        Assert.Equal({dia, x}, ts.FindByAlternateName("7"))
        Assert.Equal({dia}, ts.FindByAlternateName(Master, "7"))
        Assert.Equal({dia, dia}, ts.FindByAlternateName("7", New Diameter("any", Slave, 0, 0)))
        Assert.Equal({x}, ts.FindByAlternateName(Both, "7", xType))
        Assert.Empty(ts.FindByAlternateName(Master, "7", xType))
    End Sub

    <Fact>
    Public Sub CopySharesTolerancesButNotEntries()
        Dim ts As New Tolerances()
        Dim dia As New Diameter("D1", Master, -0.1, 0.1)
        ts.Add(dia)
        Dim copy As New Tolerances(ts)
        copy.Add(New Diameter("D2", Master, -0.2, 0.2))
        dia.UpperTolerance = 0.5
        Assert.False(ts.Exists("D2:M Master Arm"))
        Assert.Equal(0.5, copy("D1:M Master Arm").UpperTolerance)
    End Sub

    <Fact>
    Public Sub OutputNameFollowsThePositionOfTheAlternateName()
        Dim dia As New Diameter("D1", Master, -0.1, 0.1)
        dia.AddAlternateName("12")
        dia.AddOutputName("A")
        dia.AddAlternateName("14")
        dia.AddOutputName("B")
        Assert.Equal("B", dia("14"))
        Assert.Equal("A", dia("99"))
        Assert.True(dia.HasAlternateName("14"))
        Assert.False(dia.HasAlternateName("13"))
        Dim bare As New Diameter("D2", Master, 0, 0)
        Assert.False(bare.HasAlternateName())
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() bare("12"))
    End Sub

End Class
