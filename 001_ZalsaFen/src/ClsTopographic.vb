' Holds the topographic inputs (hill type, structure location, hill dimensions Lh, H and X, and an
' optional manual Kzt value) and passes each of them through LineIO under one shared key prefix,
' each paired with a literal value as the third argument.
Imports ZalsaDex.ValretroFileIO
<Serializable()>
Public Class ClsTopographic
    Property HillType As String
    Property StrucLoc As String
    Property Topographic As Boolean
    Property TopographicType As Integer
    Property Lh As Double
    Property H As Double
    Property X As Double
    Property Manual_Kzt As Boolean
    Property KztValue As Double
    Property SelectedTopography As String
    Property Base_Dist As Double
    Sub New()
        SelectedTopography = "None"
        HillType = "No Obstruction"
        Lh = 100
        H = 50
        X = 100
    End Sub
    Sub FileIO(ByVal Prefix As String)
        Const NoObstruction As String = "No Obstruction"
        Const Downwind As String = "Downwind"
        ' Keys nest under the caller's prefix, so a Prefix of "Wind" gives "Wind.TOPOGRAPHIC.TLh"
        ' for Lh; the three dimension keys put a T in front of the property name.
        Prefix = Prefix & ".TOPOGRAPHIC"
        LineIO(Prefix & ".HillType", HillType, NoObstruction)
        LineIO(Prefix & ".StrucLoc", StrucLoc, Downwind)
        LineIO(Prefix & ".Topographic", Topographic, False)
        LineIO(Prefix & ".TopographicType", TopographicType, 0)
        LineIO(Prefix & ".SelectedTopography", SelectedTopography, "None")
        LineIO(Prefix & ".TLh", Lh, 100)
        LineIO(Prefix & ".TH", H, 100)
        LineIO(Prefix & ".TX", X, 100)
        LineIO(Prefix & ".Manual_Kzt", Manual_Kzt, False)
        LineIO(Prefix & ".KztValue", KztValue, 1)
    End Sub

End Class
