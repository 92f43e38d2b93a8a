''' <summary>
''' Lifting angle options of ClsLift.LiftAngles, numbered as the 1-based entries of
''' LiftAnglesList.
''' </summary>
Public Enum enumLiftAngles
    _90Deg = 1
    _45Deg = 2
    _10Deg = 3
    _5Deg = 4
End Enum
