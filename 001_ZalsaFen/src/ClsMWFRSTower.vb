' Computes wind forces on trussed tower sections and reports them as two tables plus check-out
' lists. Generate_Output splits each tower at the shared elevation list into sections and computes
' gross and solid area for each one. It then gets a normal force from the force coefficient and
' round-member factor, and a diagonal force from the square-tower factor. Each value is appended
' to a set of parallel lists, which also receive an optional tornado debris row and a total row
' before they become table columns. The private helpers each re-read e from the tower, so their
' results depend only on that tower.
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.General

<Serializable>
Public Class ClsMWFRSTower
    ''' <summary>
    ''' Replaced by the collection passed to the constructor, so the inline New only matters if that
    ''' argument is Nothing.
    ''' </summary>
    Private Property Tower_Col As New ClsTower_Collection
    Sub New(_Tower_Col As ClsTower_Collection)
        Tower_Col = _Tower_Col
    End Sub

    ''' <summary>
    ''' Worked values for e = 0.2: Square gives 4*0.04 - 1.18 + 4 = 2.98, Triangular gives 0.136 -
    ''' 0.94 + 3.4 = 2.596. Any other Geometry leaves _Cf at the Double default of 0.
    ''' </summary>
    Private Function Calc_Cf(Tower As ClsTower, Optional ByRef Output As ClsOutput_Collection = Nothing) As Double
        'Returns Force Coefficient Cf
        'ASCE 7-22 Figure 29.5-1

        Dim e As Double = Calc_e(Tower)

        Dim _Cf As Double
        Select Case Tower.Geometry
            Case "Square"
                _Cf = 4 * e ^ 2 - 5.9 * e + 4
                ' Output is written only when a caller passes a collection; Generate_Output calls
                ' these helpers without one, so nothing is added from there.
                If Not Output Is Nothing Then Output.Add("Cf", $"Square Tower Force Coeff per {Ref.Ch29.Tower.Figure}: 4*e{Html.Superscript("2")} - 5.9*e+4", _Cf, "ENGLISH", PublicUnits.Unit.None.Places3)

            Case "Triangular"
                _Cf = 3.4 * e ^ 2 - 4.7 * e + 3.4
                If Not Output Is Nothing Then Output.Add("Cf", $"Triangle Tower Force Coeff per {Ref.Ch29.Tower.Figure}: 3.4*e{Html.Superscript("2")} - 4.7*e+3.4", _Cf, "ENGLISH", PublicUnits.Unit.None.Places3)

        End Select

        Return _Cf

    End Function
    ''' <summary>
    ''' Keys on Tower.Shape rather than Geometry. For e = 0.2 the factor is 0.51*0.04 + 0.57 =
    ''' 0.5904. The cap of 1 is only reached when e is above about 0.918.
    ''' </summary>
    Private Function Round_Fac(Tower As ClsTower, Optional ByRef Output As ClsOutput_Collection = Nothing) As Double

        Dim e As Double = Calc_e(Tower)

        Select Case Tower.Shape
            Case "Round"
                Round_Fac = 0.51 * e ^ 2 + 0.57
                If Round_Fac > 1 Then Round_Fac = 1
            Case Else
                Round_Fac = 1
        End Select

    End Function
    ''' <summary>
    ''' For a square tower with e = 0.2 the factor is 1 + 0.15 = 1.15. Any e above about 0.267 is
    ''' clipped to 1.2. Non-square geometries get 1, so Fd equals Fn for them.
    ''' </summary>
    Private Function Square_Diag_Fac(Tower As ClsTower, Optional ByRef Output As ClsOutput_Collection = Nothing) As Double

        Dim e As Double = Calc_e(Tower)

        Select Case Tower.Geometry
            Case "Square"
                Square_Diag_Fac = 1 + 0.75 * e
                If Square_Diag_Fac > 1.2 Then Square_Diag_Fac = 1.2
            Case Else
                Square_Diag_Fac = 1
        End Select

    End Function
    ''' <summary>
    ''' Every helper and the section loop call this, so one tower always yields the same e from its
    ''' SolidityRatio.Places4 value.
    ''' </summary>
    Private Function Calc_e(Tower As ClsTower, Optional ByRef Output As ClsOutput_Collection = Nothing) As Double
        'Returns e for Towers
        'e is the Solidity Ratio
        'ASCE 7-22 Section 29.5

        Calc_e = CDbl(Tower.SolidityRatio.Places4)
        If Not Output Is Nothing Then Output.Add("e", $"Solidity Ratio: Ratio of Solid Area to Gross Area", Calc_e, "ENGLISH", PublicUnits.Unit.None.Places3)

    End Function
    Function Generate_Output() As ClsOutput_Collection
        Generate_Output = New ClsOutput_Collection 'Get started with the Output class

        Tower_Col.CheckSolidity() 'Verify that all Tower Solidities are less than 0.29

        ' Parallel lists with one entry per table row; every branch below must add to each list in
        ' step or the columns will misalign. Most are List(Of Object) so the total row can hold
        ' text.
        Dim List_TopElev As New List(Of Object)
        Dim List_BotElev As New List(Of Object)
        Dim List_Top_Width As New List(Of Object)
        Dim List_Bot_Width As New List(Of Object)
        Dim List_e As New List(Of Object)
        Dim List_Geometry As New List(Of Object)
        Dim List_Shape As New List(Of Object)
        Dim List_Cf As New List(Of Object)
        Dim List_Round_Fac As New List(Of Object)
        Dim List_Square_Diag_Fac As New List(Of Object)
        Dim List_Qz As New List(Of Object)
        Dim List_Gz As New List(Of Object)
        Dim List_Kz As New List(Of Object)
        ' Kept as Double so the total row can be formed with Sum.
        Dim List_Ag As New List(Of Double)
        Dim List_Af As New List(Of Double)
        Dim List_Fn_N As New List(Of Double)
        Dim List_Fd_N As New List(Of Double)


        ' Inserts a blank entry and an empty line ahead of the tables when graphics are shown.
        If AnalysisMethods.ShowGraphics Then
            Generate_Output.AddBlank()
            Dim H As String = ""
            Generate_Output.AddLine(H, Nothing, Nothing, Nothing, Nothing)
        End If

        ' One elevation list shared by all towers, so sections of different towers break at the
        ' same elevations.
        Dim Elevs As List(Of Double) = ASCE.Settings.Elevs.ElevList(Tower_Col)

        For Each Tower As ClsTower In Tower_Col
            With Tower
                ' Computed once per tower, because they depend only on the tower and not on the
                ' section elevation.
                Dim _Cf As Double = Calc_Cf(Tower)
                Dim Round_Reduction_Factor As Double = Round_Fac(Tower)
                Dim Square_Diag_Factor As Double = Square_Diag_Fac(Tower)

                ' Each entry is the top of a section whose bottom is the next entry. Example:
                ' Elevs 100, 60, 20 with a tower from 20 to 100 gives sections 100-60 and 60-20. A
                ' tower from 20 to 60 fails the test at 100 and keeps only 60-20.
                For i As Integer = 0 To Elevs.Count - 2 'Common Elevs where any Elevation represents the Top Elevation for the Section
                    Dim Elev As Double = Elevs(i)
                    Dim ElevBot As Double = Elevs(i + 1)
                    If Elev <= Tower.TopElev AndAlso Elev > Tower.ElevBot Then
                        ' Uses the tower's overall top and bottom widths, so every section of a
                        ' tower gets the same average width. Example: widths 4 and 8 give 6, the
                        ' 100-60 section gives Ag = 240, and e = 0.2 gives Af = 48.
                        Dim Width_Avg As Double = 0.5 * (.TopWidth.Feet + .BotWidth.Feet)
                        Dim Ag As Double = Width_Avg * (Elev - ElevBot)
                        Dim e As Double = Calc_e(Tower)
                        Dim Af As Double = Ag * e
                        Dim Gz As Double = ASCE.Standard.G
                        Dim z_ As Double = ASCE.Standard.Kz(, , Elev)
                        Dim qz_ As Double = ASCE.Standard.Qz(, Elev)

                        ' Force is evaluated at the section's top elevation with coefficient
                        ' Cf*Cr; Fd scales it by Cd.
                        Dim Fn As Parameter = ASCE.Standard.ForceOther(Elev, _Cf * Round_Reduction_Factor, Af)
                        Dim Fd As Double = Fn * Square_Diag_Factor

                        List_Top_Width.Add(.TopWidth.Feet.Value)
                        List_Bot_Width.Add(.BotWidth.Feet.Value)
                        List_Ag.Add(Ag)
                        List_Af.Add(Af)
                        List_e.Add(e)
                        List_Geometry.Add(.Geometry)
                        List_Shape.Add(.Shape)
                        List_Cf.Add(_Cf)
                        List_Round_Fac.Add(Round_Reduction_Factor)
                        List_Square_Diag_Fac.Add(Square_Diag_Factor)
                        List_Qz.Add(qz_)
                        List_Gz.Add(Gz)
                        List_Kz.Add(z_)

                        List_TopElev.Add(Elev)
                        List_BotElev.Add(ElevBot)

                        List_Fn_N.Add(Fn)
                        List_Fd_N.Add(Fd)
                    End If
                Next
            End With
        Next

        ' The debris row uses half the highest section top (mid-height), capped at 50, for both top and bottom
        ' elevation. Its area is 40 with e = 1, so all of it counts as solid. Cf is 1 and Cd is 1,
        ' which makes Fd equal to Fn.
        If ASCE.Standard.UseTornadoLoads Then

            ' Example: a highest top of 100 gives min(50, 50) = 50, while a highest top of 60
            ' gives 30.
            Dim Debris_Elev As Double = Math.Min(0.5 * List_MaxAbsolute(List_TopElev.ToListOfDouble), 50)

            Dim Area As Double = 40
            Dim Ag As Double = Area
            Dim Af As Double = Area
            Dim Round_Reduction_Factor As Double = 1
            Dim Square_Diag_Factor As Double = 1
            Dim Gz As Double = ASCE.Standard.G
            Dim z_ As Double = ASCE.Standard.Kz(, , Debris_Elev)
            Dim qz_ As Double = ASCE.Standard.Qz(, Debris_Elev)

            Dim Fn As Parameter = ASCE.Standard.ForceOther(Debris_Elev, Round_Reduction_Factor * Square_Diag_Factor, Af)
            Dim Fd As Double = Fn * Square_Diag_Factor

            ' Widths are 0 because the debris area is a fixed 40 rather than derived from width
            ' and height.
            List_TopElev.Add(Debris_Elev)
            List_BotElev.Add(Debris_Elev)
            List_Top_Width.Add(0)
            List_Bot_Width.Add(0)
            List_Ag.Add(Ag)
            List_Af.Add(Af)
            List_e.Add(1)
            List_Geometry.Add("Debris")
            List_Shape.Add("FLAT")
            List_Cf.Add(Round_Reduction_Factor)
            List_Round_Fac.Add(Round_Reduction_Factor)
            List_Square_Diag_Fac.Add(Square_Diag_Factor)
            List_Qz.Add(qz_)
            List_Gz.Add(Gz)
            List_Kz.Add(z_)

            List_Fn_N.Add(Fn)
            List_Fd_N.Add(Fd)
        End If

        ' Each Sum runs before its Add, so the total covers all section rows plus any debris row,
        ' not itself.
        List_TopElev.Add("Total")
        List_BotElev.Add("")
        List_Top_Width.Add("")
        List_Bot_Width.Add("")
        List_Ag.Add(List_Ag.Sum)
        List_Af.Add(List_Af.Sum)
        List_Fn_N.Add(List_Fn_N.Sum)
        List_Fd_N.Add(List_Fd_N.Sum)
        List_e.Add("")
        List_Geometry.Add("")
        List_Shape.Add("")
        List_Cf.Add("")
        List_Round_Fac.Add("")
        List_Square_Diag_Fac.Add("")
        List_Qz.Add("")
        List_Gz.Add("")
        List_Kz.Add("")

        ' Table 0 lists the section geometry and areas.
        Dim Table_Part_1 As New ClsTableData(Me, 0, $"MWFRS Tower {ASCE.Standard.WindLoadType} Loads", $"MWFRS Trussed Tower {ASCE.Standard.WindLoadType} Pressures per {Ref.Ch29.Tower.Figure}", ASCE.Standard.LoadFac_String)
        With Table_Part_1
            .Cols.AddCol("Top", "Elev", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_TopElev)
            .Cols.AddCol("Bot", "Elev", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_BotElev)
            .Cols.AddCol("Top", "Width", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_Top_Width)
            .Cols.AddCol("Bot", "Width", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_Bot_Width)
            .Cols.AddCol("Geometry", "", PublicUnits.Unit.String, Justify_Num:=2, Rows:=List_Geometry)
            .Cols.AddCol("Shape", "", PublicUnits.Unit.String, Justify_Num:=2, Rows:=List_Shape)
            .Cols.AddCol("e", "", PublicUnits.Unit.None.Places2, Justify_Num:=2, Rows:=List_e)
            .Cols.AddDouble("Ag", "", PublicUnits.Unit.Area.Ft_m_2place, List_Ag)
            .Cols.AddDouble("Af", "", PublicUnits.Unit.Area.Ft_m_2place, List_Af)

            Generate_Output.Add(.Output)

        End With

        Dim Geo As New List(Of String) 'Tower Forces
        ' Count - 2 is the last index before the total row, so Geo gets one label per section or
        ' debris row and no label for the total. A label looks like Top=100.00|Bot=60.00.
        Dim Section_Rows As Integer = List_TopElev.Count - 2
        For i As Integer = 0 To Section_Rows
            Geo.Add($"Top={Format(List_TopElev(i), "0.00")}|Bot={Format(List_BotElev(i), "0.00")}")
        Next
        ' The Tornado prefix keeps keys for tornado loading apart from those for ordinary wind
        ' loading.
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Ag", Geo, List_Ag)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Af", Geo, List_Af)

        ' Table 1 lists the force values. The Cr column appears only for round members, and the Cd
        ' and Fd columns only for square towers, although Fd is computed for every row.
        Dim Table_Part_2 As New ClsTableData(Me, 1, $"MWFRS Tower {ASCE.Standard.WindLoadType} Forces")
        With Table_Part_2
            .Cols.AddCol("Top", "Elev", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_TopElev)
            .Cols.AddCol("Bot", "Elev", PublicUnits.Unit.Length.Ft_m_3places, Justify_Num:=2, Rows:=List_BotElev)
            .Cols.AddCol("G", "", PublicUnits.Unit.None.Places3, Justify_Num:=2, Rows:=List_Gz)
            .Cols.AddCol("Kz", "", PublicUnits.Unit.None.Places3, Justify_Num:=2, Rows:=List_Kz)
            .Cols.AddCol("qz", "", PublicUnits.Unit.WindPress.Psf_KPa, Justify_Num:=2, Rows:=List_Qz)
            .Cols.AddCol("Cf", "", PublicUnits.Unit.None.Places3, Justify_Num:=2, Rows:=List_Cf)
            If Tower_Col.IsRound Then .Cols.AddCol("Cr", "", PublicUnits.Unit.None.Places3, Justify_Num:=2, Rows:=List_Round_Fac)
            .Cols.AddDouble("Fn", "Normal", PublicUnits.Unit.Force.Lb_N, List_Fn_N)
            If Tower_Col.IsSquare Then
                .Cols.AddCol("Cd", "", PublicUnits.Unit.None.Places3, Justify_Num:=2, Rows:=List_Square_Diag_Fac)
                .Cols.AddDouble("Fd", "Diag", PublicUnits.Unit.Force.Lb_N, List_Fd_N)

                ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Cd", Geo, List_Square_Diag_Fac)
                ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fd", Geo, List_Fd_N)
            End If

            .Notes.AddLine("Notes:")
            .Notes.AddLine($"  Ag = Gross Area of Tower Face:  0.5*(Top_Width+Bot_Width)*(Top_Elev-Bot_Elev)")
            .Notes.AddLine($"  Af = Projected Solid Area of Tower Face:  Ag•e")
            .Notes.AddLine($"  G  = Gust Factor ")
            .Notes.AddLine($"  Kz = Is based upon top elevation of each section.  ")
            .Notes.AddLine($"  qz = {ASCE.Standard.Qz.Description}")
            .Notes.AddLine($"  Cf = Force Coefficient per {Ref.Ch29.Tower.Figure}")
            If Tower_Col.IsRound Then
                .Notes.AddLine($"  Cr = Round Member Reduction Factor:  0.51•e{Html.Subscript("2")} + 0.57 but not > 1 {Ref.Ch29.Tower.Figure.Brackets}")
            Else
                .Notes.AddLine($"  Cr = Round Member Reduction Factor is not applicable, use 1 {Ref.Ch29.Tower.Figure.Brackets}")
            End If

            ' ForceOther is called with zeros only to obtain its Description text, labelled with
            ' Cf*Cr and Af.
            .Notes.AddLine($"  Fn = {ASCE.Standard.ForceOther(0, 0, 0, False, "", "Cf*Cr", "Af").Description}")

            If Tower_Col.IsSquare Then
                .Notes.AddLine($"  Cd = Diagonal Load Factor for Square Tower: 1+0.75e  but not > 1.2 {Ref.Ch29.Tower.Figure.Brackets}")
                .Notes.AddLine($"  Fd = Force on Square Tower Acting on Diagonal:  Fn • Cd {Ref.Ch29.Tower.Figure.Brackets}")
            End If

            .Notes.AddLine("• Wind on appurtenances shall use appropriate force coefficients for those elements")
            .Notes.AddLine("• Loads due to ice accretion as described in Ch 10 shall be accounted for in design.")

            ' Notes describe the debris row added earlier under the same condition.
            If ASCE.Standard.UseTornadoLoads Then
                .Notes.AddLine($"• Tornado Loads per {Ref.Ch32.TowerRef} requires that tower be designed for an additional {PublicUnits.Unit.Area.Ft_m_2place.SendStrToForm(40, True)} of")
                .Notes.AddLine($"  projected surface area of clinging debris at midheight of the structure or {PublicUnits.Unit.Length.Ft_m_3places.SendStrToForm(50, True)}, whichever is less.")
            End If

            Generate_Output.Add(.Output)

        End With

        ' These check-out lists apply to every tower type, unlike Cd and Fd, which are added only
        ' for square towers.
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}G", Geo, List_Gz)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Kz", Geo, List_Kz)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}qz", Geo, List_Qz)
        ASCE.Standard.CheckOut.AddLists($"{ASCE.Standard.Tornado}Fn", Geo, List_Fn_N)

    End Function

End Class
