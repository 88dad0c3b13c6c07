''' <summary>
''' Holds one named alignment step: its Matrix and the DMIS text describing it. The constructor and
''' Clone use the auto-properties' backing fields directly, and Clone passes the result of
''' Matrix.Clone rather than the original reference.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
<System.Diagnostics.DebuggerDisplay("{DmisCommand}")>
Public Class BaseAlignment
    Implements ICloneable

    Public Sub New(ByVal name As String, ByVal matrix As Matrix, ByVal dmisCommand As String)
        _name = name
        _matrix = matrix
        _dmisCommand = dmisCommand
    End Sub

    Public Property Name() As String
    Public Property Matrix() As Matrix
    Public Property DmisCommand() As String

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New BaseAlignment(_name, DirectCast(_matrix.Clone, Matrix), _dmisCommand)
    End Function
End Class
