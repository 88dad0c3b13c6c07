''' <summary>
''' Exchanges two ByRef values of any type; GaussJordan uses it for row and column swaps.
''' </summary>
Module Utilities
    Public Sub Swap(Of T)(ByRef first As T, ByRef second As T)
        Dim temp As T = first
        first = second
        second = temp
    End Sub
End Module
