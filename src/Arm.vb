' Describes one measuring arm by a name, an EArm kind and an optional Head, and provides
' comparison, display text and copying. Only the kind drives behaviour: the Is* queries, the =
' operator and Equals all branch on _arm. The name only appears in ToString output, and the head
' is carried along and copied by Clone.
Imports System.Runtime.InteropServices

<DebuggerDisplay("{Arm}")>
<ComVisible(False)>
Public Class Arm
    Implements ICloneable

    ''' <summary>
    ''' A name-only arm defaults to SingleCmm and has no Head.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me._name = name
        Me._arm = EArm.SingleCmm
    End Sub

    Public Sub New(ByVal name As String, ByVal arm As EArm, ByVal head As Head)
        Me._name = name
        Me._arm = arm
        Me._head = head
    End Sub

    Public Enum EArm As Integer
        SingleCmm = 0
        MasterArm = 1
        SlaveArm = 2
        BothArms = 3
    End Enum

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Public Property m As EArm
        Get
            Return _arm
        End Get
        Set(value As EArm)
            _arm = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property Head As Head
        Get
            Return _head
        End Get
        Set(value As Head)
            _head = value
        End Set
    End Property

    ''' <summary>
    ''' SingleCmm and BothArms both count as common, so this is true for exactly those two kinds and
    ''' never at the same time as IsMaster or IsSlave.
    ''' </summary>
    Public Function IsCommonSection() As Boolean
        Return _arm = EArm.BothArms OrElse _arm = EArm.SingleCmm
    End Function

    Public Function IsMaster() As Boolean
        Return _arm = EArm.MasterArm
    End Function

    Public Function IsSlave() As Boolean
        Return _arm = EArm.SlaveArm
    End Function

    ''' <summary>
    ''' Compares kind only. Two arms with different names or heads are equal when both are, say,
    ''' MasterArm. Two Nothing operands are equal, and a single Nothing operand is not.
    ''' </summary>
    Public Shared Operator =(ByVal firstArm As Arm, ByVal secondArm As Arm) As Boolean
        If firstArm Is Nothing AndAlso secondArm Is Nothing Then
            Return True
        ElseIf firstArm Is Nothing OrElse secondArm Is Nothing Then
            Return False

        Else
            Return firstArm.m = secondArm.m
        End If

    End Operator

    Public Shared Operator <>(ByVal firstArm As Arm, ByVal secondArm As Arm) As Boolean
        Return Not firstArm = secondArm
    End Operator

    ''' <summary>
    ''' SingleCmm falls to Case Else and yields the bare name, so "A" stays "A", while BothArms
    ''' named "A" gives "A common section".
    ''' </summary>
    Public Overloads Function ToString() As String
        Select Case _arm
            Case EArm.BothArms
                Return _name & " common section"
            Case EArm.MasterArm
                Return _name & " Master Arm"
            Case EArm.SlaveArm
                Return _name & " Slave Arm"
            Case Else
                Return _name
        End Select
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Head?.Clone keeps a missing head as Nothing instead of failing.
        Return New Arm(Me.Name, Me.m, Me.Head?.Clone)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj IsNot Arm Then Return False
        Return Me = DirectCast(obj, Arm)
    End Function

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _name As String
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _arm As EArm
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _head As Head
End Class
