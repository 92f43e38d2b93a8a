' Computes horizontal and vertical wind forces on rooftop equipment for two directions, normal and
' parallel to the ridge, and writes each step to an output collection. Generate_Output loops over
' the directions. For each one it derives the equipment's projected areas and turns them into
' lateral and vertical factors by comparing them with bounds based on building size. It then
' passes the factors and areas to ASCE.Standard to form Fh and Fv. The private helpers read only
' the wrapped ClsRoofEquip, and they log rows only when an output collection is passed.
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits

<Serializable>
Public Class ClsMWFRSRoofEquip

    ''' <summary>
    ''' Holds the equipment and building dimensions used by every calculation; it is set once by the
    ''' constructor.
    ''' </summary>
    Private Property RoofEquip As ClsRoofEquip

    Sub New(_RoofEquip As ClsRoofEquip)
        RoofEquip = _RoofEquip
    End Sub

    Private Function Calc_Af(Wind_Direction As String, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        With RoofEquip
            ' Normal to the ridge the exposed face spans the equipment length Le, otherwise its
            ' width We; the height He is used in both cases.
            Select Case Wind_Direction
                Case "Normal to Ridge"
                    Calc_Af = .Le.Feet * .He.Feet
                    Output?.Add("Af", "Vertical Projected Area:  Le•he", Calc_Af, ENGLISH, Unit.Area.Ft_m_2place)
                Case Else
                    Calc_Af = .We.Feet * .He.Feet
                    Output?.Add("Af", "Vertical Projected Area:  We•he", Calc_Af, ENGLISH, Unit.Area.Ft_m_2place)
            End Select
        End With
    End Function
    Private Function Calc_Ar(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        With RoofEquip
            ' Plan area does not depend on wind direction, so both loop passes get the same value.
            Calc_Ar = .Le.Feet * .We.Feet
            Output?.Add("Ar", "Horizontal Projected Area:  Le•We", Calc_Ar, ENGLISH, Unit.Area.Ft_m_2place)
        End With
    End Function

    Private Function Calc_GCr_Lateral(Wind_Direction As String, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        ' Called without Output so the Af row already written by Generate_Output is not logged
        ' twice.
        Dim Af As Double = Calc_Af(Wind_Direction)

        With RoofEquip
            Dim Lower_Af As Double
            Dim B As Double
            Select Case Wind_Direction
                Case "Normal to Ridge"
                    B = .W.Feet
                    Output?.Add("B", "Width of Building Normal to Wind Direction", .W.Feet, ENGLISH, Unit.Length.Ft_m_3places)
                Case Else
                    B = .L.Feet
                    Output?.Add("B", "Width of Building Normal to Wind Direction", .L.Feet, ENGLISH, Unit.Length.Ft_m_3places)
            End Select
            ' The bounds scale with building face width B times height h. With B = 50 ft and h =
            ' 20 ft, an Af below 100 sq ft gives 1.9 and one above 1000 gives 1.0. An Af exactly
            ' equal to either bound falls into the interpolation branch.
            Lower_Af = 0.1 * B * .H.Feet
            Dim Upper_Af As Double = B * .H.Feet


            Output?.Add(.H)
            Dim Interpolated As Boolean = False
            If Af < Lower_Af Then
                Calc_GCr_Lateral = 1.9
            ElseIf Af > Upper_Af Then
                Calc_GCr_Lateral = 1.0
            Else
                Interpolated = True
                Calc_GCr_Lateral = Interpolate_LinLin(Lower_Af, Af, Upper_Af, 1.9, 1.0)
            End If

            ' The lower bound is always logged; the upper bound is logged only when interpolation
            ' used it.
            Output?.Add("Af_lwr", "Lower bound for Af interpolation (GCr = 1.9):  0.1•B•h", Lower_Af, ENGLISH, Unit.Area.Ft_m_2place)
            If Interpolated Then
                Output?.Add("Af_upr", "Upper bound for Af interpolation (GCr = 1.0):  B•h", Upper_Af, ENGLISH, Unit.Area.Ft_m_2place)
                Output?.Add("GCr_L", "Lateral Wind Factor, Interpolate between Af_lwr & Af_upr", Calc_GCr_Lateral, ENGLISH, Unit.None.Places3)
            Else
                If Af < Lower_Af Then
                    Output?.Add("GCr_L", "Lateral Wind Factor, Since Af < Af_Lwr use 1.9", Calc_GCr_Lateral, ENGLISH, Unit.None.Places3)
                Else
                    Output?.Add("GCr_L", "Lateral Wind Factor, Since Af > Af_Upr use 1.0", Calc_GCr_Lateral, ENGLISH, Unit.None.Places3)
                End If
            End If
        End With
    End Function
    Private Function Calc_GCr_Vertical(Wind_Direction As String, Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        ' Called without output for the same reason as in the lateral factor, so no duplicate Ar
        ' row appears.
        Dim Ar As Double = Calc_Ar()

        With RoofEquip
            Dim B, L As Double
            ' B and L swap with direction: normal to the ridge, B is the building width W;
            ' parallel to it, B is the length L.
            Select Case Wind_Direction
                Case "Normal to Ridge"
                    B = .W.Feet
                    L = .L.Feet
                Case Else
                    B = .L.Feet
                    L = .W.Feet
            End Select

            Output?.Add("B", "Width of Building Normal to Wind Direction", B, ENGLISH, Unit.Length.Ft_m_3places)
            Output?.Add("L", "Width of Building Parallel to Wind Direction", L, ENGLISH, Unit.Length.Ft_m_3places)

            ' For example, B = 40 ft and L = 60 ft give bounds of 240 and 2400 sq ft, so an Ar of
            ' 3000 yields 1.0 and an Ar of 200 yields 1.5.
            Dim Lower_Ar As Double = 0.1 * B * L
            Dim upper_Ar As Double = B * L
            Dim Interpolated As Boolean = False
            If Ar < Lower_Ar Then
                Calc_GCr_Vertical = 1.5
            ElseIf Ar > upper_Ar Then
                Calc_GCr_Vertical = 1.0
            Else
                Calc_GCr_Vertical = Interpolate_LinLin(Lower_Ar, Ar, upper_Ar, 1.5, 1.0)
                Interpolated = True
            End If

            Output?.Add("Ar_lwr", "Lower bound for Af interpolation (GCr=1.5):  0.1•B•L", Lower_Ar, ENGLISH, Unit.Area.Ft_m_2place)
            If Interpolated Then
                Output?.Add("Ar_upr", "Upper bound for Af interpolation (GCr=1.0):  B•L", upper_Ar, ENGLISH, Unit.Area.Ft_m_2place)
                Output?.Add("GCr_V", "Vertical Wind Factor, Interpolate between Af_lwr & Af_upr", Calc_GCr_Vertical, ENGLISH, Unit.None.Places3)
            Else
                If Ar < Lower_Ar Then
                    Output?.Add("GCr_V", "Vertical Wind Factor, Since Ar < Lower_Ar use 1.5", Calc_GCr_Vertical, ENGLISH, Unit.None.Places3)
                Else
                    Output?.Add("GCr_V", "Vertical Wind Factor, Since Ar > Upper_Ar use 1.0", Calc_GCr_Vertical, ENGLISH, Unit.None.Places3)
                End If
            End If
        End With
    End Function

    Public Function Generate_Output() As ClsOutput_Collection
        Generate_Output = New ClsOutput_Collection
        Dim WindDirections As New List(Of Object) From {"Normal to Ridge", "Parallel to Ridge"}

        With RoofEquip
            ' Buildings taller than 60 ft get an extra note from the standard ahead of the
            ' direction blocks.
            If .H.Feet > 60 Then ASCE.Standard.RoofHGreaterThan60(Generate_Output)
        End With
        Generate_Output.AddBlank()

        For Each Wind_Direction In WindDirections
            Generate_Output.AddHdr(1, $"{ASCE.Standard.WindLoadType} {Wind_Direction}",
                                   $"Rooftop Equipment on Building Per {Ref.Ch29.RoofTopEquip.Ref} - {ASCE.Standard.WindLoadType} {Wind_Direction}")
            ' Output is passed here so each area and factor row appears under this direction's
            ' header, in the order it is computed.
            Dim Af As Double = Calc_Af(Wind_Direction, Generate_Output)
            Dim Ar As Double = Calc_Ar(Generate_Output)
            Dim GCr_Lat As Double = Calc_GCr_Lateral(Wind_Direction, Generate_Output)
            Dim GCr_Vert As Double = Calc_GCr_Vertical(Wind_Direction, Generate_Output)

            ' The Boolean marks the vertical case: False for the lateral Fh built from GCr_L and
            ' Af, True for Fv built from GCr_V and Ar. The strings name the result and its inputs
            ' in the output.
            Dim Fh As Parameter = ASCE.Standard.ForceRoofTopEquip(GCr_Lat, Af, False, "Fh", "GCr_L", "Af")
            Generate_Output.AddBlank()
            Generate_Output.Add(Fh)
            Dim Fv As Parameter = ASCE.Standard.ForceRoofTopEquip(GCr_Vert, Ar, True, "Fv", "GCr_V", "Ar")
            Generate_Output.Add(Fv)
            ASCE.Standard.FvOutput(Generate_Output, Fv)


            Generate_Output.AddBlank()
            ' Keys join direction and quantity, for example "Normal to Ridge|Af", so the two
            ' passes are stored under distinct keys.
            ASCE.Standard.CheckOut.Add(Wind_Direction + "|Af", Af)
            ASCE.Standard.CheckOut.Add(Wind_Direction + "|Ar", Ar)
            ASCE.Standard.CheckOut.Add(Wind_Direction + "|GCr_l", GCr_Lat)
            ASCE.Standard.CheckOut.Add(Wind_Direction + "|Fh", Fh.Value)

            ASCE.Standard.FvCheckOut(Wind_Direction, GCr_Vert, Fv.Value)

        Next

    End Function

End Class
