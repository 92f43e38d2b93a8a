''' <summary>
''' A flat roof relabelled as "Floor", with overhangs hidden.
''' </summary>
<Serializable()> Public Class ClsFloor
    Inherits ClsFlat


    Public Sub New()
        Header = "Floor"
        RoofTypeName = "Floor"
        ShowOverhang = False
    End Sub

End Class
