' Appurtenance parts add a GCp-based pressure with a negative-GCpi switch, and a canopy pressure.
Imports ZalsaDex
Public Interface ICC_Appurtenance
Inherits ICC_Base

'Functions
Function Pressure(PVariable As String, GCp As Units.Dimensionless, NegativeGCpi As Boolean) As Units.WindPress
Function PressureCanopy(CC As ClsCC, IsUplift As Boolean) As Units.WindPress

End Interface
