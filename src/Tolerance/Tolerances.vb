' Holds all known tolerances in one dictionary keyed by "Name:Arm" and defines the abstract base
' that every tolerance type derives from. Add stores a tolerance under that key and marks it
' current. Item(BaseTolerance) also moves the current key, and Current reads or writes through it.
' Lookups go by exact key, by name and arm, by equality through each tolerance's IsEquals, or by
' scanning reference features and alternate names. In those scans a common-section arm matches
' every arm, and a tolerance-type template narrows the search to equal GetToleranceType strings.
' Alternate names and output names on a tolerance are parallel lists matched by index.
#Region "Imports"

Imports System.Runtime.InteropServices

#End Region ' Imports

Namespace Tolerance
    ''' <summary>
    ''' ComVisible(False) keeps this class and its members out of the COM type library.
    ''' </summary>
    <ComVisible(False)>
    Public Class Tolerances
        Implements System.Collections.IEnumerable
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Speichert alle bekannten Toleranzwerte
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Private ReadOnly _toleranceList As Generic.Dictionary(Of String, BaseTolerance) = New Generic.Dictionary(Of String, BaseTolerance)
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Schlüssel (Name:Arm) der aktuellen Toleranz
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Private _current As String

#Region "Properties"
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' gibt die aktuelle Toleranz zurück
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Public Property Current As BaseTolerance
            Get
                ' Add or Item(BaseTolerance) must have set the key first. With no key the
                ' dictionary throws ArgumentNullException, and once Remove or Clear has dropped
                ' that entry it throws KeyNotFoundException.
                Return _toleranceList.Item(_current)
            End Get
            Set(value As BaseTolerance)
                ' Adds or replaces the entry under the current key without checking the assigned
                ' tolerance's own Name and Arm.
                _toleranceList.Item(_current) = value
            End Set
        End Property
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' zugriff auf die Toleranzen via Namen 
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Default Public Property Item(name As String) As BaseTolerance
            Get
                ' An exact "Name:Arm" key wins, and only otherwise is the string parsed.
                If _toleranceList.ContainsKey(name) Then
                    Item = _toleranceList(name)
                Else
                    Dim oArm As Arm
                    Dim oName, oArmName As String

                    ' Splitting at the last colon keeps colons inside the name, e.g. "A:B: Master
                    ' Arm" gives name "A:B" and arm text " Master Arm". A string with no colon
                    ' makes Substring(0, -1) throw ArgumentOutOfRangeException.
                    oName = name.Substring(0, name.LastIndexOf(":", StringComparison.OrdinalIgnoreCase))
                    oArmName = name.Substring(name.LastIndexOf(":", StringComparison.OrdinalIgnoreCase) + 1)
                    ' The arm text keeps the space that followed the colon, so these cases match
                    ' only with that leading space and exact casing. Any other text falls back to
                    ' SingleCmm.
                    Select Case oArmName
                        Case " common section"
                            oArm = New Arm("", Arm.EArm.BothArms, Nothing)
                        Case " Master Arm"
                            oArm = New Arm("", Arm.EArm.MasterArm, Nothing)
                        Case " Slave Arm"
                            oArm = New Arm("", Arm.EArm.SlaveArm, Nothing)
                        Case Else
                            oArm = New Arm("", Arm.EArm.SingleCmm, Nothing)
                    End Select

                    Dim oList As List(Of BaseTolerance)
                    ' The parsed name is looked up among alternate names, not tolerance names,
                    ' with the built Arm as the filter. This overload uses Contains, so each
                    ' tolerance appears once in the list.
                    oList = FindByAlternateName(oArm, oName)

                    ' Several tolerances can share an alternate name. Only the first in dictionary
                    ' order is returned, and Nothing when there is none.
                    If oList.Count > 0 Then
                        Item = oList(0)
                    Else
                        Item = Nothing
                    End If
                End If
            End Get
            Set(value As BaseTolerance)
                ' Writes by exact key without the parsing the getter does, so an unknown string is
                ' added as a new key as it stands.
                _toleranceList.Item(name) = value
            End Set
        End Property

        Default Public ReadOnly Property Item(arm As Arm, name As String) As BaseTolerance
            Get
                ' Linear scan where a common-section arm matches a tolerance on any arm. The first
                ' match in dictionary order wins, otherwise Nothing.
                For Each tolerance As BaseTolerance In _toleranceList.Values
                    ' Or and And evaluate every operand, and IsCommonSection is called on the
                    ' given arm, so arm must not be Nothing.
                    If ((arm = tolerance.Arm Or arm.IsCommonSection()) And name = tolerance.Name) Then
                        Return tolerance
                    End If
                Next
                Return Nothing
            End Get
        End Property

#End Region ' Properties

#Region "Methods"
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Fügt eine neue Toleranz hinzu
        ''' </summary>
        ''' <param name="newTolerance">Neue Toleranz, die hinzugefügt wird</param>
        ''' ----------------------------------------------------------------------------------------------------
        Public Sub Add(newTolerance As BaseTolerance)
            ' Nothing is rejected with an ArgumentException rather than stored.
            If newTolerance IsNot Nothing Then
                ' The key is built from Name and Arm at insertion time. Renaming a tolerance or
                ' changing its Arm later leaves it under the old key, so exact-key lookups with
                ' the new values miss it.
                If Not _toleranceList.ContainsKey(newTolerance.Name & ":" & newTolerance.Arm.ToString()) Then
                    Call _toleranceList.Add(newTolerance.Name & ":" & newTolerance.Arm.ToString(), newTolerance)
                Else
                    ' A second tolerance with the same name and arm replaces the first instead of
                    ' raising a duplicate-key error.
                    _toleranceList(newTolerance.Name & ":" & newTolerance.Arm.ToString()) = newTolerance
                End If
                ' Every successful Add makes this tolerance the current one for the Current
                ' property.
                _current = newTolerance.Name & ":" & newTolerance.Arm.ToString()
            Else
                Throw New ArgumentException("newTolerance ist nothing")
            End If
        End Sub
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Prüft ob eine Toleranz bereits existiert
        ''' </summary>
        ''' <returns>True wenn vorhanden, sonst false</returns>
        ''' ----------------------------------------------------------------------------------------------------
        Public Function Exists(comparedTolerance As BaseTolerance) As Boolean
            ' The argument's own IsEquals decides. A Distance matches by name, while the base
            ' comparison matches by type, arm and limits regardless of name. Nothing gives False.
            Exists = False
            If comparedTolerance IsNot Nothing Then
                For Each tolerance As BaseTolerance In _toleranceList.Values
                    If comparedTolerance.IsEquals(tolerance) Then
                        Exists = True
                        Exit Function
                    End If
                Next
            End If
        End Function
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Löscht eine Toleranz 
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Public Sub Remove(comparedTolerance As BaseTolerance)
            If comparedTolerance IsNot Nothing Then
                ' Leaving the loop right after removing is required, because a Dictionary must not
                ' change during For Each and the next iteration would throw
                ' InvalidOperationException. Only the first equal tolerance is removed, and
                ' Nothing is ignored.
                For Each tolerance As KeyValuePair(Of String, BaseTolerance) In _toleranceList
                    If comparedTolerance.IsEquals(tolerance.Value) Then
                        _toleranceList.Remove(tolerance.Key)
                        Exit Sub
                    End If
                Next
            End If
        End Sub
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Gibt eine Toleranz zurück, dessen Zustand sich von der anderen Toleranz nur im Namen und dem currenttolerance Wert unterscheidet
        ''' </summary>
        ''' <param name="indexTolerance">Toleranz, die verglichen werden soll</param>
        ''' <returns>Toleranz</returns>
        ''' ----------------------------------------------------------------------------------------------------
        Default Public ReadOnly Property Item(indexTolerance As BaseTolerance) As BaseTolerance
            Get
                ' Reading this property also sets _current to the found tolerance's key. Returns
                ' Nothing when no tolerance is equal.
                For Each oTolerance As KeyValuePair(Of String, BaseTolerance) In _toleranceList
                    ' Here the stored tolerance's IsEquals is called, the reverse of Exists and
                    ' Remove, so the stored type's override decides.
                    If oTolerance.Value.IsEquals(indexTolerance) Then
                        _current = oTolerance.Key
                        Return oTolerance.Value
                    End If
                Next
                Return Nothing
            End Get
        End Property
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Sucht nach einer Toleranz mit entsprechendem ReferenceFeature
        ''' </summary>
        ''' <param name="referenceFeature">Feature, dass gesucht wird</param>
        ''' <returns>Liste mit gefundenen Toleranzen</returns>
        ''' ----------------------------------------------------------------------------------------------------
        Public Function FindByReferenceFeature(arm As Arm, referenceFeature As String, toleranceType As BaseTolerance) As List(Of BaseTolerance)
            ' Every overload below builds and returns a new list that is empty when nothing
            ' matches.
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' toleranceType serves only as a template for its type string, so an X-axis
                ' Coordinate template finds only X coordinates. When the given arm is the common
                ' section, the arm test passes for every tolerance.
                If (arm.IsCommonSection() Or arm = tolerance.Arm) And toleranceType.GetToleranceType = tolerance.GetToleranceType() Then
                    ' Reference features match by exact string equality through List.Contains, and
                    ' each tolerance is added at most once.
                    If tolerance.ReferenceFeatures.Contains(referenceFeature) Then
                        tolerances.Add(tolerance)
                    End If
                End If
            Next
            FindByReferenceFeature = tolerances
        End Function

        Public Function FindByReferenceFeature(arm As Arm, referenceFeature As String) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' Same arm filter as above without the type filter.
                If (arm.IsCommonSection() Or arm = tolerance.Arm) Then
                    If tolerance.ReferenceFeatures.Contains(referenceFeature) Then
                        tolerances.Add(tolerance)
                    End If
                End If
            Next
            FindByReferenceFeature = tolerances
        End Function

        Public Function FindByReferenceFeature(referenceFeature As String) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' Ignores arm and type and returns every tolerance that lists the feature.
                If tolerance.ReferenceFeatures.Contains(referenceFeature) Then
                    tolerances.Add(tolerance)
                End If
            Next
            FindByReferenceFeature = tolerances
        End Function

        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Sucht nach einer Toleranz mit Alternativnamen
        ''' </summary>
        ''' <param name="alternateName">Name, der gesucht wird</param>
        ''' <returns>Liste mit gefundenen Toleranzen</returns>
        ''' <remarks>Da die AlternativName bei verschiedenen Toleranzen mehrfach vorkommen können, wird immer eine Liste mit den entsprechenden Toleranzen zurückgegeben</remarks>
        ''' ----------------------------------------------------------------------------------------------------
        Public Function FindByAlternateName(arm As Arm, alternateName As String, toleranceType As BaseTolerance) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' The arm and type filters work as in the reference-feature search above.
                If (arm.IsCommonSection() Or arm = tolerance.Arm) And toleranceType.GetToleranceType = tolerance.GetToleranceType() Then
                    ' Each equal entry adds the tolerance again. If a combined tolerance holds a
                    ' number twice in AlternateNames, it appears twice in the result, while the
                    ' overloads using Contains add it only once.
                    For Each alternate As String In tolerance.AlternateNames
                        If alternate = alternateName Then
                            tolerances.Add(tolerance)
                        End If
                    Next
                End If
            Next
            FindByAlternateName = tolerances
        End Function
        Public Function FindByAlternateName(alternateName As String, toleranceType As BaseTolerance) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' Filters by type only, with the arm ignored. Duplicates arise as in the overload
                ' above.
                If toleranceType.GetToleranceType = tolerance.GetToleranceType() Then
                    For Each alternate As String In tolerance.AlternateNames
                        If alternate = alternateName Then
                            tolerances.Add(tolerance)
                        End If
                    Next
                End If
            Next
            FindByAlternateName = tolerances
        End Function

        Public Function FindByAlternateName(arm As Arm, alternateName As String) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                If (arm.IsCommonSection() Or arm = tolerance.Arm) Then
                    ' Uses Contains, so each tolerance appears at most once. This is the overload
                    ' the string indexer falls back on.
                    If tolerance.AlternateNames.Contains(alternateName) Then
                        tolerances.Add(tolerance)
                    End If
                End If
            Next
            FindByAlternateName = tolerances
        End Function

        Public Function FindByAlternateName(alternateName As String) As List(Of BaseTolerance)
            Dim tolerances As New List(Of BaseTolerance)
            For Each tolerance As BaseTolerance In _toleranceList.Values
                ' Ignores arm and type and adds each matching tolerance once.
                If tolerance.AlternateNames.Contains(alternateName) Then
                    tolerances.Add(tolerance)
                End If
            Next
            FindByAlternateName = tolerances
        End Function
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Sucht nach einer Toleranz mit dem vollständigen Namen
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Public Function Exists(name As String) As Boolean
            ' Exact key check, so the caller must pass the "Name:Arm" form that Add builds.
            Return _toleranceList.ContainsKey(name)
        End Function
        Public Sub Clear()
            ' Leaves _current untouched, so Current throws KeyNotFoundException until the next Add
            ' or equality lookup sets a stored key.
            _toleranceList.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Enumerates the tolerances, not their keys, in dictionary order. Adding or removing
            ' during enumeration invalidates the enumerator.
            GetEnumerator = _toleranceList.Values.GetEnumerator
        End Function
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Erstellt eine Kopie der Liste
        ''' </summary>
        ''' <param name="from">Liste, die kopiert werden soll</param>
        ''' ----------------------------------------------------------------------------------------------------
        Public Sub New(from As Tolerances)
            ' Copies the key-to-tolerance pairs into a new dictionary while the tolerance objects
            ' stay shared. Editing a tolerance through the copy shows in the original, but adding
            ' or removing entries does not.
            _toleranceList = New Generic.Dictionary(Of String, BaseTolerance)(from._toleranceList)
            ' The copy starts with the same current key as the source.
            _current = from._current
        End Sub
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Erstellt eine neue Liste
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Public Sub New()
            ' The dictionary is already empty from its initializer, and _current stays Nothing
            ' until the first Add.
            Clear()
        End Sub
#End Region ' Methods
        ''' ----------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Basiert-Klasse aller Toleranzwerte
        ''' </summary>
        ''' ----------------------------------------------------------------------------------------------------
        Public MustInherit Class BaseTolerance
#Region "Constructor"
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Konstruktor, der den Name setzt
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Protected Sub New(name As String, lowerTolerance As Double, upperTolerance As Double)
                ' This constructor leaves Arm as Nothing. Arm must be set before the tolerance is
                ' passed to Add, which calls Arm.ToString() to build the key.
                _name = name
                _lowerTolerance = lowerTolerance
                _upperTolerance = upperTolerance
            End Sub

            Protected Sub New(name As String, arm As Arm, lowerTolerance As Double, upperTolerance As Double)
                ' Every subclass uses this constructor. Lower and upper limits are stored as
                ' given, with no check of their order.
                _name = name
                _arm = arm
                _lowerTolerance = lowerTolerance
                _upperTolerance = upperTolerance
            End Sub
#End Region ' Constructor

            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Name der Toleranz
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private _name As String
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Arm der Toleranz
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private _arm As Arm
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Unterer Toleranzwert
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private _lowerTolerance As Double
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Oberer Toleranzwert
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private _upperTolerance As Double
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Bezugsflächen
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private ReadOnly _referencedFeatures As New Generic.List(Of String)
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Rollennummern
            ''' Die Liste umfasst mehr als eine Rollenummer, wenn die Toleranz kombiniert ist. Nummern kommen dann doppelt vor.
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private ReadOnly _alternateNames As New Generic.List(Of String)
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Name im CR-Output
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Private ReadOnly _outputNames As New Generic.List(Of String)
#Region "Properties"
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Namen der Toleranz
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public Property Name As String
                Get
                    Return _name
                End Get
                Set(Value As String)
                    ' Changing the name does not move the entry in Tolerances, whose key still
                    ' holds the old name.
                    _name = Value
                End Set
            End Property
            Public Property Arm As Arm
                Get
                    Return _arm
                End Get
                Set
                    ' Like Name, changing the arm leaves the dictionary key in Tolerances
                    ' unchanged, but IsEquals and the arm filters use the new value.
                    _arm = value
                End Set
            End Property
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Unterer Toleranzwert
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public Property LowerTolerance As Double
                Get
                    Return _lowerTolerance
                End Get
                Set(Value As Double)
                    _lowerTolerance = Value
                End Set
            End Property
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Oberer Toleranzwert
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public Property UpperTolerance As Double
                Get
                    Return _upperTolerance
                End Get
                Set(Value As Double)
                    _upperTolerance = Value
                End Set
            End Property
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Bezugsflächen
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public ReadOnly Property ReferenceFeatures As Generic.List(Of String)
                Get
                    ' Returns the live list, so a caller's Add or Remove changes this tolerance's
                    ' reference features directly.
                    Return _referencedFeatures
                End Get
            End Property
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Rollennummern
            ''' Die Liste umfasst mehr als eine Rollenummer, wenn die Toleranz kombiniert ist. Nummern kommen dann doppelt vor.
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public ReadOnly Property AlternateNames As Generic.List(Of String)
                Get
                    ' Live list whose index positions pair with OutputNames, which
                    ' GetOutputNameByAlternativeName relies on.
                    Return _alternateNames
                End Get
            End Property

            Public Sub AddAlternateName(newName As String)
                ' No duplicate check is made, and the name is added even when already present.
                Call AlternateNames.Add(newName)
            End Sub

            Public Function HasAlternateName(newName As String) As Boolean
                ' Exact string match against the stored alternate names.
                Return _alternateNames.Contains(newName)
            End Function

            Public Function HasAlternateName() As Boolean
                ' True as soon as any alternate name exists.
                Return _alternateNames.Count > 0
            End Function

            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Liste der Namen im CR-Output
            ''' </summary>
            ''' ----------------------------------------------------------------------------------------------------
            Public ReadOnly Property OutputNames As Generic.List(Of String)
                Get
                    ' Live list kept in step by index with AlternateNames.
                    Return _outputNames
                End Get
            End Property

            Public Sub AddOutputName(newName As String)
                ' Must be called in the same order as AddAlternateName so that index i of both
                ' lists belongs together.
                Call _outputNames.Add(newName)
            End Sub
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Gibt den Namen im CR-Output zurück der zuvor gesetzt werden musste 
            ''' </summary>
            ''' <param name="alternativeName">AlternativName</param>
            ''' <returns>Namen im CR-Output</returns>
            ''' ----------------------------------------------------------------------------------------------------
            Default Public ReadOnly Property GetOutputNameByAlternativeName(alternativeName As String) As String
                Get
                    ' Stays 0 when the name is absent, so an unknown name yields the first output
                    ' name instead of an error.
                    Dim index As Integer = 0
                    ' With alternate names {"A","B","B"} and output names {"a","b","b2"}, "B"
                    ' stops at index 1 and returns "b", and "C" returns "a".
                    For i As Integer = 0 To AlternateNames.Count - 1
                        If AlternateNames(i) = alternativeName Then
                            index = i
                            Exit For
                        End If
                    Next
                    ' Throws ArgumentOutOfRangeException when OutputNames has no entry at the
                    ' found index, including when it is empty.
                    Return OutputNames(index)
                End Get
            End Property

#End Region ' Properties
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Prüft ob die Toleranzen gleich sind (Alle Felder, inkl. der Toleranzwerte, aber ohne Name)
            ''' </summary>
            ''' <param name="comparedTolerance">Toleranz, die verglichen werden soll</param>
            ''' <returns>True, wenn die Toleranzen gleich sind</returns>
            ''' ----------------------------------------------------------------------------------------------------
            Public Overridable Function IsEquals(comparedTolerance As BaseTolerance) As Boolean
                ' Compares runtime type name, arm and both limits, with limits equal within 0.001:
                ' 0.100 and 0.1005 match, but 0.100 and 0.102 do not. The name is not compared,
                ' and And evaluates every operand.
                Return Me.GetType().Name = (comparedTolerance.GetType().Name) And Me.Arm = comparedTolerance.Arm And Math.Abs(Me.LowerTolerance - comparedTolerance.LowerTolerance) < 0.001 And Math.Abs(Me.UpperTolerance - comparedTolerance.UpperTolerance) < 0.001
            End Function
            ''' ----------------------------------------------------------------------------------------------------
            ''' <summary>
            ''' Fügt eine Bezugsfläche hinzu
            ''' </summary>
            ''' <param name="featureName">Name des Features, also z.B. Kugel</param>
            ''' ----------------------------------------------------------------------------------------------------
            Public Sub AddFeatureReference(featureName As String)
                ' No duplicate check. FindByReferenceFeature matches against these entries.
                _referencedFeatures.Add(featureName)
            End Sub
            Public Overridable Function GetToleranceType() As String
                ' Runtime class name, e.g. "Diameter". The Find overloads compare these strings,
                ' and Coordinate appends its axis.
                Return Me.GetType().Name()
            End Function
        End Class
    End Class

End Namespace
