Imports BasisLib.Feature

Public Class RegistryTests

    Private Shared ReadOnly Master As New Arm("M", Arm.EArm.MasterArm, Nothing)

    Private Shared Function Plane(name As String, z As Double) As Plane
        Return New Plane(name, "A1", Master, EDefinedMeasured.Defined, New Vector(0, 0, z), New Vector(0, 0, 1))
    End Function

    <Fact>
    Public Sub FeaturesAddReplacesByNameAndTracksCurrent()
        Dim features As New Features()
        features.Clear()
        Dim first As Plane = Plane("PL1", 1)
        Dim second As Plane = Plane("PL2", 2)
        Dim replacement As Plane = Plane("PL1", 3)
        features.Add(first)
        features.Add(second)
        Assert.Same(second, features.Current)
        features.Add(replacement)
        Assert.Same(replacement, features.Current)
        Assert.Same(replacement, features("PL1"))
        Assert.True(features.Exists("PL2"))
        Assert.False(features.Exists("pl2"))
        Assert.Equal(2, features.Cast(Of Features.BaseFeature).Count())
        Dim other As New Features()
        Assert.Same(second, other("PL2"))
        Assert.Throws(Of KeyNotFoundException)(Function() features("PL3"))
        Assert.Throws(Of ArgumentException)(Sub() features.Add(Nothing))
    End Sub

    <Fact>
    Public Sub DatumsAddReplacesByNameAndTracksCurrent()
        Dim datums As New Datums()
        datums.Clear()
        datums.Add(New BaseDatum("A", "PL1"))
        datums.Add(New BaseDatum("B", "CY1"))
        Assert.Equal("CY1", datums.Current.Feature)
        datums.Add(New BaseDatum("A", "PL2"))
        Assert.Equal("PL2", datums.Current.Feature)
        Assert.Equal("PL2", datums("A").Feature)
        datums.Current = New BaseDatum("A", "PL3")
        Assert.Equal("PL3", datums("A").Feature)
        Assert.True(datums.Exists("B"))
        Assert.False(datums.Exists("C"))
        Assert.Equal(2, datums.Cast(Of BaseDatum).Count())
        Assert.Throws(Of ArgumentException)(Sub() datums.Add(Nothing))
    End Sub

    <Fact>
    Public Sub FeatureToleranceIsFoundByType()
        Dim pl As Plane = Plane("PL1", 0)
        Dim flat As New Tolerance.Flatness("F1", Master, 0.02)
        pl.AddTolerance(New Tolerance.Diameter("D1", Master, -0.1, 0.1))
        pl.AddTolerance(flat)
        pl.AddTolerance(New Tolerance.Flatness("F2", Master, 0.05))
        Assert.Same(flat, pl.FindToleranceByType(New Tolerance.Flatness("any", Master, 1)))
        Assert.Null(pl.FindToleranceByType(New Tolerance.Angle("any", Master, 0, 1)))
        Assert.Null(pl.FindToleranceByType(Nothing))
        Assert.Equal(3, pl.Tolerance.Count)
    End Sub

    <Fact>
    Public Sub SensorsFindByNameOrAlternativeName()
        Dim sensors As New Sensors()
        Dim slave As New Arm("S", Arm.EArm.SlaveArm, Nothing)
        Dim first As New Sensors.Sensor("probe.prb", "T1", Master, 1, New Vector(0, 0, -100), New Vector(0, 0, 1), 0, 0, 2)
        Dim second As New Sensors.Sensor("probe.prb", "T2", Master, 2, New Vector(30, 40, 0), New Vector(1, 0, 0), 90, 90, 45, 3)
        second.AlternativeName = "SIDE"
        sensors.Add(first)
        sensors.Add(second)
        Assert.Same(second, sensors.Current)
        Assert.Equal(50.0, sensors.Current.Length)
        Assert.True(sensors.Exists("probe.prb", "SIDE", Master))
        Assert.True(sensors.Exists("probe.prb", "T1", Master))
        Assert.False(sensors.Exists("probe.prb", "T1", slave))
        Assert.False(sensors.Exists("other.prb", "T1", Master))
        Assert.Same(second, sensors("probe.prb", "T2", Master))
        Assert.Same(first, sensors("probe.prb", "SIDE", Master))
        Assert.Same(first, sensors("probe.prb", "T2", slave))

        Dim copies As List(Of Sensors.Sensor) = DirectCast(sensors.Clone(), List(Of Sensors.Sensor))
        Assert.Equal(2, copies.Count)
        Assert.NotSame(second, copies(1))
        Assert.Equal("T2", copies(1).Name)
        Assert.Equal(3.0, copies(1).Diameter)
        Assert.True(copies(1).HasCAxis)
        Assert.Equal(45.0, copies(1).CAngle)
        Assert.Equal("SIDE", copies(1).AlternativeName)

        sensors.Clear()
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() sensors("probe.prb", "T1", Master))
    End Sub

    <Fact>
    Public Sub ArmsCompareByRoleAndNameTheirRole()
        Dim cmm As New Arm("CMM")
        Assert.True(cmm.IsCommonSection())
        Assert.True(New Arm("B", Arm.EArm.BothArms, Nothing).IsCommonSection())
        Assert.False(Master.IsCommonSection())
        Assert.True(Master.IsMaster())
        Assert.True(New Arm("x", Arm.EArm.SlaveArm, Nothing).IsSlave())
        Assert.True(Master = New Arm("Other", Arm.EArm.MasterArm, Nothing))
        Assert.True(Master <> cmm)
        Assert.False(Master = Nothing)
        Assert.True(Master.Equals(New Arm("Other", Arm.EArm.MasterArm, Nothing)))
        Assert.Equal("CMM", cmm.ToString())
        Assert.Equal("M Master Arm", Master.ToString())
        Assert.Equal("S Slave Arm", New Arm("S", Arm.EArm.SlaveArm, Nothing).ToString())
        Assert.Equal("B common section", New Arm("B", Arm.EArm.BothArms, Nothing).ToString())

        Dim withHead As New Arm("H", Arm.EArm.SlaveArm, New Head("PH10", Head.EHeadType.Indexable, "XPLUS", "YMINUS"))
        Dim copy As Arm = DirectCast(withHead.Clone(), Arm)
        Assert.NotSame(withHead.Head, copy.Head)
        Assert.Equal(270.0, copy.Head.Rotation)
    End Sub

    <Fact>
    Public Sub HeadTakesOrientationAndRotationFromAxisNames()
        Dim head As New Head("PH10", Head.EHeadType.Indexable, "ZMINUS", "XPLUS")
        VectorTests.AssertVector(New Vector(0, 0, -1), head.MountOrientation)
        Assert.Equal(180.0, head.Rotation)
        Assert.Equal(90.0, New Head("h", Head.EHeadType.Fixed, "XMINUS", "YPLUS").Rotation)
        Assert.Equal(90.0, New Head("h", Head.EHeadType.Fixed, "YPLUS", "ZPLUS").Rotation)
        Assert.Equal(270.0, New Head("h", Head.EHeadType.Fixed, "YMINUS", "ZPLUS").Rotation)
        Assert.Equal(270.0, New Head("h", Head.EHeadType.Fixed, "ZPLUS", "YMINUS").Rotation)
        Assert.Equal(0.0, New Head("h", Head.EHeadType.Fixed, "ZPLUS", "ZMINUS").Rotation)
        Dim unknown As New Head("h", Head.EHeadType.Fixed, "zplus", "XPLUS")
        Assert.Null(unknown.MountOrientation)
        Assert.Equal(0.0, unknown.Rotation)
    End Sub

    <Fact>
    Public Sub ProgramSplitsTextIntoLinesThatKeepTheArm()
        Dim program As New BasisLib.Program()
        Dim nl As String = Environment.NewLine
        program.Add(Master, "A" & nl & "B" & nl & "dropped")
        program.Add(New Arm("S", Arm.EArm.SlaveArm, Nothing), "C" & nl)
        program.Add(Master, "")
        Assert.Equal(3, program.NumberOfProgramLines)
        Assert.Equal("A" & nl, program(0).Dmis)
        Assert.Equal("B" & nl, program(1).Dmis)
        Assert.True(program(1).Arm.IsMaster())
        Assert.True(program(2).Arm.IsSlave())
        Assert.Equal({"A" & nl, "B" & nl, "C" & nl}, program.Cast(Of Command).Select(Function(c) c.Dmis))

        Dim same As New Command() With {.Arm = New Arm("X", Arm.EArm.MasterArm, Nothing), .Dmis = "B" & nl}
        Assert.True(program(1) = same)
        Assert.True(program(1).Equals(same))
        Assert.True(program(0) <> same)
        Assert.True(program(2) <> New Command() With {.Arm = Master, .Dmis = "C" & nl})
        Assert.True(CType(Nothing, Command) = Nothing)
        Assert.True(same <> Nothing)
        Assert.False(same.Equals("B"))
    End Sub

End Class
