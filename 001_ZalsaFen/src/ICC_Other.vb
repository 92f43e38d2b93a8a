' Other parts carry a settable bin surface and compute pressure from a GCp with uplift, roof and
' floor flags.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface ICC_Other
    Inherits ICC_Base
    'Properties
    Property CCBinSurface As CCBinSurfaces

    'Functions
    Function Pressure(GCp As Dimensionless, IsUplift As Boolean, IsRoof As Boolean, IsFloor As Boolean) As WindPress
    Function GCpa(_Alpha As Angular) As Dimensionless
    ''' <summary>
    ''' AlphaValue defaults to 0.
    ''' </summary>
    Function Alpha(Optional AlphaValue As Double = 0) As Angular
    Function B() As Length

End Interface
