Imports BasisLib.Constants
Imports BasisLib.Utilities
Imports BasisLib.Variable
Imports BasisLib.Variable.Variables

''' <summary>
'''Meas/Def
''' </summary>
Public Enum EDefinedMeasured
    ''' <summary>
    ''' Defined is 0 and thus the default for an unset field; reordering changes stored integer
    ''' values.
    ''' </summary>
    Defined
    Measured
End Enum

Namespace Constants
'''<summary>
'''Hier die globalen Konstanten der Anwendung hinzufügen
'''</summary>
Public Enum EBound
    Bounded
    Unbounded
End Enum

Public Enum EInOut
    Inner
    Outer
End Enum

Public Enum EAxis
    Xaxis
    Yaxis
    Zaxis
End Enum
End Namespace
