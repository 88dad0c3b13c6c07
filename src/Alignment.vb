' Keeps an ordered list of named coordinate alignments, each a BaseAlignment holding a cumulative
' Matrix and the DMIS statement that produced it. Every translate and rotate helper takes the
' matrix of the current entry, or a new Matrix when the list is empty. It makes the new transform
' the left operand of *, appends the result and makes it current, so each entry's matrix is the
' product of all steps added before it. The RotateAround… functions derive an angle in degrees
' from a direction vector and pass it to the matching axis helper. Points and vectors are
' localized through the current entry and globalized through a named entry found by prefix.
Imports System.Globalization

Public Class Alignment
    Implements ICloneable

    ''' <summary>
    ''' Entries stay in insertion order and none is removed singly; name lookups take the latest
    ''' match. ReadOnly only fixes the list reference, not its contents.
    ''' </summary>
    Private ReadOnly _alignmentlist As New List(Of BaseAlignment)
    ''' <summary>
    ''' Index of the active entry; every Add method sets it to the last index, and only the private
    ''' constructor sets it otherwise.
    ''' </summary>
    Private _current As Integer

    ''' <summary>
    ''' Leaves the list empty and _current at 0, so Current is Nothing and the Localized functions
    ''' return their input until the first Add.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Called only from Clone: each entry is copied through BaseAlignment.Clone, so adding or
    ''' replacing entries in the copy leaves the source list unchanged; the Clear call runs on a
    ''' list that was just created and is therefore empty.
    ''' </summary>
    Private Sub New(ByVal alignmentlist As List(Of BaseAlignment), ByVal current As Integer)
        _alignmentlist.Clear()
        For Each curAlign As BaseAlignment In alignmentlist
            _alignmentlist.Add(DirectCast(curAlign.Clone, BaseAlignment))
        Next
        _current = current
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Return New Alignment(_alignmentlist, _current)
    End Function

    ''' <summary>
    ''' The getter returns Nothing whenever _current is not a valid index, as on an empty list; the
    ''' setter replaces the entry in place and, in that same case, throws
    ''' ArgumentOutOfRangeException from List.Item.
    ''' </summary>
    Public Property Current() As BaseAlignment
        Get
            If _current < _alignmentlist.Count Then
                Return _alignmentlist.Item(_current)
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal value As BaseAlignment)
            _alignmentlist.Item(_current) = value
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return _alignmentlist.Count
        End Get
    End Property

    ''' <summary>
    ''' Stores the passed object itself, not a copy, and makes it current; unlike the Add…Value
    ''' helpers it does not combine its matrix with the previous entry, so that Matrix is used
    ''' exactly as given.
    ''' </summary>
    Public Sub Add(ByVal newAlignment As BaseAlignment)
        _alignmentlist.Add(newAlignment)
        _current = _alignmentlist.Count - 1
    End Sub

    ''' <summary>
    ''' Returns the last added entry whose Name equals name under the = operator, or Nothing; older
    ''' entries of the same name stay in the list but are shadowed.
    ''' </summary>
    Public Function GetAlignment(ByVal name As String) As BaseAlignment
        Return _alignmentlist.FindLast(Function(curAlign As BaseAlignment) curAlign.Name = name)
    End Function

    Public Sub AddTransValue(ByVal name As String, ByVal deltaX As Double, ByVal deltaY As Double, ByVal deltaZ As Double)
        Dim mx As Matrix

        ' With no entries the translation is composed onto a fresh Matrix, otherwise onto the
        ' current entry's matrix, which already contains all earlier steps.
        If _alignmentlist.Count = 0 Then
            mx = New Matrix
        Else
            mx = _alignmentlist(_current).Matrix
        End If
        mx = Matrix.GetTranslationMatrix(deltaX, deltaY, deltaZ) * mx

        Dim dmisCommand As String = "D(" & name & ") = TRANS / "
        ' The en-US culture keeps a dot as decimal separator whatever the thread culture; name A1
        ' with deltas 1, 2 and -0.5 gives D(A1) = TRANS / XORIG, 1.000, YORIG, 2.000, ZORIG,
        ' -0.500.
        dmisCommand = dmisCommand & "XORIG, " & deltaX.ToString("0.000", New Globalization.CultureInfo("en-US")) & ", "
        dmisCommand = dmisCommand & "YORIG, " & deltaY.ToString("0.000", New Globalization.CultureInfo("en-US")) & ", "
        dmisCommand = dmisCommand & "ZORIG, " & deltaZ.ToString("0.000", New Globalization.CultureInfo("en-US"))

        ' The new entry becomes current, so the next Add…Value call builds on it.
        _alignmentlist.Add(New BaseAlignment(name, mx, dmisCommand))
        _current = _alignmentlist.Count - 1
    End Sub

    ''' <summary>
    ''' Same result as the Double overload, taking the offsets from delta.X, delta.Y and delta.Z; a
    ''' missing delta is rejected with ArgumentException before anything is added.
    ''' </summary>
    Public Sub AddTransValue(ByVal name As String, ByVal delta As Vector)
        If delta Is Nothing Then
            Throw New ArgumentException("delta ist nothing")
        End If

        Dim mx As Matrix
        If _alignmentlist.Count = 0 Then
            mx = New Matrix
        Else
            mx = _alignmentlist(_current).Matrix
        End If
        mx = Matrix.GetTranslationMatrix(delta.X, delta.Y, delta.Z) * mx

        Dim dmisCommand As String = "D(" & name & ") = TRANS / "
        dmisCommand = dmisCommand & "XORIG, " & delta.X.ToString("0.000", New Globalization.CultureInfo("en-US")) & ", "
        dmisCommand = dmisCommand & "YORIG, " & delta.Y.ToString("0.000", New Globalization.CultureInfo("en-US")) & ", "
        dmisCommand = dmisCommand & "ZORIG, " & delta.Z.ToString("0.000", New Globalization.CultureInfo("en-US"))

        _alignmentlist.Add(New BaseAlignment(name, mx, dmisCommand))
        _current = _alignmentlist.Count - 1
    End Sub

    Public Sub AddRotateXValue(ByVal name As String, ByVal angle As Double)
        Dim mx As Matrix

        If _alignmentlist.Count = 0 Then
            mx = New Matrix
        Else
            mx = _alignmentlist(_current).Matrix
        End If
        ' The RotateAround… functions call this with degrees computed as atan × 180 / π, and the
        ' same number goes into the text, e.g. 30 gives D(name) = ROTATE / XAXIS, 30.000.
        mx = Matrix.GetRotationAroundXMatrix(angle) * mx

        Dim dmisCommand As String = "D(" & name & ") = ROTATE / XAXIS, " & angle.ToString("0.000", New Globalization.CultureInfo("en-US"))

        _alignmentlist.Add(New BaseAlignment(name, mx, dmisCommand))
        _current = _alignmentlist.Count - 1
    End Sub

    Public Sub AddRotateYValue(ByVal name As String, ByVal angle As Double)
        Dim mx As Matrix
        If _alignmentlist.Count = 0 Then
            mx = New Matrix
        Else
            mx = _alignmentlist(_current).Matrix
        End If
        ' Composed the same way as the X rotation, with YAXIS in the command text.
        mx = Matrix.GetRotationAroundYMatrix(angle) * mx

        Dim dmisCommand As String = "D(" & name & ") = ROTATE / YAXIS, " & angle.ToString("0.000", New Globalization.CultureInfo("en-US"))

        _alignmentlist.Add(New BaseAlignment(name, mx, dmisCommand))
        _current = _alignmentlist.Count - 1
    End Sub

    Public Sub AddRotateZValue(ByVal name As String, ByVal angle As Double)
        Dim mx As Matrix
        If _alignmentlist.Count = 0 Then
            mx = New Matrix
        Else
            mx = _alignmentlist(_current).Matrix
        End If
        ' Composed the same way as the X rotation, with ZAXIS in the command text.
        mx = Matrix.GetRotationAroundZMatrix(angle) * mx

        Dim dmisCommand As String = "D(" & name & ") = ROTATE / ZAXIS, " & angle.ToString("0.000", New Globalization.CultureInfo("en-US"))

        _alignmentlist.Add(New BaseAlignment(name, mx, dmisCommand))
        _current = _alignmentlist.Count - 1
    End Sub

    ' dreht um V auf X+, Rückgabewert ist Winkel
    Public Function RotateAroundYtoXPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        ' Works only in the I–K plane of dir. Each quadrant branch turns atan of a component ratio
        ' into degrees; the branches are separate Ifs, so later ones and the tolerance checks
        ' overwrite earlier results, and a case that matches none leaves winkel at 0.
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        ' Trace: dir (0, 0, 1) lands here with -atan(0)·180/π + 90 = 90, so a 90 degree Y rotation
        ' is added and -90 is returned.
        If (dir.I <= 0) And (dir.K > 0) Then
            winkel = (-Math.Atan(dir.I / dir.K) * 180 / Math.PI) + 90
        End If
        If (dir.I > 0) And (dir.K > 0) Then
            winkel = Math.Atan(dir.K / dir.I) * 180 / Math.PI
        End If
        If (dir.I > 0) And (dir.K <= 0) Then
            winkel = (-Math.Atan(-dir.K / dir.I) * 180 / Math.PI)
        End If
        If (dir.I <= 0) And (dir.K < 0) Then
            winkel = (-90) - (Math.Atan(-dir.I / -dir.K) * 180 / Math.PI)
        End If
        ' These checks run last and override the quadrant result near the axes; I < 0 with K ≈ 0
        ' becomes 180.
        If (Math.Abs(dir.I - 1) < 0.0000001) And (Math.Abs(dir.K) < 0.0000001) Then winkel = 0
        If (Math.Abs(dir.K) < 0.0000001) And (dir.I < 0) Then winkel = 180

        ' Angles of 0.01 degrees or less add no entry, so GetAlignment(name) finds nothing and
        ' _current keeps its value; either way the return value is the negative of the computed
        ' angle.
        If Math.Abs(winkel) > 0.01 Then
            AddRotateYValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um W auf X+, Rückgabewert ist Winkel
    Public Function RotateAroundZtoXPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double
        ' Uses the I–J plane and adds a Z rotation; dir (0, 1, 0) gives atan(0) - 90 = -90 here,
        ' so -90 is applied and 90 returned.
        If (dir.I <= 0) And (dir.J > 0) Then
            winkel = (Math.Atan(dir.I / dir.J) * 180 / Math.PI) - 90
        End If
        If (dir.I > 0) And (dir.J > 0) Then
            winkel = (-Math.Atan(dir.J / dir.I) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.J <= 0) Then
            winkel = Math.Atan(-dir.J / dir.I) * 180 / Math.PI
        End If
        If (dir.I <= 0) And (dir.J < 0) Then
            winkel = (Math.Atan(-dir.I / -dir.J) * 180 / Math.PI) + 90
        End If
        If (Math.Abs(dir.I) < 0.0000001) And (Math.Abs(dir.J) < 0.0000001) Then winkel = 0
        If (Math.Abs(dir.J) < 0.0000001) And (dir.I < 0) Then winkel = 180

        If Math.Abs(winkel) > 0.01 Then
            AddRotateZValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um U auf Y+, Rückgabewert ist Winkel
    Public Function RotateAroundXtoYPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        ' Uses the J–K plane and adds an X rotation; dir (0, 0, 1) gives -(0 + 90) = -90, so 90 is
        ' returned.
        If (dir.J <= 0) And (dir.K > 0) Then
            winkel = -((Math.Atan(-dir.J / dir.K) * 180 / Math.PI) + 90)
        End If
        If (dir.J > 0) And (dir.K > 0) Then
            winkel = -(90 - (Math.Atan(dir.J / dir.K) * 180 / Math.PI))
        End If
        If (dir.J > 0) And (dir.K < 0) Then
            winkel = 90 - (Math.Atan(dir.J / -dir.K) * 180 / Math.PI)
        End If
        If (dir.J <= 0) And (dir.K < 0) Then
            winkel = (Math.Atan(-dir.J / -dir.K) * 180 / Math.PI) + 90
        End If
        If (Math.Abs(dir.J) < 0.0000001) And (Math.Abs(dir.K) < 0.0000001) Then winkel = 0
        If (Math.Abs(dir.K) < 0.0000001) And (dir.J < 0) Then winkel = 180

        If Math.Abs(winkel) > 0.01 Then
            AddRotateXValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um W auf Y+, Rückgabewert ist Winkel
    Public Function RotateAroundZtoYPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.I <= 0) And (dir.J > 0) Then
            winkel = -(Math.Atan(-dir.I / dir.J) * 180 / Math.PI)
        End If
        ' The J >= 0 test lets J = 0 reach the division; on Doubles I/0 is +Infinity and atan
        ' gives π/2, so dir (1, 0, 0) yields 90 without a special case.
        If (dir.I > 0) And (dir.J >= 0) Then
            winkel = Math.Atan(dir.I / dir.J) * 180 / Math.PI
        End If
        If (dir.I > 0) And (dir.J < 0) Then
            winkel = 180 - (Math.Atan(dir.I / -dir.J) * 180 / Math.PI)
        End If
        If (dir.I <= 0) And (dir.J < 0) Then
            winkel = 180 + (Math.Atan(-dir.I / -dir.J) * 180 / Math.PI)
        End If
        If (Math.Abs(dir.I) < 0.0000001) And (Math.Abs(dir.J) < 0.0000001) Then winkel = 0
        ' Order matters: the I ≈ 0, J < 0 check forces 180 and the J ≈ 0, I < 0 check that follows
        ' forces -90.
        If (Math.Abs(dir.I) < 0.0000001) And (dir.J < 0) Then winkel = 180
        If (Math.Abs(dir.J) < 0.0000001) And (dir.I < 0) Then winkel = -90

        If Math.Abs(winkel) > 0.01 Then
            AddRotateZValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um U auf Z+, Rückgabewert ist Winkel
    Public Function RotateAroundXtoZPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        ' The comparisons here are strict, so a component of exactly 0 matches no quadrant and is
        ' settled by the axis checks below.
        If (dir.J < 0) And (dir.K > 0) Then
            winkel = -(Math.Atan(-dir.J / dir.K) * 180 / Math.PI)
        End If
        If (dir.J > 0) And (dir.K > 0) Then
            winkel = Math.Atan(dir.J / dir.K) * 180 / Math.PI
        End If
        If (dir.J > 0) And (dir.K < 0) Then
            winkel = 180 - (Math.Atan(dir.J / -dir.K) * 180 / Math.PI)
        End If
        If (dir.J < 0) And (dir.K < 0) Then
            winkel = 180 + (Math.Atan(-dir.J / -dir.K) * 180 / Math.PI)
        End If
        If (Math.Abs(dir.J) < 0.0000001) Then
            If dir.K < 0 Then
                winkel = 180
            Else
                winkel = 0
            End If
        End If
        ' This check runs after the J check and wins when both are near zero: (0, 0, 0) first gets
        ' 0, then 90; dir (0, 1, 0) also gives 90 and returns -90.
        If (Math.Abs(dir.K) < 0.0000001) Then
            If dir.J < 0 Then
                winkel = -90
            Else
                winkel = 90
            End If
        End If

        If Math.Abs(winkel) > 0.01 Then
            AddRotateXValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um V auf Z+, Rückgabewert ist Winkel
    Public Function RotateAroundYtoZPlusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.I < 0) And (dir.K > 0) Then
            winkel = Math.Atan(-dir.I / dir.K) * 180 / Math.PI
        End If
        If (dir.I > 0) And (dir.K > 0) Then
            winkel = -Math.Atan(dir.I / dir.K) * 180 / Math.PI
        End If
        If (dir.I > 0) And (dir.K < 0) Then
            winkel = -(180 - (Math.Atan(dir.I / -dir.K) * 180 / Math.PI))
        End If
        If (dir.I < 0) And (dir.K < 0) Then
            winkel = 180 - (Math.Atan(-dir.I / -dir.K) * 180 / Math.PI)
        End If
        ' Trace: dir (1, 0, 0) skips this block and the K check below sets -90, returning 90; for
        ' (0, 0, 0) the K check again has the last word and gives -90.
        If (Math.Abs(dir.I) < 0.0000001) Then
            If dir.K < 0 Then
                winkel = 180
            Else
                winkel = 0
            End If
        End If
        If (Math.Abs(dir.K) < 0.0000001) Then
            If dir.I < 0 Then
                winkel = 90
            Else
                winkel = -90
            End If
        End If

        If Math.Abs(winkel) > 0.01 Then
            AddRotateYValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um V auf X-, Rückgabewert ist Winkel
    Public Function RotateAroundYtoXMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        ' Aims dir at X- about Y; dir (1, 0, 0) first gets -180 in the third branch, then the
        ' check after the zero test replaces it with 180, returning -180.
        If (dir.I <= 0) And (dir.K > 0) Then
            winkel = (-180) - (Math.Atan(dir.I / dir.K) * 180 / Math.PI) + 90
        End If
        If (dir.I > 0) And (dir.K > 0) Then
            winkel = 180 + Math.Atan(dir.K / dir.I) * 180 / Math.PI
        End If
        If (dir.I > 0) And (dir.K <= 0) Then
            winkel = (-180) - (Math.Atan(-dir.K / dir.I) * 180 / Math.PI)
        End If
        If (dir.I <= 0) And (dir.K < 0) Then
            winkel = 90 - (Math.Atan(-dir.I / -dir.K) * 180 / Math.PI)
        End If
        If (Math.Abs(dir.I) < 0.0000001) And (Math.Abs(dir.K) < 0.0000001) Then winkel = 0
        If (Math.Abs(dir.K) < 0.0000001) And (dir.I > 0) Then winkel = 180

        If Math.Abs(winkel) > 0.01 Then
            AddRotateYValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um W auf X-, Rückgabewert ist Winkel
    Public Function RotateAroundZtoXMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        ' Trace: dir (0, 1, 0) gives 180 + atan(0) - 90 = 90 in this branch, so a 90 degree Z
        ' rotation is added and -90 returned.
        If (dir.I <= 0) And (dir.J > 0) Then
            winkel = 180 + (Math.Atan(dir.I / dir.J) * 180 / Math.PI) - 90
        End If
        If (dir.I > 0) And (dir.J > 0) Then
            winkel = (-180) - (Math.Atan(dir.J / dir.I) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.J <= 0) Then
            winkel = 180 + Math.Atan(-dir.J / dir.I) * 180 / Math.PI
        End If
        If (dir.I <= 0) And (dir.J < 0) Then
            winkel = (Math.Atan(-dir.I / -dir.J) * 180 / Math.PI) - 90
        End If
        If (Math.Abs(dir.I) < 0.0000001) And (Math.Abs(dir.J) < 0.0000001) Then winkel = 0
        If (Math.Abs(dir.J) < 0.0000001) And (dir.I > 0) Then winkel = 180

        If Math.Abs(winkel) > 0.01 Then
            AddRotateZValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um U auf Y-, Rückgabewert ist Winkel
    Public Function RotateAroundXtoYMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.J <= 0) And (dir.K > 0) Then
            winkel = 180 - ((Math.Atan(-dir.J / dir.K) * 180 / Math.PI) + 90)
        End If
        If (dir.J > 0) And (dir.K > 0) Then
            winkel = 90 + (Math.Atan(dir.J / dir.K) * 180 / Math.PI)
        End If
        If (dir.J > 0) And (dir.K < 0) Then
            ' With J > 0 and K < 0 this branch yields between 180 and 270 degrees, while the other
            ' branches stay between -90 and 180.
            winkel = 270 - ((Math.Atan(dir.J / -dir.K) * 180 / Math.PI))
        End If
        If (dir.J <= 0) And (dir.K < 0) Then
            winkel = -(90 - (Math.Atan(-dir.J / -dir.K) * 180 / Math.PI))
        End If
        ' The J > 0 check runs before the zero-vector check, so (0, 0, 0) still ends at 0.
        If (dir.J > 0) And (Math.Abs(dir.K) < 0.0000001) Then winkel = 180
        If (Math.Abs(dir.J) < 0.0000001) And (Math.Abs(dir.K) < 0.0000001) Then winkel = 0

        If Math.Abs(winkel) > 0.01 Then
            AddRotateXValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um W auf Y-, Rückgabewert ist Winkel
    Public Function RotateAroundZtoYMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.I <= 0) And (dir.J > 0) Then
            winkel = (-180) - (Math.Atan(-dir.I / dir.J) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.J >= 0) Then
            winkel = 180 + (Math.Atan(dir.I / dir.J) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.J < 0) Then
            winkel = (-Math.Atan(dir.I / -dir.J) * 180 / Math.PI)
        End If
        If (dir.I <= 0) And (dir.J < 0) Then
            winkel = (Math.Atan(-dir.I / -dir.J) * 180 / Math.PI)
        End If
        If (Math.Abs(dir.I) < 0.0000001) And (Math.Abs(dir.J) < 0.0000001) Then winkel = 0
        ' Trace: dir (0, 1, 0) first gets -180 from the first branch, then this check sets 180, so
        ' -180 is returned.
        If (Math.Abs(dir.I) < 0.0000001) And (dir.J > 0) Then winkel = 180
        If (Math.Abs(dir.J) < 0.0000001) And (dir.I < 0) Then winkel = 90

        If Math.Abs(winkel) > 0.01 Then
            AddRotateZValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um U auf Z-, Rückgabewert ist Winkel
    Public Function RotateAroundXtoZMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.J < 0) And (dir.K > 0) Then
            winkel = (-180) - (Math.Atan(-dir.J / dir.K) * 180 / Math.PI)
        End If
        If (dir.J > 0) And (dir.K > 0) Then
            winkel = 180 + (Math.Atan(dir.J / dir.K) * 180 / Math.PI)
        End If
        If (dir.J > 0) And (dir.K < 0) Then
            winkel = (-Math.Atan(dir.J / -dir.K) * 180 / Math.PI)
        End If
        If (dir.J < 0) And (dir.K < 0) Then
            winkel = (Math.Atan(-dir.J / -dir.K) * 180 / Math.PI)
        End If
        ' dir (0, 0, 1) ends here at 180 and returns -180; for (0, 0, 0) the K check below then
        ' sets -90.
        If (Math.Abs(dir.J) < 0.0000001) Then
            If (dir.K > 0) Then
                winkel = 180
            Else
                winkel = 0
            End If
        End If
        If (Math.Abs(dir.K) < 0.0000001) Then
            If (dir.J < 0) Then
                winkel = 90
            Else
                winkel = -90
            End If
        End If
        If Math.Abs(winkel) > 0.01 Then
            AddRotateXValue(name, winkel)
        End If
        Return -winkel
    End Function

    ' dreht um V auf Z-, Rückgabewert ist Winkel
    Public Function RotateAroundYtoZMinusDir(ByVal name As String, ByVal dir As Vector) As Double
        If dir Is Nothing Then
            Throw New ArgumentException("Dir ist nothing")
        End If
        Dim winkel As Double

        If (dir.I < 0) And (dir.K > 0) Then
            winkel = 180 + (Math.Atan(-dir.I / dir.K) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.K > 0) Then
            winkel = 180 - (Math.Atan(dir.I / dir.K) * 180 / Math.PI)
        End If
        If (dir.I > 0) And (dir.K < 0) Then
            winkel = Math.Atan(dir.I / -dir.K) * 180 / Math.PI
        End If
        If (dir.I < 0) And (dir.K < 0) Then
            winkel = -Math.Atan(-dir.I / -dir.K) * 180 / Math.PI
        End If
        If (Math.Abs(dir.I) < 0.0000001) Then
            If (dir.K > 0) Then
                winkel = 180
            Else
                winkel = 0
            End If
        End If
        If (Math.Abs(dir.K) < 0.0000001) Then
            If (dir.I < 0) Then
                winkel = -90
            Else
                winkel = 90
            End If
        End If

        If Math.Abs(winkel) > 0.01 Then
            AddRotateYValue(name, winkel)
        End If
        Return -winkel
    End Function

    ''' <summary>
    ''' Uses the same = comparison as GetAlignment but stops at the first match; it searches all
    ''' entries, not only the current one.
    ''' </summary>
    Public Function Exists(ByVal name As String) As Boolean
        Dim result As Boolean = False
        For Each curAlign As BaseAlignment In _alignmentlist
            If curAlign.Name = name Then
                result = True
                Exit For
            End If
        Next
        Return result
    End Function

    Public Function GetLocalizedPoint(ByVal point As Vector) As Vector
        ' An empty list returns the same point object untouched; otherwise the current entry's
        ' matrix, holding every composed step, maps it.
        If _alignmentlist.Count = 0 Then Return point
        Return Current.Matrix.TransformPoint(point)
    End Function

    Public Function GetLocalizedVector(ByVal vector As Vector) As Vector
        ' Same rule as GetLocalizedPoint, using TransformVector for directions.
        If _alignmentlist.Count = 0 Then Return vector
        Return Current.Matrix.TransformVector(vector)
    End Function

    Public Function GetGlobalizedPoint(ByVal point As Vector, ByVal alignmentname As String) As Vector
        ' Picks the latest entry whose Name starts with alignmentname, ignoring case (ordinal),
        ' e.g. aln matches both ALN1 and aln2 and the later one is used. The Exists check
        ' guarantees FindLast returns an entry; without a match the point comes back unchanged.
        ' _current plays no part here.
        If _alignmentlist.Exists(Function(ByVal a As BaseAlignment) a.Name.StartsWith(alignmentname, StringComparison.OrdinalIgnoreCase)) Then
            Dim align As BaseAlignment = _alignmentlist.FindLast(Function(ByVal a As BaseAlignment) a.Name.StartsWith(alignmentname, StringComparison.OrdinalIgnoreCase))
            Return align.Matrix.ReTransformPoint(point)
        Else
            Return point
        End If
    End Function

    Public Function GetGlobalizedVector(ByVal vector As Vector, ByVal alignmentname As String) As Vector
        ' Same entry choice as GetGlobalizedPoint, mapped with ReTransformVector.
        If _alignmentlist.Exists(Function(ByVal a As BaseAlignment) a.Name.StartsWith(alignmentname, StringComparison.OrdinalIgnoreCase)) Then
            Dim align As BaseAlignment = _alignmentlist.FindLast(Function(ByVal a As BaseAlignment) a.Name.StartsWith(alignmentname, StringComparison.OrdinalIgnoreCase))
            Return align.Matrix.ReTransformVector(vector)
        Else
            Return vector
        End If
    End Function

    Public Sub Clear()
        ' _current keeps its value, so Current returns Nothing and the Localized functions pass
        ' input through until the next Add sets it again.
        _alignmentlist.Clear()
    End Sub
End Class
