' Supplies a Material named Rigid and creates the named drawing layers in an Eyeshot Design
' control.
Imports devDept.Eyeshot
Imports ZalsaDex

Public Module Module_GeneralLug

#Region "Materials"

    Friend Material_Rigid As New Material("Rigid", System.Drawing.Color.Black, 2.93 * (10 ^ 99), 3.6 * (10 ^ 99), 5.8 * (10 ^ 99), 2 * (10 ^ 7), 0)

#End Region

    ''' <summary>
    ''' BuildLayers receives the LayerType names listed here, and then the background colours are
    ''' applied.
    ''' </summary>
    Public Sub LayersInitialize(vpd As devDept.Eyeshot.Control.Design)
        Eyeshot_Methods.BuildLayers(vpd, {LayerType.Lug, LayerType.Cheek, LayerType.Dims, LayerType.Welds, LayerType.Shackle, LayerType.Attach, LayerType.Cable, LayerType.Analysis, LayerType.Labels, LayerType.Spreader, LayerType.Repad, LayerType.Pipe})
        Eyeshot_Methods.SetBackgroundColors(vpd)
    End Sub

    Friend Const Spreader_Straight As String = "Straight"

End Module
