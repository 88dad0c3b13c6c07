' Array variable holding an ordered list of other variables. It reports its declaration from its
' first element and clones element by element.
Namespace Variable
    Public Class TypeArray
        Inherits Variables.BaseVariable
        Implements System.Collections.IEnumerable

        ''' <summary>
        ''' Any BaseVariable can be added, and elements keep their insertion order.
        ''' </summary>
        Private ReadOnly _variableList As New List(Of Variables.BaseVariable)
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(name As String, arm As Arm)
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Löscht alle Inhalte
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub ClearVariables()
            ' Only the elements are removed, while the array's name and arm stay.
            Call _variableList.Clear()
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Fügt eine neue Variable hinzu
        ''' </summary>
        ''' <param name="var">Variable, die hinzugefügt wird</param>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub AddVariable(ByVal var As Variables.BaseVariable)
            ' Nothing and duplicates are accepted as they are.
            Call _variableList.Add(var)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt die erste Variable der Liste zurück
        ''' </summary>
        ''' <returns>Die Erste Variable oder Nothing, wenn kein Element in der Liste ist</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public ReadOnly Property FirstVariable As Variables.BaseVariable
            Get
                If _variableList.Count > 0 Then
                    ' Returns the stored element itself, not a copy.
                    Return _variableList(0)
                End If
                Return Nothing
            End Get
        End Property
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt die anzahl der Elemente der Liste zurück
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public ReadOnly Property Count() As Integer
            Get
                Return _variableList.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Enumerates the elements directly, so changing the list during enumeration
            ' invalidates it.
            GetEnumerator = _variableList.GetEnumerator
        End Function

        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                ' The declaration is taken entirely from the first element, e.g. a first
                ' TypeDouble gives "DECL/DOUBLE,". Later elements are not consulted, and an empty
                ' array gives an empty string.
                If Count > 0 Then
                    Return FirstVariable.GetTypeDeclarationName
                End If
                Return String.Empty
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            ' The new array gets the same Name and Arm, and its base constructor clones the Arm
            ' again. IsAssigned is not copied, so the clone starts with False.
            Dim oArray = New TypeArray(Name, Arm)
            ' Each element is cloned through its own CloneVariable, nested arrays included, so the
            ' copy shares no element objects with the original.
            For Each variable As Variables.BaseVariable In _variableList
                oArray.AddVariable(variable.CloneVariable())
            Next
            Return oArray
        End Function
    End Class
End Namespace
