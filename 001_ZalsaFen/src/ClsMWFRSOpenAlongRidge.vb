' Builds the roof pressure table and 3D wind elements for an open building with wind parallel to
' the ridge. UpdateProperties stores mean height, ridge length, slope and flow type, and
' Generate_Output then reads the building panels from the global standard. Cp_Roof_ParRidge keeps
' the roof panels and passes them to Determine_Roof_Cn_ParRidge, which cuts each panel into up to
' three zones by distance from the windward edge (up to h, h to 2h, beyond 2h) with Cn values from
' Calc_Cn. Generate_Output makes elements per zone, then consolidates zones into table rows and
' registers both on the model.
Imports ZalsaDex

<Serializable()>
Public Class ClsMWFRSOpenAlongRidge
    Inherits ClsMWFRSOpenBase
    Implements IMWFRSOpenAlongRidge

    ''' <summary>
    ''' These four are private and set only by UpdateProperties, so it must run before
    ''' Generate_Output. Until it does, Ht is 0, and Flow is Nothing, which selects the obstructed
    ''' Cn values.
    ''' </summary>
    Private Property Ht As Double
    Private Property LengthAlongRidge
    Private Property Slope As Double
    Private Property Flow As String


    'Coefficient per Figure 27.4-8 as a function of Ht/LengthAlongRidge and roof slope; Ht is mean head of eave and ridge (or maximum of upwind wall for monoslope roof) but not greater than 45 deg. 
    'Cn values are tabulated - just hardcoding the tabulated values and seems unnecessary to code the chart of values.
    'From the Figure 27.4-8: See Table 28-5a for clear wind flow, Table 28-5b for obstructed wind flow
    Private Property CnA_Range1 As Double
    ''' <summary>
    ''' The Range1, Range2 and Range3 pairs belong to the zones up to h, h to 2h and beyond 2h, and
    ''' Calc_Cn fills all six.
    ''' </summary>
    Private Property CnB_Range1 As Double
    Private Property CnA_Range2 As Double
    Private Property CnB_Range2 As Double
    Private Property CnA_Range3 As Double
    Private Property CnB_Range3 As Double

    Public Sub New() 'Need empty class for hard drive serialization
        'Do Nothing
    End Sub

    ''' <summary>
    ''' Only a Flow equal to "Clear" takes the clear-flow set; any other value, Nothing included,
    ''' takes the obstructed set. In both sets a slope above 45 sets every CnB to 0 while CnA is
    ''' kept.
    ''' </summary>
    Protected Overrides Sub Calc_Cn()
        'see p 271 regarding use of Fig 27.4-8, see p. 267 for 14.6 values
        If Flow = "Clear" Then
            CnA_Range1 = -0.8
            CnA_Range2 = -0.6
            CnA_Range3 = -0.3
            If Slope <= 45 Then
                CnB_Range1 = 0.8
                CnB_Range2 = 0.5
                CnB_Range3 = 0.3
            Else
                CnB_Range1 = 0
                CnB_Range2 = 0
                CnB_Range3 = 0
            End If
        Else
            CnA_Range1 = -1.2
            CnA_Range2 = -0.9
            CnA_Range3 = -0.6
            If Slope <= 45 Then
                CnB_Range1 = 0.5
                CnB_Range2 = 0.5
                CnB_Range3 = 0.3
            Else
                CnB_Range1 = 0
                CnB_Range2 = 0
                CnB_Range3 = 0
            End If
        End If
    End Sub

    'Figure 27.4-8 - Roof Pressure Coefficients, Horizontal Distance from Windward Edge for Wind Directions Parallel to Ridge
    Private Function Determine_Roof_Cn_ParRidge(Var As String, Desc As String, Loc As String, Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        ' Ht and 2 * Ht are the zone edges in the shifted x used below, and "h" and "2*h" are the
        ' labels the table shows for them.
        Dim RangeLessThanHt As Double = Ht  'Distance from eave to ridge and not more than 45 deg
        Dim RangeLessThan2Ht As Double = Ht * 2  'Distance from eave to ridge and not more than 45 deg
        Dim RangeLessThanSt As String = "h"
        Dim Range2ndZone As String = "2*h"
        ' Refreshes the Cn properties from the current Flow and Slope before any zone is added.
        Calc_Cn()

        Dim Temp_Roofs As New ClsCp_Roof_Collection(Wind_Direction)
        Dim Len As Double
        For Each Pan As ClsPanel In Panels
            ' Panel x is shifted by half the ridge length, so -Len becomes 0 at the windward edge.
            ' Example: Ht = 10 and LengthAlongRidge = 60 give Len = 30, and a panel from -30 to 0
            ' maps to 0 to 30, yielding zones 0–10, 10–20 and 20–30.
            Len = LengthAlongRidge / 2
            Dim XMin As Double = Pan.X_min() + Len
            Dim XMax As Double = Pan.X_max() + Len
            ' Each zone clips the panel to its range. The strict comparisons mean a panel edge
            ' lying exactly on Ht or 2 * Ht adds no zero-width piece, and Max(0, ...) drops any
            ' part before the windward edge.
            If XMin < RangeLessThanHt Then
                Dim Xmin_New As Double = Math.Max(0, XMin)
                Dim Xmax_New As Double = Math.Min(RangeLessThanHt, XMax)
                Dim Panels_New = Pan.Split_Panels_For_Range("Parallel to Ridge", Xmin_New, Xmax_New, Len)
                Temp_Roofs.Add_Par(Var, "" & Desc, Loc, 0, "0", RangeLessThanHt, RangeLessThanSt, Xmin_New,
                                   Xmax_New, CnA_Range1, CnB_Range1, Panels_New, Nothing, False)
            End If
            If XMin < RangeLessThan2Ht And XMax > RangeLessThanHt Then
                Dim Xmin_New As Double = Math.Max(RangeLessThanHt, XMin)
                Dim Xmax_New As Double = Math.Min(RangeLessThan2Ht, XMax)
                Dim Panels_New = Pan.Split_Panels_For_Range("Parallel to Ridge", Xmin_New, Xmax_New, Len)
                Temp_Roofs.Add_Par(Var, Desc, Loc, RangeLessThanHt, RangeLessThanSt, RangeLessThan2Ht,
                                   Range2ndZone, Xmin_New, Xmax_New, CnA_Range2, CnB_Range2, Panels_New, Nothing, False)
            End If
            ' The last zone has no outer edge: it ends at the panel's own XMax and carries an
            ' empty end label.
            If XMax > RangeLessThan2Ht Then
                Dim Xmin_New As Double = Math.Max(RangeLessThan2Ht, XMin)
                Dim Xmax_New As Double = XMax
                Dim Panels_New = Pan.Split_Panels_For_Range("Parallel to Ridge", Xmin_New, Xmax_New, Len)
                Temp_Roofs.Add_Par(Var, Desc, Loc, RangeLessThan2Ht, ">" & Range2ndZone, XMax, "",
                                   Xmin_New, Xmax_New, CnA_Range3, CnB_Range3, Panels_New, Nothing, False)
            End If
        Next

        Return Temp_Roofs
    End Function

#Region "Roof"
    Private Function Cp_Roof_ParRidge(Panels As ClsPanel_Collection) As ClsCp_Roof_Collection
        Dim roofs As New ClsCp_Roof_Collection(Wind_Direction)
        Calc_Cn()
        roofs.UseParRidgeCriteria = True
        ' Only panels that Find_Panels returns for the roof list are zoned, and
        ' UseParRidgeCriteria is set on the collection before they are added.
        Dim Roof_Panels As ClsPanel_Collection = Panels.Find_Panels(Functions_ZalsaFen.List_Roof(), 0)
        roofs.Add(Determine_Roof_Cn_ParRidge("Roof", "Roof", "Roof", Roof_Panels), Nothing)
        Return roofs
    End Function
#End Region

    Public Overridable Sub UpdateProperties(MeanHt As Double, Length_Along_Ridge As Double, RoofSlope As Double, Wind_Flow As String) Implements IMWFRSOpenAlongRidge.UpdateProperties
        ' MeanHt sets both zone widths, h and 2h, used when the roof is split.
        Ht = MeanHt
        LengthAlongRidge = Length_Along_Ridge
        Slope = RoofSlope
        Flow = Wind_Flow
    End Sub

#Region "AddOutput"
    Public Overrides Function Generate_Output(ByRef Model3D As ClsModel3D) As ClsOutput_Collection Implements IMWFRSOpenAlongRidge.Generate_Output
        Dim Output = New ClsOutput_Collection

        Dim Panels = MainMenuGlobal.ASCE.Standard.Building.Panels()
        Dim roofs = Cp_Roof_ParRidge(Panels)

        Dim Elems As ClsWindElementCollection
        Elems = New ClsWindElementCollection
        Dim Roof_Var As New List(Of Object)
        Dim z_Start As New List(Of Object)
        Dim z_End As New List(Of Object)
        Dim CpA_Min As New List(Of Double)
        Dim CpA_Max As New List(Of Double)
        Dim PnA_Min As New List(Of Double)
        Dim PnA_Max As New List(Of Double)

        Dim LF As Double = MainMenuGlobal.ASCE.Standard.LF()
        Dim MinPress As Double = MainMenuGlobal.ASCE.Standard.MinimumPressure(False)
        Dim k = 0
        ' The first pass walks the unconsolidated zones so that each zone gets its own 3D elements
        ' with its own Cn values. A zone whose split yields no panels gets no elements but still
        ' reaches the table.
        For Each r As ClsCp_Roof In roofs
            Dim A_Min = P(New Parameter(r.Cp_Min, "CnA", "",
                                          PublicUnits.Unit.None.Places3))
            Dim A_Max = P(New Parameter(r.Cp_Max, "CnA", "",
                                          PublicUnits.Unit.None.Places3))
            If r.Panels.Count > 0 Then
                Dim str = r.Var_Detailed()
                r.Panels.Create_Elements(str, A_Min, A_Max, MinPress,
                                         "Wind Dir 90 Deg", Elems, False)
            End If
            k += 1
        Next

        ' The table pass uses the consolidated list, so its rows can differ in number from the
        ' zones used for elements.
        Dim roofs2 = roofs.Consolidate(True)

        For Each r As ClsCp_Roof In roofs2
            Roof_Var.Add(r.Var)
            CpA_Min.Add(r.Cp_Min)
            CpA_Max.Add(r.Cp_Max)
            ' A row whose start and end both lie within 0.0001 of zero shows "N/A" instead of
            ' distances.
            If IsZero(r.Zone_Start, 0.0001) And IsZero(r.Zone_End, 0.0001) Then
                z_Start.Add("N/A")
                z_End.Add("N/A")
            Else
                z_Start.Add(r.Zone_Start)
                z_End.Add(r.Zone_End)
            End If
            ' PnA and PnB come from the same Cp values passed through P, giving the pressure
            ' columns beside the Cn columns.
            Dim PnA_Min_Par As Parameter = P(New Parameter(r.Cp_Min, "CnA", "",
                                          PublicUnits.Unit.None.Places3))
            Dim PnA_Max_Par As Parameter = P(New Parameter(r.Cp_Max, "CnA", "",
                                          PublicUnits.Unit.None.Places3))
            PnA_Min.Add(PnA_Min_Par)
            PnA_Max.Add(PnA_Max_Par)
        Next

        Dim data_Roof = New Reports.Add.ClsTableData(Me, 3,
                                                    "MWFRS " & MainMenuGlobal.ASCE.Standard.WindLoadType() &
                                                    " Pressures" & " Wind Dir 90 Deg",
                                                    "MWFRS " & MainMenuGlobal.ASCE.Standard.WindLoadType() &
                                                    " Pressures per " & Ref.Ch27.Open.AlongRidge &
                                                    " - Wind 90 Deg ", Functions_ZalsaFen.LoadFac_String(LF), False, True, True)
        ' Every column is built from its own parallel list, so each list must hold exactly one
        ' entry per consolidated row.
        data_Roof.Cols.AddCol("Roof Var", "", PublicUnits.Unit.String, 0, 1, Roof_Var)
        data_Roof.Cols.AddCol("Start", "Dist", PublicUnits.Unit.Length.Ft_m_3places, 2, 1,
                              z_Start)
        data_Roof.Cols.AddCol("End", "Dist", PublicUnits.Unit.Length.Ft_m_3places, 2, 1, z_End)
        data_Roof.Cols.AddDouble("CnA", "", PublicUnits.Unit.None.Places3, CpA_Min)
        data_Roof.Cols.AddDouble("CnB", "", PublicUnits.Unit.None.Places3, CpA_Max)
        data_Roof.Cols.AddDouble("Pressure", "PnA", PublicUnits.Unit.WindPress.Psf_KPa,
                                 PnA_Min)
        data_Roof.Cols.AddDouble("Pressure", "PnB", PublicUnits.Unit.WindPress.Psf_KPa,
                                 PnA_Max)

        data_Roof.Notes.AddLine("  Notes Roof Pressures:")
        Dim Par_Start = New Parameter("Start", "Start Dist from Windward Edge")
        Dim Par_End = New Parameter("End", "End Dist from Windward Edge")
        Dim Par_CnA = New Parameter("CnA", "Cn for Load Case A")
        Dim Par_CnB = New Parameter("CnB", "Cn for Load Case B")
        ' The PnA and PnB note text is the Description of what P returns for a zero Cn, and the
        ' cast needs that result to be an Entry(Of Double).
        Dim Par_PnA = New Parameter("PnA",
                                    (CType(P(New Parameter(0, "CnA", "",
                                                         PublicUnits.Unit.None.Places3)),
                                           Entry(Of Double))).Description)
        Dim Par_PnB = New Parameter("PnB",
                                    (CType(P(New Parameter(0, "CnB", "",
                                                         PublicUnits.Unit.None.Places3)),
                                           Entry(Of Double))).Description)
        data_Roof.Notes.Add2Col(Par_Start, Par_End)
        data_Roof.Notes.Add2Col(Par_CnA, Par_CnB)
        data_Roof.Notes.Add2Col(Par_PnA, Par_PnB)
        data_Roof.Notes.AddLine(
            "  • Positive Pressures Act TOWARD Surface and Negative Pressures Act AWAY from Surface")

        Output.Add(data_Roof.Output(Nothing, True))

        data_Roof = Nothing

        ' The elements are added to the model before Setup_3DModel receives the output with the
        ' same "Wind Dir 90 Deg" label.
        Model3D.WindElems.Add(Elems)
        Model3D.Setup_3DModel(3, "Wind Dir 90 Deg", Output, "Ch 27 Pt 1")

        Return Output
    End Function

    ''' <summary>
    ''' Generate_Output in this case builds roof entries only, so no windward or leeward wall panels
    ''' and no image name are supplied.
    ''' </summary>
    Protected Overrides Function GetPanelsWW() As ClsPanel_Collection
        Return Nothing
    End Function

    Protected Overrides Function GetPanelsLW() As ClsPanel_Collection
        Return Nothing
    End Function

    Protected Overrides Function GetImageName() As String
        Return Nothing
    End Function

#End Region

End Class
