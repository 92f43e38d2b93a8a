' Validatable roof base exposing a transverse-frame flag, frame count, solidity ratio and a
' read-only UC.
Imports ZalsaDex
Imports ZalsaDex.Units


Public Interface IRoofBase
    Inherits IValidation
    'Properties & Functions
    Property Transverse_Frames As Units.Boolean
    Property Num_Frames As Units.Integer
    Property Solidity_Ratio As Dimensionless
    ReadOnly Property UC As UCUserInput

End Interface
