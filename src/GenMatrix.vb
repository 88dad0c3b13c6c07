' Holds a dense matrix of doubles whose constructor arguments are the highest row and column
' index, so GenMatrix(3, 3) stores 4 by 4 values and every loop runs from 0 to the bound
' inclusive. New instances have ones on the main diagonal. Shared Add, Subtract and Multiply check
' sizes and build new matrices, and the operators forward to them. GaussJordan turns a square
' matrix into its inverse in place, using Swap for row and column exchanges.
Imports System.Runtime.InteropServices

<ComVisible(False)>
Public Class GenMatrix
    Private ReadOnly _matrix As Double(,)

    Private ReadOnly _rows As Integer
    Private ReadOnly _columns As Integer

    ''' <summary>
    ''' Arguments are upper bounds, not counts, and NumRows and NumColumns return them unchanged:
    ''' rows 2 and columns 3 give a 3 by 4 array with ones at (0,0), (1,1) and (2,2).
    ''' </summary>
    Public Sub New(rows As Integer, columns As Integer)
        _rows = rows
        _columns = columns

        ReDim _matrix(_rows, _columns)
        For i As Integer = 0 To _rows
            For j As Integer = 0 To _columns
                _matrix(i, j) = 0.0
            Next
        Next
        For i As Integer = 0 To Math.Min(_rows, _columns)
            _matrix(i, i) = 1.0
        Next
    End Sub

    Default Public Property Index(row As Integer, column As Integer) As Double
        Get
            Return _matrix(row, column)
        End Get
        Set(value As Double)
            _matrix(row, column) = value
        End Set
    End Property

    Public ReadOnly Property NumRows As Integer
        Get
            Return _rows
        End Get
    End Property

    Public ReadOnly Property NumColumns As Integer
        Get
            Return _columns
        End Get
    End Property

    Public Shared Operator +(first As GenMatrix, second As GenMatrix) As GenMatrix
        Return Add(first, second)
    End Operator

    Public Shared Function Add(first As GenMatrix, second As GenMatrix) As GenMatrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("First oder Second ist nothing")
        End If

        If first.NumRows <> second.NumRows Or first.NumColumns <> second.NumColumns Then
            Throw New ArgumentException("Spalten und Zeilenanzahl der Matrizen für Addition müssen identisch sein")
        End If

        Dim matrix As GenMatrix = New GenMatrix(first.NumRows, first.NumColumns)

        For i As Integer = 0 To first.NumRows
            For j As Integer = 0 To first.NumColumns
                matrix(i, j) = first(i, j) + second(i, j)
            Next
        Next

        Return matrix
    End Function

    Public Shared Operator -(first As GenMatrix, second As GenMatrix) As GenMatrix
        Return Subtract(first, second)
    End Operator

    Public Shared Function Subtract(first As GenMatrix, second As GenMatrix) As GenMatrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("First oder Second ist nothing")
        End If

        If first.NumRows <> second.NumRows Or first.NumColumns <> second.NumColumns Then
            Throw New ArgumentException("Spalten und Zeilenanzahl der Matrizen für Addition müssen identisch sein")
        End If

        Dim matrix As GenMatrix = New GenMatrix(first.NumRows, first.NumColumns)

        For i As Integer = 0 To first.NumRows
            For j As Integer = 0 To first.NumColumns
                matrix(i, j) = first(i, j) - second(i, j)
            Next
        Next

        Return matrix
    End Function

    ''' <summary>
    ''' Sizes are compared first, then elements with an absolute tolerance of 0.0000001, so 1.0 and
    ''' 1.00000005 count as equal. Exit For leaves only the inner loop, but retval stays False, so
    ''' the result holds. Both operands must not be Nothing.
    ''' </summary>
    Public Shared Operator =(first As GenMatrix, second As GenMatrix) As Boolean
        If first.NumRows <> second.NumRows Then
            Return False
        End If

        If first.NumColumns <> second.NumColumns Then
            Return False
        End If

        Dim retval As Boolean = True
        For i As Integer = 0 To first.NumRows
            For j As Integer = 0 To first.NumColumns
                If Math.Abs(first(i, j) - second(i, j)) > 0.0000001 Then
                    retval = False
                    Exit For
                End If
            Next
        Next

        Return retval
    End Operator

    Public Shared Operator <>(first As GenMatrix, second As GenMatrix) As Boolean
        Return Not (first = second)
    End Operator

    Public Overrides Function Equals(obj As Object) As Boolean
        If Not (TypeOf obj Is GenMatrix) Then
            Return False
        End If
        Return Me = DirectCast(obj, GenMatrix)
    End Function

    Public Shared Operator *(skalar As Double, matrix As GenMatrix) As GenMatrix
        Return Multiply(skalar, matrix)
    End Operator

    Public Shared Function Multiply(skalar As Double, matrix As GenMatrix) As GenMatrix
        If matrix Is Nothing Then
            Throw New ArgumentException("Matrix ist nothing")
        End If

        Dim result As GenMatrix = New GenMatrix(matrix.NumRows, matrix.NumColumns)
        For i As Integer = 0 To matrix.NumRows
            For j As Integer = 0 To matrix.NumColumns
                result(i, j) = matrix(i, j) * skalar
            Next
        Next

        Return result
    End Function

    Public Shared Operator *(matrix As GenMatrix, skalar As Double) As GenMatrix
        Return Multiply(matrix, skalar)
    End Operator

    Public Shared Function Multiply(matrix As GenMatrix, skalar As Double) As GenMatrix
        Return Multiply(skalar, matrix)
    End Function

    Public Shared Operator *(first As GenMatrix, second As GenMatrix) As GenMatrix
        Return Multiply(first, second)
    End Operator

    Public Shared Function Multiply(first As GenMatrix, second As GenMatrix) As GenMatrix
        If first Is Nothing OrElse second Is Nothing Then
            Throw New ArgumentException("First oder Second ist nothing")
        End If

        ' The highest column index of first must equal the highest row index of second, and k
        ' walks that shared range.
        If first.NumColumns <> second.NumRows Then
            Throw New ArgumentException("Spalten der ersten Matrix muss gleich sin der Zeilenanzahl der zweiten Matrix")
        End If

        Dim result As GenMatrix = New GenMatrix(first.NumRows, second.NumColumns)
        For i As Integer = 0 To first.NumRows
            For j As Integer = 0 To second.NumColumns
                Dim sum As Double = 0.0
                For k As Integer = 0 To first.NumColumns
                    sum += first(i, k) * second(k, j)
                Next
                result(i, j) = sum
            Next
        Next

        Return result
    End Function

    ''' <summary>
    ''' Inverts a square matrix in place by Gauss-Jordan elimination with full pivoting, so no
    ''' separate identity matrix is needed and the input is overwritten. Nothing, a non-square shape
    ''' or a singular matrix throws ArgumentException, possibly after some cells have changed. For a
    ''' 1 by 1 matrix holding 2 the pivot is 2, pivinv is 0.5, and the cell is set to 1 and scaled
    ''' to 0.5.
    ''' </summary>
    Public Shared Sub GaussJordan(matrix As GenMatrix)
        If matrix Is Nothing OrElse matrix.NumRows <> matrix.NumColumns Then
            Throw New ArgumentException("nur quadratische Matrizen")
        End If

        ' indxR and indxC record, per step, the row and column where the pivot was found, so the
        ' column exchanges can be undone at the end.
        Dim indxC(matrix.NumColumns) As Integer
        Dim indxR(matrix.NumRows) As Integer
        ' ipiv counts how often each column has served as pivot column: 0 means still free.
        Dim ipiv(matrix.NumRows) As Integer

        For j As Integer = 0 To matrix.NumColumns
            ipiv(j) = 0
        Next j

        For i As Integer = 0 To matrix.NumRows
            Dim irow As Integer = -1
            Dim icol As Integer = -1
            ' Starting big at zero and comparing with >= lets an all-zero candidate be picked, so
            ' irow and icol get set even then; the threshold check below catches the zero pivot.
            Dim big As Double = 0.0

            For j As Integer = 0 To matrix.NumColumns
                If ipiv(j) = 1 Then Continue For

                For k As Integer = 0 To matrix.NumRows
                    If ipiv(k) = 0 Then
                        If Math.Abs(matrix(j, k)) >= big Then
                            big = Math.Abs(matrix(j, k))
                            irow = j
                            icol = k
                        End If
                    ElseIf ipiv(k) > 1 Then
                        Throw New ArgumentException("gaussj: Singular Matrix -1")
                    End If
                Next k
            Next j

            ipiv(icol) += 1
            ' The pivot row moves onto row icol so the pivot lands on the diagonal; Swap takes
            ' indexer elements ByRef, and VB writes the exchanged values back through the property
            ' setter.
            If irow <> icol Then
                For l As Integer = 0 To matrix.NumRows
                    Swap(matrix(irow, l), matrix(icol, l))
                Next l
            End If
            indxR(i) = irow
            indxC(i) = icol

            ' Pivots below 1e-8 in magnitude are rejected as singular, for example a diagonal
            ' matrix with a zero entry.
            If Math.Abs(matrix(icol, icol)) < 1.0E-08 Then
                Throw New ArgumentException("gaussj: singualr Matrix -2")
            End If

            Dim pivinv As Double = 1.0 / matrix(icol, icol)
            ' Setting the pivot cell to 1 before scaling leaves pivinv there, the inverse's entry,
            ' which is how the inverse is built in the same storage.
            matrix(icol, icol) = 1.0
            For l As Integer = 0 To matrix.NumColumns
                matrix(icol, l) *= pivinv
            Next l

            For ll As Integer = 0 To matrix.NumRows
                If ll <> icol Then
                    Dim dum As Double = matrix(ll, icol)
                    ' Zeroing the pivot-column cell before subtracting leaves minus dum times
                    ' pivinv there, storing the inverse's column in place of the eliminated one.
                    matrix(ll, icol) = 0.0
                    For l As Integer = 0 To matrix.NumColumns
                        matrix(ll, l) -= matrix(icol, l) * dum
                    Next l
                End If
            Next ll
        Next i

        ' Row exchanges during elimination act as column exchanges of the inverse; undoing them in
        ' reverse step order restores the correct column order.
        For l As Integer = matrix.NumRows To 0 Step -1
            If indxR(l) <> indxC(l) Then
                For k As Integer = 0 To matrix.NumColumns
                    Swap(matrix(k, indxR(l)), matrix(k, indxC(l)))
                Next k
            End If
        Next l
    End Sub
End Class
