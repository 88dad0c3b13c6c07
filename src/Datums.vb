''' <summary>
''' Keeps BaseDatum objects keyed by Name in one dictionary that every Datums instance shares, so an
''' Add through one instance shows up through all. Add replaces a datum of the same name and makes
''' it current; Exists and the indexer look names up, and enumeration yields the stored datums.
''' </summary>
Public Class Datums
    Implements IEnumerable

    Private Shared ReadOnly DatumList As Dictionary(Of String, BaseDatum) = New Dictionary(Of String, BaseDatum)

    Private _current As String

    Public Property Current As BaseDatum
        Get
            Return DatumList(_current)
        End Get
        Set(value As BaseDatum)
            DatumList(_current) = value
        End Set
    End Property

    Public Sub Add(datum As BaseDatum)
        If datum Is Nothing Then
            Throw New ArgumentException("datum ist nothing")
        End If

        If DatumList.ContainsKey(datum.Name) Then
            DatumList(datum.Name) = datum
        Else
            DatumList.Add(datum.Name, datum)
        End If
        ' Current is tracked per instance while the store is shared; reading Current before any
        ' Add, or after Clear, throws because the key is missing.
        _current = datum.Name
    End Sub

    Public Function Exists(name As String) As Boolean
        Return DatumList.ContainsKey(name)
    End Function

    Default Public Property Index(name As String) As BaseDatum
        Get
            Return DatumList(name)
        End Get
        Set(value As BaseDatum)
            DatumList(name) = value
        End Set
    End Property

    Public Sub Clear()
        DatumList.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return DatumList.Values.GetEnumerator
    End Function
End Class
