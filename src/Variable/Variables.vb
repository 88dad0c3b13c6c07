' Keeps global variables in one dictionary keyed by "Name:Arm" and defines the abstract variable
' base plus one concrete class per value type. The dictionary is Shared, so every Variables
' instance sees and changes the same variables, while the current key is kept per instance. Add
' inserts only new keys and marks the key as current. Lookups go by exact name and arm, or by name
' alone returning the first match. Each concrete type reports the declaration text for its type
' and clones itself with name, arm and value.
Namespace Variable
    ''' <summary>
    ''' Verwaltet alle globalen Variablen, also alle TEMP-Variablen
    ''' </summary>
    Public Class Variables
        Implements IEnumerable
        ''' <summary>
        ''' Every variable keeps its own Arm instance. The constructor clones the given arm and the
        ''' Arm setter builds a new one, so later changes to the caller's Arm object do not reach
        ''' the stored variable.
        ''' </summary>
        Public MustInherit Class BaseVariable
            Implements ICloneable
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Name der Variable
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Public Property Name() As String
                Get
                    Return _name
                End Get
                Set(ByVal value As String)
                    _name = value
                End Set
            End Property
            ''' <summary>
            ''' Backing fields and properties are hidden from debugger windows, and the
            ''' DebuggerDisplay text on each concrete type shows name, arm and value instead.
            ''' </summary>
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Private _name As String

            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Arm der Variable
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Public Property Arm() As Arm
                Get
                    ' Returns the stored instance, so changes made through the returned Arm do
                    ' affect this variable.
                    Return _arm
                End Get
                Set(ByVal value As Arm)
                    ' Stores a new Arm built from the given one's Name, m and Head rather than the
                    ' caller's instance. Nothing throws NullReferenceException here.
                    _arm = New Arm(value.Name, value.m, value.Head)
                End Set
            End Property
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Private _arm As Arm

            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Public Property IsAssigned() As Boolean
                Get
                    Return _isAssigned
                End Get
                Set(ByVal value As Boolean)
                    ' No CloneVariable implementation carries this flag over, so every clone
                    ' starts with False.
                    _isAssigned = value
                End Set
            End Property
            <DebuggerBrowsable(DebuggerBrowsableState.Never)>
            Private _isAssigned As Boolean


            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Konstruktor, setzt Name und Arm der Variable
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public Sub New(ByVal name As String, ByVal arm As Arm)
                _name = name
                ' Cloning detaches the variable from the passed Arm. A Nothing arm throws
                ' NullReferenceException at this call.
                _arm = CType(arm.Clone(), Arm)
            End Sub
            ' ------------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Gibt den Inhalt als Typdeklaration zurück
            ''' </summary>
            ''' <returns>Typdeklaration</returns>
            ''' ------------------------------------------------------------------------------------------------------
            Public MustOverride ReadOnly Property GetTypeDeclarationName() As String
            ''' <summary>
            ''' Each concrete type builds a fresh instance with the same name, arm and value. Clone
            ''' forwards here so ICloneable callers get the same copy.
            ''' </summary>
            Public MustOverride Function CloneVariable() As BaseVariable
            Public Function Clone() As Object Implements ICloneable.Clone
                Return CloneVariable()
            End Function
        End Class

        ''' <summary>
        ''' Shared across all instances, so Clear or Add on any Variables object affects every other
        ''' one.
        ''' </summary>
        Private Shared ReadOnly VariableList As New Dictionary(Of String, BaseVariable)

#Region " Construction/Destruction "

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New()
        End Sub

#End Region ' Construction/Destruction

#Region " Properties "
        ''' <summary>
        ''' Per instance, unlike the shared dictionary, so two Variables objects can point at
        ''' different current variables in the same store.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _current As String


        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' gibt die aktuelle Variable zurück
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Property Current() As BaseVariable
            Get
                ' Needs a prior Add on this instance. Otherwise the key is Nothing and the
                ' dictionary throws ArgumentNullException, and after Clear it throws
                ' KeyNotFoundException.
                Return VariableList.Item(_current)
            End Get
            Set(value As BaseVariable)
                ' Adds or replaces under the current key regardless of the assigned variable's own
                ' Name and Arm.
                VariableList.Item(_current) = value
            End Set
        End Property


#End Region ' Properties

#Region " Methods "

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Fügt eine neue Variable hinzu
        ''' </summary>
        ''' <param name="variable">Variable, die hinzugefügt wird</param>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub Add(variable As BaseVariable)
            ' An existing key keeps its old variable, and unlike Tolerances.Add nothing is
            ' replaced. Changing a stored variable has to go through Index or Current.
            If Not VariableList.ContainsKey(variable.Name & ":" & variable.Arm.ToString()) Then
                Call VariableList.Add(variable.Name & ":" & variable.Arm.ToString(), variable)
            End If
            ' The key becomes current even when the variable was dropped.
            _current = variable.Name & ":" & variable.Arm.ToString()
        End Sub

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Prüft ob die Variable "name" bereits existiert.
        ''' </summary>
        ''' <returns>True wenn die Variable vorhanden ist, sonst false.</returns>
        ''' <remarks>gef. in TypeAssignment und Calculate</remarks>
        ''' ------------------------------------------------------------------------------------------------------
        Public Function Exists(currentarm As Arm, name As String) As Boolean
            ' Exact key, so both name and arm must match what Add used.
            Return VariableList.ContainsKey(name & ":" & currentarm.ToString())
        End Function
        ''' <summary>
        ''' Teste, ob die Temp-Variable vorhanden ist. Dabei spielt der Arm keine Rolle.
        ''' </summary>
        ''' <param name="name">name der Temp-Variable</param>
        ''' <returns>true: die Variable existiert</returns>
        Public Function Exists(name As String) As Boolean
            ' Scans all variables with the arm ignored and stops at the first name match.
            For Each item As BaseVariable In VariableList.Values
                If item.Name = name Then
                    Exists = True
                    Exit Function
                End If
            Next
            Exists = False
        End Function
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt die Variable zurück.
        ''' </summary>
        ''' <param name="currentarm">aktueller Messarm</param>
        ''' <param name="name">Name der Variablen</param>
        ''' <value>BaseVariable, die bereits neu angelegt wurde.</value>
        ''' ------------------------------------------------------------------------------------------------------
        Default Public Property Index(currentarm As Arm, name As String) As BaseVariable
            Get
                ' Throws KeyNotFoundException when the name is not declared for that arm, so check
                ' Exists(currentarm, name) first.
                Return VariableList.Item(name & ":" & currentarm.ToString())
            End Get
            Set(value As BaseVariable)
                ' Adds the entry when the key is new and replaces it otherwise.
                VariableList.Item(name & ":" & currentarm.ToString()) = value
            End Set
        End Property
        ''' <summary>
        ''' Gibt die Variable zurück. Es wird nur der Name angebeben, der Arm spielt keine Rolle.
        ''' </summary>
        ''' <param name="name">Name der Variablen</param>
        ''' <value>BaseVariable, die bereits neu angelegt wurde.</value>
        ''' <returns>Die Variable, oder ist nicht vorhanden wird eine Nothing zurückgegeben</returns>
        Default Public Property Index(name As String) As BaseVariable
            Get
                ' Returns the first match in dictionary enumeration order. When the same name
                ' exists on several arms, that order decides which variable comes back.
                For Each oVariable As BaseVariable In VariableList.Values
                    If oVariable.Name = name Then
                        Return oVariable
                    End If
                Next
                Return Nothing
            End Get
            Set(value As BaseVariable)
                ' The index argument is not used, because the key comes from the assigned
                ' variable's own Name and Arm. An assignment whose key is not stored yet has no
                ' effect.
                If VariableList.ContainsKey(value.Name + ":" + value.Arm.ToString()) Then
                    VariableList.Item(value.Name + ":" + value.Arm.ToString()) = value
                End If
            End Set
        End Property
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Löscht alle Variablen
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub Clear()
            ' Empties the shared dictionary for every instance while each instance's current key
            ' stays as it was, so Current then throws.
            Call VariableList.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Yields the variables, not their keys, in dictionary order.
            GetEnumerator = VariableList.Values.GetEnumerator
        End Function
#End Region ' Methods
    End Class

    ''' <summary>
    ''' Debugger summary line whose braces are evaluated against the instance.
    ''' </summary>
    <DebuggerDisplay("Name:{Name},Type:BOOL,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeBoolean
        Inherits Variables.BaseVariable
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As Boolean
            Get
                Return _value
            End Get
            Set(ByVal Value As Boolean)
                _value = Value
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As Boolean
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            ' Value keeps its type default, False.
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As Boolean)
            MyBase.New(name, arm)
            _value = value
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                Return "DECL/BOOL,"
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            ' The base constructor clones the Arm again, so the copy shares no Arm instance with
            ' the original.
            Return New TypeBoolean(Name, Arm, Value)
        End Function
    End Class

    <DebuggerDisplay("Name:{Name},Type:Char,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeChar
        Inherits Variables.BaseVariable
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal Value As String)
                _value = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts as an empty string so GetTypeDeclarationName works before any value is set.
        ''' </summary>
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As String = String.Empty
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As String)
            MyBase.New(name, arm)
            ' A Nothing value is stored as is, and GetTypeDeclarationName then throws
            ' NullReferenceException on Value.Length.
            _value = value
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                ' The declared length follows the current value: "ABCDE" gives "DECL/CHAR,5,", and
                ' the empty default gives "DECL/CHAR,0,". InvariantCulture keeps the digits
                ' independent of the locale.
                Return "DECL/CHAR," & Value.Length.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            ' The value string is passed as is, and strings are immutable, so sharing it between
            ' original and copy is harmless.
            Return New TypeChar(Name, Arm, Value)
        End Function
    End Class

    <DebuggerDisplay("Name:{Name},Type:DOUBLE,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeDouble
        Inherits Variables.BaseVariable
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As Double
            Get
                Return _value
            End Get
            Set(ByVal Value As Double)
                _value = Value
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As Double
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            ' Value starts at 0.0.
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As Double)
            MyBase.New(name, arm)
            _value = value
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                ' Fixed text, with no size after the type, unlike CHAR.
                Return "DECL/DOUBLE,"
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            Return New TypeDouble(Name, Arm, Value)
        End Function
    End Class

    <DebuggerDisplay("Name:{Name},Type:INTEGER,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeInteger
        Inherits Variables.BaseVariable

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As Integer
            Get
                Return _value
            End Get
            Set(ByVal Value As Integer)
                _value = Value
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As Integer

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            ' Value starts at 0 and is a 32-bit Integer, while TypeLong holds 64-bit values.
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As Integer)
            MyBase.New(name, arm)
            _value = value
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                Return "DECL/INTGR,"
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            Return New TypeInteger(Name, Arm, Value)
        End Function
    End Class

    <DebuggerDisplay("Name:{Name},Type:LONG,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeLong
        Inherits Variables.BaseVariable
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As Long
            Get
                Return _value
            End Get
            Set(ByVal Value As Long)
                _value = Value
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As Long
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            ' Value starts at 0 and is a 64-bit Long.
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As Long)
            MyBase.New(name, arm)
            _value = value
        End Sub

        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                Return "DECL/LONG,"
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            Return New TypeLong(Name, Arm, Value)
        End Function
    End Class

    <DebuggerDisplay("Name:{Name},Type:REAL,Arm:{Arm.tostring},Wert:{Value}")>
    Public Class TypeReal
        Inherits Variables.BaseVariable
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Wert dieser Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Public Property Value() As Single
            Get
                ' Single precision, unlike TypeDouble, so values such as 0.1 are stored less
                ' exactly.
                Return _value
            End Get
            Set(ByVal Value As Single)
                _value = Value
            End Set
        End Property
        <DebuggerBrowsable(DebuggerBrowsableState.Never)>
        Private _value As Single
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name und Arm der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm)
            MyBase.New(name, arm)
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstruktor, setzt Name, Arm und Wert der Variable
        ''' </summary>
        ''' ------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal name As String, ByVal arm As Arm, ByVal value As Single)
            MyBase.New(name, arm)
            _value = value
        End Sub
        ''' ------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt den Inhalt als Typdeklaration zurück
        ''' </summary>
        ''' <returns>Typdeklaration</returns>
        ''' ------------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property GetTypeDeclarationName() As String
            Get
                Return "DECL/REAL,"
            End Get
        End Property

        Public Overrides Function CloneVariable() As Variables.BaseVariable
            ' Copies the Single value unchanged along with name and arm.
            Return New TypeReal(Name, Arm, Value)
        End Function
    End Class
End Namespace
