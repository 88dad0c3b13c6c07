' Builds a short DMIS program for one arm: an alignment, a plane and a circle with a
' diameter tolerance, then prints the program lines and one point before and after localizing.
Module Example

    Sub Main()
        Dim arm As New Arm("CMM1", Arm.EArm.MasterArm, New Head("PH10", Head.EHeadType.Indexable, "ZMINUS", "XPLUS"))
        Dim normal As Vector = New Vector(0, -1, 1).Normalize()

        Dim alignment As New Alignment()
        alignment.AddTransValue("A1", -10, -20, -5)
        alignment.RotateAroundXtoZPlusDir("A2", alignment.GetLocalizedVector(normal))

        Dim features As New Features()
        features.Add(New Feature.Plane("PLN1", "A2", arm, EDefinedMeasured.Defined, New Vector(10, 20, 5), normal))
        Dim circle As New Feature.Circle("CIR1", "A2", arm, EDefinedMeasured.Defined, BasisLib.Constants.EInOut.Inner, New Vector(10, 30, 15), normal, 12.5)
        features.Add(circle)

        Dim tolerances As New Tolerance.Tolerances()
        Dim diameter As New Tolerance.Diameter("DIA1", arm, -0.05, 0.05)
        diameter.AddFeatureReference(circle.Name)
        tolerances.Add(diameter)
        circle.AddTolerance(diameter)

        Dim program As New BasisLib.Program()
        program.Add(arm, features("PLN1").GetDmisDefine() & features("CIR1").GetDmisDefine())
        program.Add(arm, alignment.GetAlignment("A1").DmisCommand & Environment.NewLine)
        program.Add(arm, alignment.GetAlignment("A2").DmisCommand & Environment.NewLine)

        For Each line As Command In program
            Console.Write(line.Arm.ToString() & ": " & line.Dmis)
        Next
        Console.WriteLine("Circle center before localizing: " & circle.Coordinate.ToString())
        Console.WriteLine("Circle center after localizing:  " & alignment.GetLocalizedPoint(circle.Coordinate).ToString())
    End Sub

End Module
