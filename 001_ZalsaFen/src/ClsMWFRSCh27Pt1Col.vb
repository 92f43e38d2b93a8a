' Holds a list of wind-load items and turns them into one output collection. Each Add overload
' builds one item from a different set of inputs and appends it, so items keep insertion order.
' Generate_Output walks the items in that order, gathering every item's results into one shared
' collection and refreshing the 3D model from it after each item.
Imports ZalsaDex
Imports ZalsaDex.ValretroMath

<Serializable()> Public Class ClsMWFRSCh27Pt1Col : Inherits Generic.List(Of ClsMWFRSCh27Pt1) : Implements IMWFRSCh27Pt1Col

    Sub ClearItems() Implements IMWFRSCh27Pt1Col.ClearItems
        Clear()
    End Sub

    Sub Add(ByVal Description As String, ByVal Roof_Slope As Double, ByVal B_NormWind As Double, ByVal L_ParWind As Double, ByVal h_Meanht As Double, ByVal Roof_Area As Double, ByVal Wind_Direction As String, ByVal Building As ClsBuilding, ByVal Elev_List As List(Of Double), Optional ByVal MWFRSDomed As ClsMWFRSDomed = Nothing, Optional ByVal MWFRSArched As ClsMWFRSArched = Nothing) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New ClsMWFRSCh27Pt1(Description, Roof_Slope, B_NormWind, L_ParWind, h_Meanht, Roof_Area, Wind_Direction, Building, Elev_List, MWFRSDomed, MWFRSArched))

    End Sub
    Sub Add(ByVal H As Double, ByVal B As Double, ByVal L As Double, ByVal Slope As Double, ByVal _RoofArea As Double, ByVal _RoofType As String, ByVal _Wind_Direction As String) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New ClsMWFRSCh27Pt1(H, B, L, Slope, _RoofArea, _RoofType, _Wind_Direction))
    End Sub
    Sub Add(ByVal MWFRSCh27Pt1 As IMWFRSCh27Pt1) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(MWFRSCh27Pt1)
    End Sub
    Sub Add(ByVal _r As Double, ByVal _Roof_on_Elevated_Struc As Boolean) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New ClsMWFRSCh27Pt1(_r, _Roof_on_Elevated_Struc))
    End Sub

    Public Sub Add(Dome_Ht As Double, Dia As Double, Cyl_Ht As Double, Optional _Include_Cylinder As Boolean = True) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New ClsMWFRSCh27Pt1(Dome_Ht, Dia, Cyl_Ht, _Include_Cylinder))
    End Sub

    ''' <summary>
    ''' Index is zero-based; a value outside 0 to Count-1 throws from the underlying list.
    ''' </summary>
    Function GetItem(ByVal Index As Integer) As IMWFRSCh27Pt1 Implements IMWFRSCh27Pt1Col.GetItem
        Return MyBase.Item(Index)
    End Function
    Public Function Generate_Output(Bldg_Panels As ClsPanel_Collection, ByVal Model3D As ClsModel3D) As ClsOutput_Collection Implements IMWFRSCh27Pt1Col.Generate_Output

        Dim Output_List As New ClsOutput_Collection

        ' Each item makes two Add calls, its standard output first and then its elevated output.
        For Each M In Me
            Output_List.Add(M.Generate_Output(Bldg_Panels, Model3D))
            Output_List.Add(M.Generate_Output_Elevated(Bldg_Panels, Model3D))
            ' The model is set up from the list gathered so far, so on the third item it sees
            ' results from all three items, not just the current one.
            Model3D.Setup_3DModel(2, M.Wind_Direction, Output_List, ASCE.Standard.MWFRSType)
        Next

        ' Reactions are summarised once, after all items, and only when ShowReacs is Detailed or
        ' Summary.
        If ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then
            Model3D.ReactionSummary(Output_List)
        End If

        Return Output_List
    End Function
End Class
