' Declares the three callback signatures that IRoofTypeBase's Cp_Roof_ParRidge and
' Cp_Roof_NormRidge accept for roof-normal, roof-parallel and windward-wall coefficients.
Imports ZalsaDex
Public Module EnclosedRoofDelegate
    Public Delegate Function DelegateDetermineRoofCpNormRidge(RoofLocation As String, Slope As Double, Dome_Y As Double, Dome_Z As Double) As Double
    Public Delegate Function DelegateDetermineRoofCpParRidge(Var As String, Desc As String, Loc As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
    Public Delegate Function DelegateDetermineWallCpWindward() As Parameter
End Module
