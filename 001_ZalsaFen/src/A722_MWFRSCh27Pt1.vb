' Computes wall wind pressures and, for elevated buildings, the loads on the structure below the
' floor and on the floor's underside. It builds on a base class that supplies Cp values, roof
' geometry and the standard's q, G, Kd and GCpi terms. The constructors fill base-class fields for
' a general, arched or domed roof. Generate_Output_Elevated runs the two area checks in
' MeetsElevatedCriteria. If both pass, it loads stilt or sub-structure panels with an effective
' pressure, then builds a roof-style Cp table for the floor from a clone that carries the "Floor"
' building. The collection class runs each item's normal output with the location set to "Roof &
' Wall" and its elevated output with the location set to "Floor", and switches validation off
' around both.
Imports ZalsaDex

<Serializable>
Public Class A722_MWFRSCh27Pt1

    Inherits ClsMWFRSCh27Pt1

    ''' <summary>
    ''' Unlike the other constructors, this one creates no Building and leaves every field at its
    ''' base-class default.
    ''' </summary>
    Sub New()
        'For the Base Class
    End Sub
    ''' <summary>
    ''' Sets the geometry directly and gives Building only a roof type; Description and Elev_List
    ''' are left unset.
    ''' </summary>
    Sub New(H As Double, B As Double, L As Double, Slope As Double, _RoofArea As Double, _RoofType As String, _Wind_Direction As String)

        H_Meanht = H
        B_NormWind = B
        L_ParWind = L
        Roof_Slope = Slope
        RoofAreaManual = _RoofArea
        Wind_Direction = _Wind_Direction
        Building = New ClsBuilding With {.RoofType = _RoofType}
    End Sub
    ''' <summary>
    ''' The domed and arched figures are assigned only when not Nothing, so passing Nothing keeps
    ''' whatever the base class already holds.
    ''' </summary>
    Sub New(_Description As String, _Roof_Slope As Double, _B_NormWind As Double, _L_ParWind As Double,
                   _h_Meanht As Double, _Roof_Area As Double, _Wind_Direction As String, _Building As ClsBuilding,
                   _Elev_List As List(Of Double), _MWFRSFigDomed As ClsMWFRSDomed, _MWFRSFigArched As ClsMWFRSArched)

        Description = _Description
        Roof_Slope = _Roof_Slope
        B_NormWind = _B_NormWind
        L_ParWind = _L_ParWind
        H_Meanht = _h_Meanht
        RoofAreaManual = _Roof_Area
        Wind_Direction = _Wind_Direction
        Building = _Building
        Elev_List = _Elev_List
        If _MWFRSFigDomed IsNot Nothing Then MWFRSDomed = _MWFRSFigDomed
        If _MWFRSFigArched IsNot Nothing Then MWFRSArched = _MWFRSFigArched

    End Sub
    ''' <summary>
    ''' Arched roof case: only the arched figure and the "Arched" roof type are set, and all other
    ''' geometry stays at its default.
    ''' </summary>
    Sub New(_r As Double, _Roof_on_Elevated_Struc As Boolean)

        MWFRSArched = New ClsMWFRSArched(_r, _Roof_on_Elevated_Struc)

        Building = New ClsBuilding With {.RoofType = "Arched"}

    End Sub
    ''' <summary>
    ''' Domed roof case, built the same way as the arched one; the cylinder is included unless the
    ''' caller passes False.
    ''' </summary>
    Sub New(Dome_Ht As Double, Dia As Double, Cyl_Ht As Double, Optional _Include_Cylinder As Boolean = True)

        MWFRSDomed = New ClsMWFRSDomed(Dome_Ht, Dia, Cyl_Ht, _Include_Cylinder)

        Building = New ClsBuilding With {.RoofType = "Domed"}

    End Sub

    ''' <summary>
    ''' Returns the pressure on one wall component at height z. An unrecognised component gets a Cp
    ''' of 0, so its result reduces to the internal-pressure term alone, or to zero for a parapet.
    ''' PStr replaces the output name and OverrideG replaces G when either is not Nothing.
    ''' </summary>
    Overrides Function Pwall(MWFRSComponent As String, IsParapet As Boolean, z As Double, NegativeGCPi As Boolean,
                             PStr As String, OverrideG As Parameter) As Parameter

        ' Only the windward wall uses velocity pressure at height z; leeward, side and
        ' unrecognised components use the value at mean roof height.
        Dim Kh_Kz_Quantity = If(MWFRSComponent = "Windward Wall", ASCE.Standard.Qz(False, z), ASCE.Standard.Qh)
        ' Parapets always use the value at z, whichever wall they sit on.
        Dim Qz_Para = ASCE.Standard.Qz(False, z)
        Dim G_Para = If(OverrideG, ASCE.Standard.G())
        Dim GCpi_Quantity = If(NegativeGCPi, ASCE.Standard.Qi_neg, ASCE.Standard.Qi_pos)
        Dim GCpi_Para = ASCE.Standard.GCpi(NegativeGCPi)
        Dim Kd = ASCE.Standard.Kd
        Dim P_Quantity As Parameter
        ' Name order: PStr if given, otherwise a subscripted p for a parapet, otherwise a plain
        ' "p".
        Dim PName = If(PStr, If(IsParapet, Html.Subscript("p", "p"), "p"))

        Select Case MWFRSComponent

            Case "Windward Wall"

                P_Quantity = If(IsParapet, Parapet.A710_Ch27Pt1_GCpn_WW, Cp_Wall_Windward)

            Case "Leeward Wall"

                P_Quantity = If(IsParapet, Parapet.A710_Ch27Pt1_GCpn_LW, Cp_Wall_Leeward)

            Case "Side Wall"

                P_Quantity = Cp_Wall_Side()
                ' A side-wall parapet gets a coefficient of zero, so the parapet formula below
                ' returns zero pressure.
                If IsParapet Then P_Quantity.Value = 0

            Case Else

                P_Quantity = New Parameter(0, "Cp", "none", PublicUnits.Unit.None.Places3)

        End Select

        ' The parapet formula is q·Kd·coefficient, with no gust factor and no internal-pressure
        ' term; only its equation reference depends on the tornado setting.
        If IsParapet Then

            Dim RefEqn = If(ASCE?.Standard.UseTornadoLoads, Ref.Ch32.ParapetEqn, Ref.Ch27.Pt1.ParapetEqn)
            Return New Parameter(Qz_Para * Kd * P_Quantity, PName, $"{Qz_Para}•{Kd}•({P_Quantity}) {RefEqn}", PublicUnits.Unit.WindPress.Psf_KPa)

        ElseIf ASCE.Standard.UseTornadoLoads Then

            ' The second argument is True when the coefficient is negative (suction), so Kv
            ' follows the sign of Cp.
            Dim Kv = ASCE.Standard.KvT(False, P_Quantity < 0, False, CStr(False), False)
            ' In the tornado case Kd multiplies only the external term. With q=20, G=0.85,
            ' Kd=0.85, Kv=1, Cp=0.8, qi=20 and GCpi=0.18, the result is 11.56−3.6=7.96.
            Return New Parameter(Kh_Kz_Quantity * G_Para * Kd * Kv * P_Quantity - GCpi_Quantity * GCpi_Para,
                                 PName, $"{Kh_Kz_Quantity}•{G_Para}•{Kd}•{Kv}•{P_Quantity}-{GCpi_Quantity}•({GCpi_Para}) {Ref.Ch32.PressMWFRS}", PublicUnits.Unit.WindPress.Psf_KPa)

        Else
            ' Here Kd multiplies both terms. With the same numbers, the result is 11.56−3.06=8.5.
            Return New Parameter(Kh_Kz_Quantity * Kd * G_Para * P_Quantity - GCpi_Quantity * Kd * GCpi_Para,
                                 PName, $"{Kh_Kz_Quantity}•{Kd}•{G_Para}•{P_Quantity}-{GCpi_Quantity}•{Kd}•({GCpi_Para}) {Ref.Ch27.Pt1.Equation}", PublicUnits.Unit.WindPress.Psf_KPa)
        End If

    End Function
    ''' <summary>
    ''' Looks up the largest allowed blocked share of the plan area from L/B and returns it as a
    ''' percentage. For example, L/B=3.0 gives 45%, and any L/B up to 2.5 gives 50% because the
    ''' first two table entries are equal.
    ''' </summary>
    Private Function PlanAreaBlocked(LB As Double) As Parameter

        Dim Table As New List(Of Double) From {0.0, 2.5, 3.0, 3.5, 4.0, 4.5, 5.0} 'L/B
        Dim Table2 As New List(Of Double) From {0.5, 0.5, 0.45, 0.4, 0.36, 0.33, 0.3}

        ' The table ends at 5, so any larger ratio is capped and gives 30%.
        If LB > 5 Then LB = 5

        ' The value is multiplied by 100 for display, so callers divide by 100 before using it as
        ' a fraction.
        Return New Parameter(Interpolate_List(Table, Table2, LB) * 100, "PAB", $"Plan Area Blocked Max Limit from {Ref.Ch27.Pt1.ElevatedRef}", PublicUnits.Unit.Percentage)

    End Function
    ''' <summary>
    ''' Open face below the floor: the width normal to the wind times the elevation height in feet.
    ''' </summary>
    Private Function Agross() As Parameter

        Return New Parameter(Roof.B_WidthNormToWind(Wind_Direction) * Roof.Helev.Feet,
                             Html.Subscript("A", "gross"),
                             $"Gross Area Of Elevated {Roof.B_WidthNormToWind(Wind_Direction)}•{Roof.Helev}",
                             PublicUnits.Unit.Area.Ft_m_2place)

    End Function
    ''' <summary>
    ''' L/B is taken for the current wind direction, so the same building can give a different limit
    ''' in each direction.
    ''' </summary>
    Private Function PAB() As Parameter
        Return PlanAreaBlocked(Roof.L_WidthParToWind(Wind_Direction) / Roof.B_WidthNormToWind(Wind_Direction))

    End Function
    ''' <summary>
    ''' Runs the two area checks for wind on the structure below an elevated floor. The working is
    ''' written to Output only when one is passed, so IsSubStructure can call this just for the
    ''' result.
    ''' </summary>
    Protected Overrides Function MeetsElevatedCriteria(Optional Output As ClsOutput_Collection = Nothing) As Boolean

        Dim L As Parameter = Roof.L_WidthParToWind(Wind_Direction)
        Dim W As Parameter = Roof.B_WidthNormToWind(Wind_Direction)

        ' Check 1 example: L=60 and W=40 give L/B=1.5 and a limit of 50%, so Pg=2400 and the
        ' allowed area is 1200 sq ft.
        Dim LB_Ratio As New Parameter(L / W, "L/B", "Ratio L/ B", PublicUnits.Unit.None.Places3)
        Dim Pg As New Parameter(L * W, Html.Subscript("A", "pg"), $"Plan Gross Area {L}•{W}", PublicUnits.Unit.Area.Ft_m_2place)

        Dim PmaxAllowed As New Parameter(PAB() / 100 * Pg, Html.Subscript("A", "pmax"),
                                         $"Max Allowed Plan Area {PAB()}•{Pg}", PublicUnits.Unit.Area.Ft_m_2place)

        Dim A_Cross_sectional As Units.Area = Roof.Ap
        ' Any direction other than "Normal to Ridge" uses the yz projection.
        Dim A_Projected As Units.Area = If(Wind_Direction = "Normal to Ridge", Roof.Apxz, Roof.Apyz)

        Dim Condition1 As Boolean = A_Cross_sectional.SquareFeet <= PmaxAllowed.Value
        ' The check results are kept as "True" or "False" strings only so they can be shown in the
        ' output.
        Dim CheckAcceptable1 As New Units.String(Me, "Check1", $"Cross-sectional Area acceptable {A_Cross_sectional} <= {PmaxAllowed}", Nothing, "MeetsElevatedCriteria") With {.Value = CStr(Condition1)}

        ' Check 2 example: W=40 and Helev=10 give Agross=400, so the projected area must not
        ' exceed 300 sq ft.
        Dim Condition2 As Boolean = A_Projected.SquareFeet <= 0.75 * Agross()
        Dim CheckAcceptable2 As New Units.String(Me, "Check2", $"Projected Area acceptable {A_Projected} <= 0.75•{Agross()}", Nothing, "MeetsElevatedCriteria") With {.Value = CStr(Condition2)}

        If Output IsNot Nothing Then

            Output.Add({L, W, LB_Ratio, PAB(), Pg, PmaxAllowed, A_Cross_sectional})
            Output.Add({CheckAcceptable1})
            Output.AddBlank()
            Output.Add({A_Projected, Agross()})
            Output.Add({CheckAcceptable2})
            Output.AddBlank()

        End If

        Return Condition1 And Condition2

    End Function
    Protected Overrides Function IsElevated() As Boolean

        Return Roof.IsElevated

    End Function
    Protected Overrides Function IsStilts() As Boolean

        Return IsElevated() And Roof.ElevatedType.Value = "Stilts"
    End Function
    Protected Overrides Function IsSubStructure() As Boolean

        ' A non-elevated roof is never a sub-structure. An elevated one is a sub-structure when
        ' its type is "Manual", and otherwise only when the area checks fail.
        Return If(IsElevated, If(Roof.ElevatedType.Value = "Manual", True, Not MeetsElevatedCriteria), False)

    End Function
    ''' <summary>
    ''' Returns an empty collection for a non-elevated roof, without touching panels or the model.
    ''' Otherwise the wind elements created here are collected in Win_Elems and added to Model3D at
    ''' the end.
    ''' </summary>
    Overrides Function Generate_Output_Elevated(ByRef Panels As ClsPanel_Collection, ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        If Not IsElevated() Then Return New ClsOutput_Collection

        Dim Win_Elems As New ClsWindElementCollection
        Dim WindDir = Wind_Direction
        ' The check-out keys carry the tornado setting and the direction, so results for each
        ' direction get their own keys.
        Dim Prefix = $"MWFRS|{ASCE.Standard.Tornado}{Wind_Direction}|ElevatedBuilding|"
        Dim Outp As New ClsOutput_Collection

        Dim DivID As String = $"Building Sub-Structure {ASCE.Standard.WindLoadType} {Wind_Direction.Brackets}"
        Outp.AddHdr(2, DivID, $"Elevated Building Sub-Structure per {Ref.Ch27.Pt1.ElevatedRef} {ASCE.Standard.WindLoadType} {(Wind_Direction.Brackets)}")

        ' When the checks fail, only an explanatory note is written; no panel elements are
        ' created, but the empty Win_Elems is still added to the model.
        If Not MeetsElevatedCriteria(Outp) Then

            Dim Helev = ASCE.Standard.Building.CurrentRoofType.Helev

            Outp.AddLineMulti($"Since Check1 And Check2 are Not both met, the wind load On the structural elements below the building are " &
                                  $"calculated As If there are walls On all 4 sides without any openings. Refer To the 'Wall Wind Pressures' table " &
                                  $"for the pressures on these Windward, Leeward and Side Walls for the elevation {Helev} = {Helev.DisplayUnit}", Nothing, , , ,
                              105)

        Else

            ' ****************************************************************** CHECK 1 AND 2 WERE SUCCESSFULLY MET********************************************************************************
            Dim Asxz As Units.Area = If(Wind_Direction = "Normal to Ridge", Roof.Asxz, Roof.Asyz)
            ' Relabels the area as the structure area for the output rows.
            Asxz.Parameter = Html.Subscript("A", "struc")

            ' The net force coefficient is fixed at 1.3 here.
            Dim Cf As New Parameter(1.3, Html.Subscript("C", "f"), "Net Force Coefficient", PublicUnits.Unit.None.Places3)

            ' Example: Helev=10 ft and h=24 ft give zeff=10+6=16 ft.
            Dim Ze As New Parameter(Roof.Helev.Feet + 0.25 * Roof.Ht, Html.Subscript("z", "eff"),
                                    $"Effective Elevation: {Roof.Helev}+0.25•h",
                                    PublicUnits.Unit.Length.Ft_m_3places)

            Dim Qhe As Parameter = ASCE.Standard.Qz(False, Ze)

            Outp.AddLine($"Since Check1 and Check 2 both True, Apply wind to projected structure:")

            If Roof.ElevatedType.Value = "Stilts" Then


                ' On stilts the pressure is q·Cf with no reduction for blocked area.
                Dim Peff = New Parameter(Qhe * Cf, "p", $"Effective Pressure: {Qhe}•{Cf}", PublicUnits.Unit.WindPress.Psf_KPa)

                Dim Fsubstruc = New Parameter(Qhe * Cf * Asxz.SquareFeet,
                                              Html.Subscript("F", "struc"), $"Force on All Structure: {Qhe}•{Cf}•{Asxz}", PublicUnits.Unit.Force.Lb_N)

                Dim W = If(Wind_Direction = "Normal to Ridge", Roof.Wx, Roof.Wy)

                ' W is divided by 12 and labelled in feet. For example, W=12 gives 1 ft, a 10 ft
                ' Helev gives 10 sq ft, and with q=20 the force is 20·1.3·10=260 lb.
                Dim WidthOfStilt As New Parameter(W / 12, W.Parameter, "Width of Stilt Normal to Wind", PublicUnits.Unit.Length.Ft_m_3places)
                Dim ProjectedArea_SingleStilt As New Parameter(WidthOfStilt * Roof.Helev.Feet, Html.Subscript("A", "stilt"),
                                                               $"Single Projected Stilt Area: {WidthOfStilt}•{Roof.Helev}", PublicUnits.Unit.Area.Ft_m_2place)

                Dim Force_One_Stilt = New Parameter(Qhe * Cf * ProjectedArea_SingleStilt, Html.Subscript("F", "stilt"),
                                                    $"Force on a single Stilt: {Qhe}•{Cf}•{ProjectedArea_SingleStilt}", PublicUnits.Unit.Force.Lb_N)

                Outp.Add({Asxz, WidthOfStilt, ProjectedArea_SingleStilt, Cf, Ze, Qhe, Peff, Force_One_Stilt, Fsubstruc})

                ' Any direction other than the two named ones maps to the +Y plane.
                Dim StiltPlaneName = If(Wind_Direction = "Normal to Ridge", "Stilt_-Y", If(Wind_Direction = "Parallel to Ridge", "Stilt_-X", "Stilt_+Y"))

                ' Applies Peff to the matching panels, which also receive the standard's minimum
                ' pressure, and adds the new elements to Win_Elems.
                Panels.Find_Panels({StiltPlaneName}).Create_Elements(StiltPlaneName, Peff, 0, ASCE.Standard.MinimumPressure(), Wind_Direction, Win_Elems)

                With ASCE.Standard.CheckOut

                    .Add($"{Prefix}Pstilt", Peff.Value)
                    .Add($"{Prefix}Fstilt", Force_One_Stilt.Value)

                End With

            Else

                ' Scales q·Cf by the blocked-area fraction. For example, q=20 and PAB=50% give 13
                ' psf, and with Agross=400 the force is 5200 lb.
                Dim Peff = New Parameter(Qhe * Cf * (PAB() / 100), "p",
                                         $"Effective Pressure: {Qhe}•{Cf}*{PAB()}", PublicUnits.Unit.WindPress.Psf_KPa)

                Dim Fsubstruc = New Parameter(Peff * Agross(), Html.Subscript("F", "struc"),
                                              $"Force on All Structure: {Peff}•{Agross()}", PublicUnits.Unit.Force.Lb_N)

                Outp.Add({Asxz, Cf, Ze, Qhe, Peff, Fsubstruc})

                ' The plane naming matches the stilt branch, using the sub-structure panels
                ' instead.
                Dim WallPlaneName = If(Wind_Direction = "Normal to Ridge", "SubStruc_-Y", If(Wind_Direction = "Parallel to Ridge", "SubStruc_-X", "SubStruc_+Y"))
                Panels.Find_Panels({WallPlaneName}).Create_Elements(WallPlaneName, Peff, 0, ASCE.Standard.MinimumPressure(), Wind_Direction, Win_Elems)
                With ASCE.Standard.CheckOut

                    .Add($"{Prefix}Psubstruc", Peff.Value)
                    .Add($"{Prefix}Fsubstruc", Fsubstruc.Value)

                End With

            End If

            '****************************************************************************************************************************************************************

            ' SUbStructure is Generated Above.......Floor Roof is Generated Below!


            Dim BuildingAlteredForFloorRoofSurface As A722_MWFRSCh27Pt1 = Me.Clone()
            ' The floor's underside is treated as a roof. A clone of this object gets a clone of
            ' the "Floor" building, so the changes below go to the copies.
            BuildingAlteredForFloorRoofSurface.Building = CC.CCLocations.ActiveLocations.GetBuilding("Floor").Clone

            'Some Cleanup (since cloning both) has to happen
            ' 1) Disable the Validation of the New Location ("Floor")
            BuildingAlteredForFloorRoofSurface.Building.DisableValidation = True
            ' 2) Next Disable the Validation of the Roof Type then change the name of the ROOF TYPE BASE//Class
            BuildingAlteredForFloorRoofSurface.Building.CurrentRoofType.DisableValidation = True
            ' The roof type can be renamed only because validation was switched off on both the
            ' building and its roof type just above.
            BuildingAlteredForFloorRoofSurface.Building.RoofType = "Floor"
            BuildingAlteredForFloorRoofSurface.Wind_Direction = Wind_Direction

            With BuildingAlteredForFloorRoofSurface.Building.CurrentRoofType
                .RoofTypeName = "Floor"
                ' The floor's footprint comes from this building's ridge dimensions.
                .W.Feet.Value = Building.WidthNorm_To_Ridge()
                .L.Feet.Value = Building.Length_Of_Ridge()
                .Eht = Building.Helev
                .Helev_Value = Building.Helev
                .IsElevated = True
            End With
            BuildingAlteredForFloorRoofSurface.Building.CurrentRoofType.Eht = Roof.Helev.Feet.Value 'This gets recalculated when CURRENT LOCATION returns to "Floor"

            ' The floor coefficients always use the parallel-to-ridge set; the actual direction is
            ' attached afterwards for the table.
            Dim Cps_Roof As ClsCp_Roof_Collection = BuildingAlteredForFloorRoofSurface.Cp_Roof_ParRidge(True)
            Cps_Roof.WindDirection = Wind_Direction
            Outp.AddBlank()

            ' The reduction factor is also taken for "Parallel to Ridge", matching the coefficient
            ' set above.
            Dim ReductionFactor As New Parameter(ReductionForRoofArea("Parallel to Ridge"), "Reduction",
                                                 "Reduction Factor applied for h/L≥1 & (0 to h/2)", PublicUnits.Unit.None.Places3)

            ' Win_Elems is passed in, so the floor table shares the same element collection as the
            ' sub-structure loads.
            Outp.Add(Cps_Roof.Generate_Press_Table(2, "Floor", Win_Elems, WindDir, ReductionFactor))

            With ASCE.Standard.CheckOut
                .Add($"{Prefix}|Floor|ReductionFactor", ReductionForRoofArea("Parallel to Ridge"))
                For Each RoofCp As ClsCp_Roof In Cps_Roof
                    ' Each zone's Cp_Min and Cp_Max are keyed by the zone's position in the
                    ' collection.
                    .Add($"{Prefix}|Floor|Cp_Min{Cps_Roof.IndexOf(RoofCp)}", RoofCp.Cp_Min)
                    .Add($"{Prefix}|Floor|Cp_Max{Cps_Roof.IndexOf(RoofCp)}", RoofCp.Cp_Max)
                Next
            End With
        End If

        Outp.AddBlank()

        ' Elements are added even when the list is empty, as happens in the failing branch.
        Model3D.WindElems.Add(Win_Elems)

        Return Outp

    End Function

End Class
''' <summary>
''' A list of these calculation objects that serves the collection interface. Each Add overload
''' mirrors one constructor.
''' </summary>
<Serializable>
Public Class A722_MWFRSCh27Pt1Col
    Inherits List(Of A722_MWFRSCh27Pt1)
    Implements IMWFRSCh27Pt1Col

    Public Sub ClearItems() Implements IMWFRSCh27Pt1Col.ClearItems
        MyBase.Clear()
    End Sub
    Overloads Sub Add(Description As String, Roof_Slope As Double, B_NormWind As Double, L_ParWind As Double,
                   h_Meanht As Double, Roof_Area As Double, Wind_Direction As String, Building As ClsBuilding,
                   Elev_List As List(Of Double), Optional MWFRSDomed As ClsMWFRSDomed = Nothing,
                      Optional MWFRSArched As ClsMWFRSArched = Nothing) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New A722_MWFRSCh27Pt1(Description, Roof_Slope, B_NormWind, L_ParWind, h_Meanht,
        Roof_Area, Wind_Direction, Building, Elev_List, MWFRSDomed, MWFRSArched))
    End Sub

    Overloads Sub Add(MWFRSCh27Pt1 As IMWFRSCh27Pt1) Implements IMWFRSCh27Pt1Col.Add
        ' DirectCast throws InvalidCastException if the interface item is a different
        ' implementation.
        MyBase.Add(DirectCast(MWFRSCh27Pt1, A722_MWFRSCh27Pt1))
    End Sub
    Overloads Sub Add(H As Double, B As Double, L As Double, Slope As Double, _RoofArea As Double, _RoofType As String, _Wind_Direction As String) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New A722_MWFRSCh27Pt1(H, B, L, Slope, _RoofArea, _RoofType, _Wind_Direction))
    End Sub

    Overloads Sub Add(_r As Double, _Roof_on_Elevated_Struc As Boolean) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New A722_MWFRSCh27Pt1(_r, _Roof_on_Elevated_Struc))
    End Sub
    Overloads Sub Add(Dome_Ht As Double, Dia As Double, Cyl_Ht As Double, Optional _Include_Cylinder As Boolean = True) Implements IMWFRSCh27Pt1Col.Add
        MyBase.Add(New A722_MWFRSCh27Pt1(Dome_Ht, Dia, Cyl_Ht, _Include_Cylinder))
    End Sub

    Function GetItem(Index As Integer) As IMWFRSCh27Pt1 Implements IMWFRSCh27Pt1Col.GetItem
        ' The list indexer throws ArgumentOutOfRangeException for an index outside the list.
        Return MyBase.Item(Index)
    End Function

    ''' <summary>
    ''' The two outputs are produced in a fixed order for each item, and both are appended to one
    ''' shared collection.
    ''' </summary>
    Public Function Generate_Output(Bldg_Panels As ClsPanel_Collection, Model3D As ClsModel3D) As ClsOutput_Collection Implements IMWFRSCh27Pt1Col.Generate_Output
        Dim Outp As New ClsOutput_Collection
        For Each MWFRS As A722_MWFRSCh27Pt1 In Me
            ' Validation is switched off so the location can change twice per item; it is switched
            ' back on at the end of each pass.
            ASCE.CCSettings.DisableValidation = True
            ASCE.CCSettings.SetCCLocationWithoutValidation("Roof & Wall")
            Outp.Add(MWFRS.Generate_Output(Bldg_Panels, Model3D))

            ' The elevated output runs with the location set to "Floor", after the normal output
            ' has run with "Roof & Wall".
            ASCE.CCSettings.SetCCLocationWithoutValidation("Floor")
            Outp.Add(MWFRS.Generate_Output_Elevated(Bldg_Panels, Model3D))

            ' The 3D model is set up after each item, using the output gathered so far, which
            ' includes earlier items.
            Model3D.Setup_3DModel(2, MWFRS.Wind_Direction, Outp.With, ASCE.Standard.MWFRSType)

            ASCE.CCSettings.DisableValidation = False
        Next

        ' A reaction summary is added only when the setting is "Detailed" or "Summary".
        If ASCE.Settings.ShowReacs.In({"Detailed", "Summary"}) Then Model3D.ReactionSummary(Outp.With)

        Return (Outp.With)

    End Function

End Class
