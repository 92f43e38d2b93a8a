' Low-rise parts add one pressure method taking a ClsCC and an uplift flag.
Imports ZalsaDex
Imports ZalsaDex.Units
Public Interface ICC_LowRise
    Inherits ICC_Base
    'Functions

    Function Pressure(CC As ClsCC, IsUplift As Boolean) As Units.WindPress
End Interface
