Imports BasisLib.Variable

Public Class VariableTests

    ''' <summary>
    ''' Both arms are shared by every test in the class; a variable is keyed by its arm together
    ''' with its name, so "V1" can exist once on Master and once on Slave.
    ''' </summary>
    Private Shared ReadOnly Master As New Arm("M", Arm.EArm.MasterArm, Nothing)
    Private Shared ReadOnly Slave As New Arm("S", Arm.EArm.SlaveArm, Nothing)

    <Fact>
    Public Sub AddKeepsTheFirstVariableOfANameAndArm()
        Dim vars As New Variables()
        ' Emptying the collection first makes the counts asserted below depend only on what this
        ' test adds.
        vars.Clear()
        Dim first As New TypeDouble("V1", Master, 2.5)
        vars.Add(first)
        ' A second variable with the same name and arm is not stored; the first instance stays, as
        ' the assertions on the next lines show.
        vars.Add(New TypeDouble("V1", Master, 9))
        Dim onSlave As New TypeInteger("V1", Slave, 3)
        vars.Add(onSlave)
        Assert.Same(first, vars(Master, "V1"))
        Assert.Same(onSlave, vars(Slave, "V1"))
        ' The name-only indexer finds the master's "V1" here, and it returns Nothing for an absent
        ' name rather than throwing.
        Assert.Same(first, vars("V1"))
        Assert.Null(vars("V2"))
        Assert.True(vars.Exists(Master, "V1"))
        ' An arm built from the name "M" alone does not match Master, so the arm lookup compares
        ' more than the arm's name.
        Assert.False(vars.Exists(New Arm("M"), "V1"))
        Assert.True(vars.Exists("V1"))
        Assert.False(vars.Exists("V2"))
        ' Count is 2: the master and slave "V1"; the rejected duplicate was never added.
        Assert.Equal(2, vars.Cast(Of Variables.BaseVariable).Count())
        ' Unlike the name-only indexer, the arm-and-name indexer throws when nothing matches.
        Assert.Throws(Of KeyNotFoundException)(Function() vars(Master, "V2"))

        Dim replacement As New TypeDouble("V1", Master, 7)
        ' The setter ignores its key and replaces the entry matching the value's own arm and name;
        ' for "V2" no entry matches, so nothing is added.
        vars("ignored") = replacement
        vars("V2") = New TypeDouble("V2", Master, 1)
        Assert.Same(replacement, vars(Master, "V1"))
        Assert.False(vars.Exists("V2"))
    End Sub

    <Fact>
    Public Sub CurrentIsTheVariableStoredUnderTheAddedKey()
        Dim vars As New Variables()
        vars.Clear()
        Dim v As New TypeDouble("V1", Master, 2.5)
        vars.Add(v)
        ' Current follows the variable stored under the key just added, so the rejected duplicate
        ' leaves it on the first instance.
        Assert.Same(v, vars.Current)
        vars.Add(New TypeDouble("V1", Master, 9))
        Assert.Same(v, vars.Current)
        Dim replacement As New TypeDouble("V1", Master, 4)
        ' Assigning Current replaces the stored entry in place, so the count stays at 1.
        vars.Current = replacement
        Assert.Same(replacement, vars(Master, "V1"))
        Assert.Equal(1, vars.Cast(Of Variables.BaseVariable).Count())
    End Sub

    <Fact>
    Public Sub EachTypeWritesItsDeclaration()
        Assert.Equal("DECL/BOOL,", New TypeBoolean("b", Master).GetTypeDeclarationName)
        ' TypeChar also writes its length: "ABC" gives 3 and the default value gives 0.
        Assert.Equal("DECL/CHAR,3,", New TypeChar("c", Master, "ABC").GetTypeDeclarationName)
        Assert.Equal("DECL/CHAR,0,", New TypeChar("c", Master).GetTypeDeclarationName)
        Assert.Equal("DECL/DOUBLE,", New TypeDouble("d", Master).GetTypeDeclarationName)
        Assert.Equal("DECL/INTGR,", New TypeInteger("i", Master).GetTypeDeclarationName)
        Assert.Equal("DECL/LONG,", New TypeLong("l", Master).GetTypeDeclarationName)
        Assert.Equal("DECL/REAL,", New TypeReal("r", Master).GetTypeDeclarationName)
        Assert.Equal("DECL/VECTOR,", New TypeVector("v", Master).GetTypeDeclarationName)
        Dim array As New TypeArray("a", Master)
        ' An empty array has no declaration; once filled, it uses its first element's type, LONG,
        ' not the DOUBLE added second.
        Assert.Equal(String.Empty, array.GetTypeDeclarationName)
        array.AddVariable(New TypeLong("a1", Master))
        array.AddVariable(New TypeDouble("a2", Master))
        Assert.Equal("DECL/LONG,", array.GetTypeDeclarationName)
    End Sub

    <Fact>
    Public Sub ClonesCopyValuesAndArrayElements()
        Dim arm As New Arm("M", Arm.EArm.MasterArm, Nothing)
        Dim array As New TypeArray("a", arm)
        array.AddVariable(New TypeChar("c", arm, "X"))
        array.AddVariable(New TypeBoolean("b", arm, True))
        ' The array keeps reporting "M" after the arm object it was given is renamed.
        arm.Name = "renamed"
        Assert.Equal("M", array.Arm.Name)

        Dim copy As TypeArray = DirectCast(array.Clone(), TypeArray)
        Dim copiedChar As TypeChar = DirectCast(copy.FirstVariable, TypeChar)
        ' Changing the copied element leaves the original "X", so Clone copies the elements rather
        ' than sharing them.
        copiedChar.Value = "changed"
        Assert.Equal("X", DirectCast(array.FirstVariable, TypeChar).Value)
        Assert.Equal(2, copy.Count)
        Assert.True(DirectCast(copy.Cast(Of Variables.BaseVariable)().Last(), TypeBoolean).Value)
        Assert.Equal(12.5F, DirectCast(New TypeReal("r", arm, 12.5F).CloneVariable(), TypeReal).Value)
        ' A shift of 40 bits exceeds the Integer range, so this checks that the Long clone keeps
        ' the full value.
        Assert.Equal(1L << 40, DirectCast(New TypeLong("l", arm, 1L << 40).CloneVariable(), TypeLong).Value)
        Assert.Equal(-3, DirectCast(New TypeInteger("i", arm, -3).CloneVariable(), TypeInteger).Value)
        Assert.Equal(2.5, DirectCast(New TypeDouble("d", arm, 2.5).CloneVariable(), TypeDouble).Value)
        VectorTests.AssertVector(New Vector(1, 2, 3), DirectCast(New TypeVector("v", arm, New Vector(1, 2, 3)).CloneVariable(), TypeVector).Value)
    End Sub

End Class
