' Open-building parts add a pressure method and Cn, each taking a ClsCC and an uplift flag, plus a
' Reference string.
Imports ZalsaDex.Units
Public Interface ICC_Open
    Inherits ICC_Base


    'Functions
    Function Pressure(CC As ClsCC, IsUplift As Boolean) As WindPress
    Function Cn(CC As ClsCC, IsUplift As Boolean) As Dimensionless
    Function Reference() As String
End Interface
