Imports ZalsaDex
Imports ZalsaDex.Units
''' <summary>
''' Extends ICC_Base with functions returning per-zone values for an area, a dimensionless factor
''' with optional height override, and WindPress results for a ClsCC.
''' </summary>
Public Interface ICC_LowRiseSimplified
    Inherits ICC_Base

    'Functions
    Function Pnet30(Zone As String, Area As Area) As List(Of Double)
    ''' <summary>
    ''' Ht_Override defaults to 0.
    ''' </summary>
    Function Lambda(Optional Ht_Override As Double = 0) As Units.Dimensionless
    Function Pdn30(CC As ClsCC) As WindPress
    Function Pun30(CC As ClsCC) As WindPress

    ''' <summary>
    ''' A single Boolean chooses the uplift or downward case.
    ''' </summary>
    Function Pressure(CC As ClsCC, IsUplift As Boolean) As WindPress
End Interface
