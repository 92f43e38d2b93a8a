' High-rise parts add a pressure with uplift and floor flags, and a qi property indexed by a
' negative-GCPi flag.
Imports ZalsaDex.Units
Public Interface ICC_HiRise
    Inherits ICC_Base

    'Functions
    Function Pressure(CC As ClsCC, IsUplift As Boolean, IsFloor As Boolean) As WindPress
    ReadOnly Property qi(NegativeGCPi As Boolean) As WindPress

End Interface
