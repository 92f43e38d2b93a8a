' Generates output with a ByRef 3D model; UpdateProperties takes height, ridge length, slope and
' wind flow.
Imports ZalsaDex
Public Interface IMWFRSOpenAlongRidge
    Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
    Sub UpdateProperties(MeanHt As Double, _LengthAlongRidge As Double, RoofSlope As Double, WindFlow As String)

End Interface
