' Holds a named vector variable tied to an Arm, and gives the base class its declaration keyword
' and a copy of itself.
Imports BasisLib.Constants
Imports BasisLib.Variable.Variables

Namespace Variable
<System.Diagnostics.DebuggerDisplay("Name:{Name},Type:VECTOR,Arm:{Arm.tostring},Wert:{Value}")>
Public Class TypeVector
    Inherits Variables.BaseVariable

    ''' <summary>
    ''' Value keeps the default of Vector until it is assigned.
    ''' </summary>
    Sub New(name As String, arm As Arm)
        MyBase.New(name, arm)
    End Sub

    Sub New(name As String, arm As Arm, value As Vector)
        MyBase.New(name, arm)
        _value = value
    End Sub

    <System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)>
    Public Property Value As Vector

    Public Overrides ReadOnly Property GetTypeDeclarationName As String
        Get
            ' The trailing comma is part of the returned text.
            Return "DECL/VECTOR,"
        End Get
    End Property

    Public Overrides Function CloneVariable() As Variables.BaseVariable
        ' Uses the three-argument constructor so that name, arm and value all carry over to the
        ' copy.
        Return New TypeVector(Name, Arm, _value)
    End Function
End Class
End Namespace
