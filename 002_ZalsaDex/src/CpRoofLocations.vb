' Roof location labels in three sets: leeward and windward minimum or maximum, arched-roof
' quarters and center half, and two dome load cases.
Partial Module PublicConst
    Structure CpRoofLocations
        Public Const Leeward As String = "Leeward"
        Public Const WindwardMin As String = "WindwardMin"
        Public Const WindwardMax As String = "WindwardMax"

        Public Const ArchWindwardQuarter As String = "Windward Quarter"
        Public Const ArchCenterHalf As String = "Center Half"
        Public Const ArchLeewardQuarter As String = "Leeward Quarter"

        Public Const DomeLoadCaseA As String = "Load Case A"
        Public Const DomeLoadCaseB As String = "Load Case B"
    End Structure
End Module
