' Adds two auto-implemented Area properties to this partial class, each satisfying an
' IRoofTypeBase interface member.
Imports ZalsaDex.Units

Partial Public MustInherit Class EnclosedRoofTypeBase
    Inherits RoofTypeBase
    Implements IRoofTypeBase

#Region "Properties"
    Public Overloads Property Asxz As Area Implements IRoofTypeBase.Asxz
    Public Overloads Property Asyz As Area Implements IRoofTypeBase.Asyz
#End Region

End Class
