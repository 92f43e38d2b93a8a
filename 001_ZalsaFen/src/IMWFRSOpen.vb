' SetAll takes an open roof and a wind direction; Generate_Output takes the 3D model ByRef.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface IMWFRSOpen

    'Sets All
    Sub SetAll(_OpenRoof As IRoofTypeOpen, _Wind_Direction As String)

    'Functions
    Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
End Interface
