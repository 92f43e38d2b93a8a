''' <summary>
''' C&amp;C part used when CCBasis is HiRiseSpecial (Ch 30 Part 3a).
''' </summary>
Public Interface ICC_HiRiseSpecial
    Inherits ICC_Base
End Interface
