''' <summary>
''' clas to handle sensors possibly in the future extended with changer functionality
''' </summary>
Public Class Sensors
	Implements IEnumerable
	Implements ICloneable

	''' <summary>
	''' Controls how a sensor appears in the debugger; it lists probe file, name, arm, tip, rotation
	''' and tilt.
	''' </summary>
	<System.Diagnostics.DebuggerDisplay("Tasterdatei:{ProbeFile},Name:{Name},Arm:{Arm.tostring},Tip:{TipNum},Rot:{Rot},Tilt:{Tilt}")>
	Public Class Sensor
		Implements ICloneable

		Private _probeFile As String
		Private _name As String
		Private _arm As Arm
		Private _tipNum As Integer
		Private _center As Vector
		Private _shankijk As Vector
		Private ReadOnly _rot As Double
		Private ReadOnly _tilt As Double
		''' <summary>
		''' False unless the constructor taking a C angle is used; then CAngle holds that angle,
		''' otherwise it stays 0.
		''' </summary>
		Private ReadOnly _hasCAxis As Boolean
		Private ReadOnly _cAngle As Double
		Private _diameter As Double
		Private _alternativeName As String

		Sub New(probeFile As String, name As String, arm As Arm, tipNum As Integer, center As Vector, shankIjk As Vector, rot As Double, tilt As Double, diameter As Double)
			Me._probeFile = probeFile
			Me._name = name
			Me._arm = arm
			Me._tipNum = tipNum
			Me._rot = rot
			Me._tilt = tilt
			Me._diameter = diameter
			Me._center = center
			Me._shankijk = shankIjk
		End Sub

		''' <summary>
		''' Same as the first constructor, but it marks the sensor as having a C axis and stores its
		''' angle.
		''' </summary>
		Sub New(probeFile As String, name As String, arm As Arm, tipNum As Integer, center As Vector, shankIjk As Vector, rot As Double, tilt As Double, cAngle As Double, diameter As Double)
			Me._probeFile = probeFile
			Me._name = name
			Me._arm = arm
			Me._tipNum = tipNum
			Me._rot = rot
			Me._tilt = tilt
			_hasCAxis = True
			_cAngle = cAngle
			Me._diameter = diameter
			Me._center = center
			Me._shankijk = shankIjk
		End Sub

		Public Property ProbeFile() As String
			Get
				Return _probeFile
			End Get
			Set(value As String)
				_probeFile = value
			End Set
		End Property

		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(value As String)
				_name = value
			End Set
		End Property

		Public Property Arm() As Arm
			Get
				Return _arm
			End Get
			Set(value As Arm)
				_arm = value
			End Set
		End Property

		Public Property TipNum() As Integer
			Get
				Return _tipNum
			End Get
			Set(value As Integer)
				_tipNum = value
			End Set
		End Property

		Public ReadOnly Property Rot As Double
			Get
				Return _rot
			End Get
		End Property

		Public ReadOnly Property Tilt As Double
			Get
				Return _tilt
			End Get
		End Property

		Public ReadOnly Property CAngle As Double
			Get
				Return _cAngle
			End Get
		End Property

		Public ReadOnly Property HasCAxis As Boolean
			Get
				Return _hasCAxis
			End Get
		End Property

		''' <summary>
		''' Distance of the center from the origin, computed from the center vector on each read.
		''' </summary>
		Public ReadOnly Property Length() As Double
			Get
				Return _center.Length()
			End Get
		End Property

		Public Property ShankIjk() As Vector
			Get
				Return _shankijk
			End Get
			Set(value As Vector)
				_shankijk = value
			End Set
		End Property

		Public Property Center() As Vector
			Get
				Return _center
			End Get
			Set(value As Vector)
				_center = value
			End Set
		End Property

		Public Property Diameter() As Double
			Get
				Return _diameter
			End Get
			Set(value As Double)
				_diameter = value
			End Set
		End Property

		Public Property AlternativeName() As String
			Get
				Return _alternativeName
			End Get
			Set(value As String)
				_alternativeName = value
			End Set
		End Property

		''' <summary>
		''' Shallow copy: all fields, including the read-only rotation, tilt and C-axis values, are
		''' copied as they are, and reference-type fields point to the same objects as the original.
		''' </summary>
		Public Function Clone() As Object Implements ICloneable.Clone
			Return MemberwiseClone()
		End Function
	End Class

	ReadOnly _sensorList As List(Of Sensor)
	''' <summary>
	''' Index into _sensorList used by Current; Add moves it to the newest sensor, and it starts at
	''' 0.
	''' </summary>
	Private _current As Integer

	Sub New()
		_sensorList = New List(Of Sensor)()
	End Sub

	''' <summary>
	''' Throws while the list is empty, and Clear does not reset the index, so after Clear it throws
	''' until Add is called again.
	''' </summary>
	Public Property Current() As Sensor
		Get
			Return _sensorList(_current)
		End Get
		Set(value As Sensor)
			_sensorList(_current) = value
		End Set
	End Property

	Sub Add(sensor As Sensor)
		_sensorList.Add(sensor)
		_current = _sensorList.Count - 1
	End Sub

	''' <summary>
	''' Linear search: a sensor matches when probe file and arm are equal and the given name equals
	''' either its name or its alternative name, with a missing alternative name counting as empty.
	''' </summary>
	Function Exists(probeFile As String, name As String, arm As Arm) As Boolean
		Dim foundSensor As Boolean = False

		For Each tmp As Sensor In _sensorList
			Dim alternativeName As String
			If tmp.AlternativeName Is Nothing Then alternativeName = "" Else alternativeName = tmp.AlternativeName
			If tmp.ProbeFile = probeFile And (tmp.Name = name Or alternativeName = name) And tmp.Arm = arm Then
				foundSensor = True
				Exit For
			End If
		Next
		Return foundSensor
	End Function

	Sub Clear()
		_sensorList.Clear()
	End Sub

	''' <summary>
	''' Returns the first sensor matching probe file, name and arm; the alternative name is not
	''' checked, and when nothing matches the first sensor in the list is returned, so an empty list
	''' throws.
	''' </summary>
	Default Public ReadOnly Property Item(probeFile As String, name As String, arm As Arm) As Sensor
		Get
			Dim ret As Sensor = _sensorList.Item(0)
			For Each tmp As Sensor In _sensorList
				If tmp.ProbeFile = probeFile And tmp.Name = name And tmp.Arm = arm Then
					ret = tmp
					Exit For
				End If
			Next
			Return ret
		End Get
	End Property

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return _sensorList.GetEnumerator()
	End Function

	''' <summary>
	''' Returns a List(Of Sensor) of individually cloned sensors, not a Sensors object, so the
	''' current index is not carried over.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Dim newList As New List(Of Sensor)()
		For Each tmp As Sensor In Me
			newList.Add(DirectCast(tmp.Clone(), Sensor))
		Next
		Return newList
	End Function
End Class
