' One MWFRSCh27Pt1 case: a Cp range by distance, and output from panels.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface IMWFRSCh27Pt1
    Function Cp_Roof_ParRidge(Distance As Double) As ClsCpRange
    Function Generate_Output(Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection
End Interface
