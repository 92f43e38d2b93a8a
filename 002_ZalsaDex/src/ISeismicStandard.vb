' Seismic standard contract: the IEQStandardBase members plus prefix-based FileIO and calculations
' run against a ClsRisFEA.
Imports ZalsaDex.Reports

Public Interface ISeismicStandard
    Inherits IEQStandardBase
    Sub FileIO(prefix As String)
    Function Calculations(FEA As ClsRisFEA) As ClsOutput_Collection

End Interface
