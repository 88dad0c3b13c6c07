' Keeps named measurement features in a name-keyed dictionary and defines the abstract base that
' the features derive from. The dictionary is Shared, so every Features instance reads and writes
' the same entries. Current is just the name of the last feature passed to Add. Each BaseFeature
' carries a name, an optional Arm, a defined/measured state and a list of tolerances. It turns its
' name into DMIS references such as F(name) or FA(name), optionally with a name prefix removed.
Imports System.Runtime.InteropServices
Imports BasisLib.Tolerance.Tolerances

Public Class Features
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Reads and writes through the name stored by the last Add; until Add has run, that name is
    ''' Nothing, which the dictionary rejects as a key.
    ''' </summary>
    Public Property Current As BaseFeature
        Get
            Return FeatureList.Item(_current)
        End Get
        Set(value As BaseFeature)
            FeatureList(_current) = value
        End Set
    End Property

    ''' <summary>
    ''' Adding a name already present replaces the stored feature instead of failing, and in both
    ''' cases the added feature becomes Current.
    ''' </summary>
    Public Sub Add(ByVal newFeature As BaseFeature)
        If newFeature IsNot Nothing Then
            If Not FeatureList.ContainsKey(newFeature.Name) Then
                FeatureList.Add(newFeature.Name, newFeature)
            Else
                FeatureList(newFeature.Name) = newFeature
            End If

            _current = newFeature.Name
        Else
            Throw New ArgumentException("Feature ist nothing")
        End If
    End Sub

    ''' <summary>
    ''' The getter fails for a name that is not stored, while the setter adds the entry when the
    ''' name is new.
    ''' </summary>
    Default Public Property Item(ByVal name As String) As BaseFeature
        Get
            Return FeatureList.Item(name)
        End Get
        Set(value As BaseFeature)
            FeatureList.Item(name) = value
        End Set
    End Property

    Public Function Exists(ByVal name As String) As Boolean
        Return FeatureList.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Empties the shared dictionary for every Features instance but leaves the Current name as it
    ''' was.
    ''' </summary>
    Public Sub Clear()
        FeatureList.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return FeatureList.Values.GetEnumerator()
    End Function

    <ComVisible(False)>
    Public MustInherit Class BaseFeature
        Implements ICloneable

        ''' <summary>
        ''' Name-only features start as Defined with no Arm.
        ''' </summary>
        Protected Sub New(ByVal name As String)
            Me._name = name
            Me._definedMeasured = EDefinedMeasured.Defined
        End Sub

        Protected Sub New(ByVal name As String, ByVal arm As Arm, ByVal definedMeasured As EDefinedMeasured)
            Me._name = name
            Me._arm = arm
            Me._definedMeasured = definedMeasured
        End Sub

        Public MustOverride ReadOnly Property IsPointFeature As Boolean

        Public MustOverride ReadOnly Property IsLinearFeature As Boolean

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Property Arm As Arm
            Get
                Return _arm
            End Get
            Set(value As Arm)
                _arm = value
            End Set
        End Property

        Public ReadOnly Property Tolerance As List(Of BaseTolerance)
            Get
                Return _tolerance
            End Get
        End Property

        ''' <summary>
        ''' Matches by the short class name of the runtime type, so the argument serves only as a
        ''' type sample and the first stored tolerance of that class name is returned. Returns
        ''' Nothing when the argument is Nothing or nothing matches.
        ''' </summary>
        Public Function FindToleranceByType(ByVal findTolerance As BaseTolerance) As BaseTolerance
            If findTolerance IsNot Nothing Then
                For Each temptol As BaseTolerance In _tolerance
                    If temptol.GetType.Name = findTolerance.GetType.Name Then
                        Return temptol
                    End If
                Next
            End If

            Return Nothing
        End Function

        Public Property DefinedMeasured As EDefinedMeasured
            Get
                Return _definedMeasured
            End Get
            Set(value As EDefinedMeasured)
                _definedMeasured = value
            End Set
        End Property

        Public ReadOnly Property IsMeasured As Boolean
            Get
                Return _definedMeasured = EDefinedMeasured.Measured
            End Get
        End Property

        Public Sub AddTolerance(ByVal addTolerance As BaseTolerance)
            _tolerance.Add(addTolerance)
        End Sub

        Public Sub SetPrefix(prefix As String)
            _prefix = prefix
        End Sub

        ''' <summary>
        ''' The prefix is stripped only when one is set and the name starts with it, compared
        ''' case-insensitively. Prefix "P_" and name "p_Circle1" give "F(Circle1)" when Defined and
        ''' "FA(Circle1)" otherwise.
        ''' </summary>
        Public Function GetDmisString() As String
            Dim tempName As String = Me.Name

            If _prefix.Length > 0 AndAlso Me.Name.StartsWith(_prefix, StringComparison.OrdinalIgnoreCase) Then
                tempName = tempName.Substring(_prefix.Length)
            End If

            If _definedMeasured = EDefinedMeasured.Defined Then
                Return "F(" & tempName & ")"
            Else
                Return "FA(" & tempName & ")"
            End If
        End Function

        ''' <summary>
        ''' Same prefix stripping as GetDmisString, but always the nominal F(...) form whatever the
        ''' defined/measured state.
        ''' </summary>
        Public Function GetDmisNomString() As String
            Dim tempName As String = Me.Name

            If _prefix.Length > 0 AndAlso Me.Name.StartsWith(_prefix, StringComparison.OrdinalIgnoreCase) Then
                tempName = tempName.Substring(_prefix.Length)
            End If

            Return "F(" & tempName & ")"
        End Function

        Public MustOverride Function Clone() As Object Implements ICloneable.Clone

        ''' <summary>
        ''' The base returns an empty string; subclasses that produce a definition override it.
        ''' </summary>
        Public Overridable Function GetDmisDefine() As String
            Return String.Empty
        End Function

        Private _name As String
        Private _arm As Arm
        Private _definedMeasured As EDefinedMeasured
        Private ReadOnly _tolerance As New List(Of BaseTolerance)
        ''' <summary>
        ''' Empty until SetPrefix is called, and while empty the DMIS strings use the full name.
        ''' </summary>
        Private _prefix As String = String.Empty
    End Class

    Private _current As String

    ''' <summary>
    ''' Shared across all Features instances; keys are feature names, compared case-sensitively by
    ''' the default string comparer.
    ''' </summary>
    Private Shared ReadOnly FeatureList As New Dictionary(Of String, BaseFeature)
End Class
