' Simplified high-rise parts compute pressures from a pressure subscript, zone, area and uplift
' flag. They also supply reduction factors with their letter labels, parapet handling and per-zone
' pressure lists.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface ICC_HiRiseSimplified
    Inherits ICC_Base

    'Functions
    Function EAF(IsParapet As Boolean) As ZalsaDex.Units.Dimensionless
    Function ReductionFactor(PressureSubscript As String, Zone As String, Area As Area, IsUplift As Boolean) As Units.Dimensionless
    Function ReductionFactorLetter(PressureSubscript As String, Zone As String, IsUplift As Boolean) As Units.String
    Function Use_Fig30_4_1() As Boolean
    Function Reference() As String
    ''' <summary>
    ''' PressureVariable is optional and defaults to Nothing; Ptable below takes the same inputs
    ''' without it.
    ''' </summary>
    Function Pressure(PressureSubscript As String, Zone As String, Area As Units.Area, IsUplift As Boolean, IsParapet As Boolean, Optional PressureVariable As String = Nothing) As WindPress
    Function Ptable(PressureSubscript As String, Zone As String, Area As Units.Area, IsUplift As Boolean, IsParapet As Boolean) As WindPress
    Function FOH(Zone As String) As Units.Dimensionless
    ''' <summary>
    ''' Ht is optional and defaults to 0.
    ''' </summary>
    Function CalculatePressures(Zone As String, Optional Ht As Double = 0) As List(Of Double)
End Interface
