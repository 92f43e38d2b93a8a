' Checks a guy lug attached to a stack and builds the report text for it. The checks run once when
' the guy system is symmetrical, and otherwise once per guy in the set. For each guy, Analysis
' takes the set's maximum cable tension and that guy's ideal angle and splits them into horizontal
' and vertical loads. It derives allowable stresses from the material's yield at the hot
' temperature and passes these to Analysis_Single or Analysis_Double for the lug body. When
' stack-termination hardware is set, it then checks pin, crotch and jaw clearances, bearing, shear
' tearout and turnbuckle or shackle capacity. Each check is recorded in the shared worstcase
' collection, whose largest ratio sets the guy's PASS/FAIL header and its CheckOut row; a prior
' getWorstResult call can force every header to FAIL.
Imports MathNet.Numerics.Distributions
Imports System.ComponentModel
Imports System.Security.Claims
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Geometry
Imports ZalsaDex.General
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.PublicUnits.Unit


Partial Public Class ClsGuyLug
    Inherits StackAttachDiscrete
    Implements IUserInput



    ''' <summary>
    ''' Returns the full HTML-style report for every checked guy and appends one row per guy to
    ''' CheckOut, keyed by riser name, lug type and elevation (plus orientation when the system is
    ''' not symmetrical), with the worst ratio to three decimals. ASD selects the allowable-stress
    ''' factors; when it is False, every factor is 1.5 times its ASD value.
    ''' </summary>
    Public Function Analysis(_GuySet As ClsGuySet, FEA As ClsRisFEA, ASD As Boolean, ByRef CheckOut As ClsCheckOutput_Collection) As ClsOutput_Collection
        Dim GuyLugText As New ClsOutput_Collection
        Dim analysis_text As New ClsOutput_Collection
        'Set guyset so we can use it later in GuySet Analysis text
        GuySet = _GuySet
        'If no Guy Lug , return nothing
        If GuyLugType = "Single" Then
            ' A lug thickness within 0.0001 of zero means no lug is defined, so an empty
            ' collection is returned and CheckOut is left untouched. A GuyLugType other than
            ' "Single" or "Double" skips both tests and runs the analysis anyway.
            If LugThkSingle.IsZero(0.0001) Then Return analysis_text
        ElseIf GuyLugType = "Double" Then
            If LugThk_Bt.IsZero(0.0001) Then Return analysis_text
        End If

        'Clear Worstcase
        worstcase.Clear()
        'Step 1: Do Analysis on Single Guy Lug
        Dim nums As Integer = If(Riser.GuySys.Symmetrical, 1, GuySet.GuysPerSet)
        ' nums is 1 for a symmetrical system, so only index 0 of AngIdeal, ElevAct and the DM set
        ' is read. Otherwise each guy in the set gets its own report section and CheckOut row.
        For count As Integer = 0 To nums - 1
            worstcase.Clear()
            'Add text
            If GuyLugType = "Single" Then
                GuyLugText.AddImage("GuyLug_Single", 350, HorizontalAlignment.Center)
            Else
                GuyLugText.AddImage("GuyLug_Double", 350, HorizontalAlignment.Center)
            End If
            If GuyLugType = "Single" Then
                GuyLugText.Add(InputParameters_Single())
            Else
                GuyLugText.Add(InputParameters_Double())
            End If
            GuyLugText.AddBlank()

            'Get Loads
            Dim theta As New Units.Angular(Me, Symbol:="θ", Description:="Cable Angle to Horizontal",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Angular.From.Degrees(GuySet.AngIdeal(count) * 180.0 / Math.PI)}
            ' The cosine and sine are plain numbers held in the Degrees slot of an Angular, and Hh
            ' and Hv read them back through .Degrees. Example: AngIdeal of 0.7854 rad gives θ =
            ' 45°, cos = sin ≈ 0.7071, so Pu = 10 kips gives Hh ≈ Hv ≈ 7.07 kips.
            Dim cos_theta As New Units.Angular(Me, Symbol:="cos(θ)", Description:="cosine angle",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Angular.From.Degrees(Math.Cos(theta.Degrees * Math.PI / 180))}
            Dim sin_theta As New Units.Angular(Me, Symbol:="sin(θ)",
                                           Description:="sine angle", Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Angular.From.Degrees(Math.Sin(theta.Degrees * Math.PI / 180))}
            ' Pu comes from the set's MaxTension.Max and not from the guy index. Every guy's pass
            ' therefore uses the same tension, and only the angle (and so the Hh/Hv split) changes
            ' between guys.
            Dim Pu As New Units.Force(Me, Symbol:=Html.Subscript("P", "Max"), Description:="Maximum Cable Tensile Load",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Force.From.Kips(GuySet.MaxTension.Max), .SetDefaultKipKN = True}
            Dim Hv As New Units.Force(Me, Symbol:=Html.Subscript("H", "v"), Description:=$"Vertical Load: {Pu}•{sin_theta}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Force.From.Kips(Pu.Kips * sin_theta.Degrees), .SetDefaultKipKN = True}
            Dim Hh As New Units.Force(Me, Symbol:=Html.Subscript("H", "h"), Description:=$"Horizontal Load: {Pu}•{cos_theta}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Force.From.Kips(Pu.Kips * cos_theta.Degrees), .SetDefaultKipKN = True}
            GuyLugText.AddLine("Loads:", FontStyle:=HTMLFontStyle.Bold)
            GuyLugText.AddEntries2Col({Pu, theta, Hh, Hv})
            GuyLugText.AddBlank()


            'Get Material Properties
            Dim Temp As Double = FEA.RisElems.GetTemperatureHot(Elevation)
            ' A blank material, or one still reading "Specify", is replaced by the element
            ' material at the lug elevation. This assigns the Material field, so the choice
            ' persists after this call.
            If Material = Nothing OrElse Material.Contains("Specify") Then
                Material = FEA.RisElems.GetMaterial(Elevation)
            End If
            'Show Material Properties
            Dim matpropRow As MaterialPropertyRow = MaterialPropertiesMaster.GetMaterial(Material).PropertiesAtTemperature(Temp)
            ' Yield stress is read from the material table at the hot temperature for the lug
            ' elevation, so all allowables below fall as the temperature rises.
            Dim Fy As New Units.Stress(Me, Symbol:=Html.Subscript("F", "y"), Description:="Yield Stress @ Temperature",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(matpropRow.YieldStress)}
            'Check for thermal difference
            Dim elem As ClsRisElem = FEA.RisElems.FindElem(GuySet.ElevAct(count))
            ' Example: with Fy = 36 ksi under ASD, Ft = 21.6, Fv = 14.4, Fb = 23.76 and Fbr = 36
            ' ksi. Without ASD these become 32.4, 21.6, 35.64 and 54 ksi.
            Dim Ft As New Units.Stress(Me, Symbol:=Html.Subscript("F", "t"), Description:=$"Allow Tensile Stress: {If(ASD, "0.6", "0.9")}•{Fy}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(If(ASD, 0.6, 0.9) * Fy.KSI)}
            Dim Fv As New Units.Stress(Me, Symbol:=Html.Subscript("F", "v"), Description:=$"Allow Shear Stress: {If(ASD, "0.4", "0.6")}•{Fy}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(If(ASD, 0.4, 0.6) * Fy.KSI)}
            Dim Fb As New Units.Stress(Me, Symbol:=Html.Subscript("F", "b"), Description:=$"Allow Bending Stress: {If(ASD, "0.66", "0.99")}•{Fy}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(If(ASD, 0.66, 0.99) * Fy.KSI)}
            Dim Fbr As New Units.Stress(Me, Symbol:=Html.Subscript("F", "br"), Description:=$"Allow Bearing Stress: {If(ASD, $"{Fy}", $"1.5•{Fy}")}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(If(ASD, Fy.KSI, 1.5 * Fy.KSI))}
            ' The weld allowable scales the weld metal strength Fuw and not Fy, so it does not
            ' change with the plate material or the temperature.
            Dim Fw As New Units.Stress(Me, Symbol:=Html.Subscript("F", "w"), Description:=$"Allow Weld stress: {If(ASD, "0.3", "0.45")}•{Me.Fuw}",
                                           Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(If(ASD, 0.3, 0.45) * Me.Fuw.KSI)}

            GuyLugText.AddLine($"Material Properties: ({Material} @ {Temperature.SendStrToForm(Temp, GlobalVars.UnitsGlobal, True)})", FontStyle:=HTMLFontStyle.Bold)
            GuyLugText.AddEntries2Col({Fy, Me.Fuw, Ft, Fv, Fb, Fbr, Fw})
            ' The note appears only when the lug material differs from the stack element material
            ' at that elevation, including after a user-specified material.
            If Not FEA.RisElems.GetMaterial(Elevation) = Material Then
                GuyLugText.AddLine("• Stresses due to differential thermal expansion between Guy Lug & Stack are not considered", Colors.Goldenrod)
            End If
            GuyLugText.AddBlank()

            'Single Lug Analysis
            If GuyLugType = "Single" Then
                ' The single and double helpers take the horizontal and vertical loads in opposite
                ' argument order, and the double helper gets no Fv or Ft.
                GuyLugText.Add(Analysis_Single(Hh, Hv, Fv, Ft, Fw, elem, Fb))
            ElseIf GuyLugType = "Double" Then
                GuyLugText.Add(Analysis_Double(Hv, Hh, Fb, Fw, elem))
            End If

            ' Hole, inside and jaw clearance limits come from the riser's guy-system settings, not
            ' from the lug, so every lug on the riser shares them.
            Dim guySettings As ClsSettings_Guy = Riser.GuySys.Settings
            'Check Guy Lug and Turnbuckle Clearance
            If GuySet.GuyHardware.StackTermination <> "" Then
                'Check Pin to Hole Clearance for Guy Lug and Pin
                Dim PinDiaTxt As New Units.Length(Me, Symbol:=Html.Subscript("S", "d"), Description:="Pin Diameter attached to Guy Lug",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(PinDia.Inches)}
                Dim HoleDiaTxt As New Units.Length(Me, Symbol:=Html.Subscript("H", "d"), Description:="Hole Diameter in Guy Lug",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(HoleDia_Hd)}
                ' Clearance is the hole diameter minus the pin diameter. Example: a 1.0625 in hole
                ' on a 1.0 in pin gives 0.0625 in.
                Dim HoleClearTxt As New Units.Length(Me, Symbol:=Html.Subscript("H", "clear"), Description:=$"Hole Clearance: {HoleDiaTxt}-{PinDiaTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(HoleDiaTxt.Inches - PinDiaTxt.Inches)}
                Dim HClearMinGuyLugTxt As New Units.Length(Me, Symbol:=Html.Subscript("H", "min"), Description:="Minimum Hole Clearance",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(guySettings.Hole_Min.Inches)}
                Dim HClearMaxGuyLugTxt As New Units.Length(Me, Symbol:=Html.Subscript("H", "max"), Description:="Maximum Allowed Hole Clearance",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(guySettings.Hole_Max.Inches)}
                ' The minimum check is inverted (required over actual) so that too small a
                ' clearance gives a ratio above 1. Example: Hole_Min 0.03125 over 0.0625 gives
                ' 0.500. The maximum check is actual over allowed.
                Dim RRMin_GuyLugTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "min"), Description:=$"Minimum Clearance: {HClearMinGuyLugTxt}/{HoleClearTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(guySettings.Hole_Min.Inches / HoleClearTxt.Inches)}
                Dim RRMax_GuyLugTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "max"), Description:=$"Maximum Clearance: {HoleClearTxt}/{HClearMaxGuyLugTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(HoleClearTxt.Inches / guySettings.Hole_Max.Inches)}
                GuyLugText.AddLine("Check Clearance between " & GuySet.GuyHardware.StackTermination & " Pin and Hole:", FontStyle:=HTMLFontStyle.Bold)
                GuyLugText.AddEntries2Col({PinDiaTxt, HoleDiaTxt, HoleClearTxt, HClearMinGuyLugTxt, HClearMaxGuyLugTxt, RRMin_GuyLugTxt, RRMax_GuyLugTxt})
                ' This clamp runs after the entries have been written, so the report shows the
                ' computed clearance while the worstcase records below receive 0.001 for a zero or
                ' negative clearance.
                If HoleClearTxt.Inches <= 0.0 Then HoleClearTxt.Inches.Value = 0.001
                GuyLugText.AddBlank()
                ' Each worstcase entry adds a row to this guy's table, and its ratio feeds
                ' FindMaxRatio, which sets PASS or FAIL.
                worstcase.AddMinDim("Pin Min Clearance", HoleClearTxt.Inches, guySettings.Hole_Min.Inches, Unit.Length.In_mm, 1)
                worstcase.AddMaxDim("Pin Max Clearance", HoleClearTxt.Inches, guySettings.Hole_Max.Inches, Unit.Length.In_mm, 1)

                'Check Inside clearance between Lug Pin and Radius
                Dim CrotchTxt As New Units.Length(Me, Symbol:="Crotch", Description:="Pin Center to Jaw Crotch",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(JawDepth.Inches)}
                ' Inside clearance is the depth from the pin centre to the jaw crotch minus the
                ' lug's outer radius, so the lug edge clears the clevis crotch.
                Dim ClearInTxt As New Units.Length(Me, Symbol:=Html.Subscript("C", "i"), Description:=$"Inside Clearance: Crotch-{Radius_R}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(JawDepth.Inches - Radius_R.Inches)}
                Dim ClearInMinTxt As New Units.Length(Me, Symbol:=Html.Subscript("C", "min"), Description:="Minimum Inside Clearance",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(guySettings.Inside_Clearance.Inches)}
                Dim RRMin_InsideTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "min"), Description:=$"Minimum Clearance: {ClearInMinTxt}/{ClearInTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(guySettings.Inside_Clearance.Inches / ClearInTxt.Inches)}

                GuyLugText.AddLine("Check Inside Clearance between " & GuySet.GuyHardware.StackTermination & " Clevis Jaw Crotch and Lug Radius:", FontStyle:=HTMLFontStyle.Bold)
                GuyLugText.AddEntries2Col({Radius_R, CrotchTxt, ClearInTxt, ClearInMinTxt, RRMin_InsideTxt})

                GuyLugText.AddBlank()
                worstcase.AddMinDim("Crotch Clearance", ClearInTxt.Inches, guySettings.Inside_Clearance.Inches, Unit.Length.In_mm, 1)

                'Check Jaw Width for Clearance
                GuyLugText.AddLine("Check " & GuySet.GuyHardware.StackTermination & " Clevis Jaw Width for Clearance:", FontStyle:=HTMLFontStyle.Bold)
                ' The total lug thickness is the base plate plus a pad on each face, and it must
                ' fit inside the clevis jaw width.
                Dim TotalLugThkTxt As New Units.Length(Me, Symbol:=Html.Subscript("T", "tot"), Description:=$"Total Lug Thickness:  {Bt}+2•{Pt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(Bt().Inches + 2 * Me.Pt.Inches)}
                Dim JawWidthTxt As New Units.Length(Me, Symbol:=Html.Subscript("J", "width"), Description:="Inside Width of Clevis Jaw",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(JawWidth.Inches)}
                ' A negative jaw clearance means the lug is thicker than the jaw opening, and the
                ' minimum ratio then turns negative.
                Dim JawClearTxt As New Units.Length(Me, Symbol:=Html.Subscript("J", "clear"), Description:=$"Jaw Clearance: {JawWidthTxt} - {TotalLugThkTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(JawWidth.Inches - TotalLugThkTxt.Inches)}
                Dim JawClearMinTxt As New Units.Length(Me, Symbol:=Html.Subscript("J", "min"), Description:="Minimum Required Jaw Clearance",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(guySettings.Jaw_Min.Inches)}
                Dim JawClearMaxTxt As New Units.Length(Me, Symbol:=Html.Subscript("J", "max"), Description:="Maximum Allowed Jaw Clearance",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Length.From.Inches(guySettings.Jaw_Max.Inches)}
                Dim RRMin_JawTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "min"), Description:=$"Minimum Clearance:  {JawClearMinTxt}/{JawClearTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(guySettings.Jaw_Min.Inches / JawClearTxt.Inches)}
                Dim RRMax_JawTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "max"), Description:=$"Maximum Clearance:  {JawClearTxt}/{JawClearMaxTxt}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(JawClearTxt.Inches / guySettings.Jaw_Max.Inches)}
                GuyLugText.AddEntries2Col({TotalLugThkTxt, JawWidthTxt, JawClearTxt, JawClearMinTxt, JawClearMaxTxt, RRMin_JawTxt, RRMax_JawTxt})

                ' Both jaw records are checked against the Jaw_Min and Jaw_Max settings, so a
                ' single guy can fail for too tight or too loose a fit.
                worstcase.AddMinDim("Jaw Min Clearance", JawWidth.Inches - TotalLugThkTxt, guySettings.Jaw_Min.Inches, Unit.Length.In_mm, 1)
                worstcase.AddMaxDim("Jaw Max Clearance", JawWidth.Inches - TotalLugThkTxt, guySettings.Jaw_Max.Inches, Unit.Length.In_mm, 1)
                GuyLugText.AddBlank()

                'Check Bearing Stress on Pin in Cable Clip
                GuyLugText.AddLine("Bearing Stress:", FontStyle:=HTMLFontStyle.Bold)
                ' The full cable tension bears on the pin diameter across the whole lug thickness.
                ' Example: Pu = 20 kips, pin 1.0 in, Bt 0.75 in, Pt 0.375 in gives 20/(1.0·1.5) ≈
                ' 13.33 ksi.
                Dim fbrPinGuyLug As New Units.Stress(Me, Symbol:=Html.Subscript("f", "br"), Description:=$"Bearing: {Pu}/[{PinDiaTxt}•({Bt}+2•{Pt})]",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(Pu.Kips / (PinDiaTxt.Inches * (Bt().Inches + 2 * Pt.Inches)))}
                Dim RRbrGuyLugBoltTxt As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "fbr"), Description:=$"Unity Ratio:  {fbrPinGuyLug}/{Fbr}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(fbrPinGuyLug.KSI / Fbr.KSI)}
                GuyLugText.AddEntries2Col({PinDiaTxt, fbrPinGuyLug, RRbrGuyLugBoltTxt})
                GuyLugText.AddBlank()

                worstcase.AddMaxStress("Bearing Stress", fbrPinGuyLug.KSI, Fbr.KSI, Unit.Stress.Ksi_Mpa.Places2, 1)

                'Check shear stress in pin
                Dim Asguylug As New Units.Area(Me, Symbol:=Html.Subscript("A", "s"), Description:=$"({Radius_R}-{HoleDiaTxt}/2)•{Bt}+({Pd}/2-{HoleDiaTxt}/2)•{Pt}•2",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Area.From.SquareInches((Radius_R.Inches - HoleDiaTxt.Inches / 2) * Bt().Inches + (Pd().Inches / 2 - HoleDiaTxt.Inches / 2) * Pt.Inches * 2)}
                ' As is the net ligament beyond the hole in the base plate plus both pads, and the
                ' load is shared by two shear planes. Example: R = 2, Hd = 1.0625, Bt = 0.75, Pd =
                ' 3, Pt = 0.375 gives As ≈ 1.828 in², so 20 kips gives ≈ 5.47 ksi.
                Dim fvGuyLugTxt As New Units.Stress(Me, Symbol:=Html.Subscript("f", "s"), Description:=$"Shear Tearout: {Pu}/(2•{Asguylug})",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Stress.From.KSI(Pu.Kips / (2 * Asguylug.SquareInches))}
                Dim RRfvguylug As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "fs"), Description:=$"Unity Ratio:  {fvGuyLugTxt}/{Fv}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(fvGuyLugTxt.KSI / Fv.KSI)}
                GuyLugText.AddLine("Shear Tearout:", FontStyle:=HTMLFontStyle.Bold)
                GuyLugText.AddEntries2Col({Asguylug, fvGuyLugTxt, RRfvguylug})
                GuyLugText.AddBlank()

                ' Tearout is compared with the shear allowable Fv, which is 0.4 or 0.6 of Fy at
                ' temperature.
                worstcase.AddMaxStress("Shear at Pin", fvGuyLugTxt.KSI, Fv.KSI, Unit.Stress.Ksi_Mpa.Places2, 1)

                ' The turnbuckle check runs only when the adjuster is exactly "Turnbuckle". Its
                ' capacity is read in kips and recorded with AddMinCap against Pu.
                If GuySet.GuyHardware.Adj = "Turnbuckle" Then
                    'Check Turnbuckle Capacity
                    Dim Pub As New Units.Force(Me, Symbol:=Html.Subscript("T", "Cap"), Description:="Turnbuckle Capacity",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Force.From.Kips(GuySet.GuyHardware.Adj_Capacity), .SetDefaultKipKN = True}
                    Dim RRpub As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "cap"), Description:=$"Turnbuckle Capacity: {Pu}/{Pub}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(Pu.Kips / Pub.Kips)}

                    GuyLugText.AddLine("Turnbuckle Capacity:", FontStyle:=HTMLFontStyle.Bold)
                    GuyLugText.AddEntries2Col({Pu, Pub, RRpub})
                    worstcase.AddMinCap(GuySet.GuyHardware.Adj & " Min Capacity", Pu.Kips, Pub.Kips, Unit.Force.Kip_KN, 1)
                    GuyLugText.AddBlank()
                End If

                ' The shackle capacity is stored in pounds and converted through
                ' Units.Force.From.Pounds, so the ratio Pu.Kips/Pus.Kips compares like units.
                If GuySet.GuyHardware.StackTermination = "Rope Clips" Then
                    'Check Shackle Capacity
                    Dim Pus As New Units.Force(Me, Symbol:=Html.Subscript("S", "cap"), Description:="Shackle Capacity",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Force.From.Pounds(GuySet.GuyHardware.Shackle.Capacity), .SetDefaultKipKN = True}
                    Dim RRPus As New Units.Unity(Me, Symbol:=Html.Subscript("UR", "cap"), Description:=$"Check Shackle Capacity: {Pu}/{Pus}",
                                               Sign:=Sign.Signed, parameter:="Analysis") With {.SetDefaultValue = Units.Unity.From.Places3(Pu.Kips / Pus.Kips)}

                    GuyLugText.AddLine("Shackle Capacity:", FontStyle:=HTMLFontStyle.Bold)
                    GuyLugText.AddEntries2Col({Pu, Pus, RRPus})

                    worstcase.AddMinCap("Shackle Min Capacity", Pu.Kips, Pus.Kips, Unit.Force.Kip_KN, 1)

                    GuyLugText.AddBlank()
                End If

            End If

            'Record Max Ratio for Checkoutput table
            Dim LugStr As String
            ' The elevation text is built from this guy's actual elevation and is shared by the
            ' header and the CheckOut key.
            LugStr = Unit.Elevation.Places3.SendStrToForm(GuySet.ElevAct(count), True, True)

            ' worstcase is cleared at the start of each guy's pass, so r and the table are
            ' taken from this guy's entries only.
            Dim r As Double = worstcase.FindMaxRatio
            ' A fail flag set earlier by getWorstResult overrides the ratio, so every guy reads
            ' FAIL. Otherwise a ratio of exactly 1.000 still passes.
            Dim testPass As String = If(ResultFailBool, "FAIL", If(r > 1, "FAIL", "PASS"))
            Dim LugStrShort As String = If(GuyLugType = "Single", "Single", "Double")
            Dim LugTxt As String
            ' The orientation is added only for non-symmetrical systems, which keeps the CheckOut
            ' keys distinct for guys at the same elevation.
            If Not Riser.GuySys.Symmetrical Then
                Dim num As Integer = GuySet.DM_Num
                ' The DM set is looked up by the guy set's DM_Num, and this guy's orientation by
                ' the loop index. The set is therefore expected to hold at least GuysPerSet items.
                Dim dmset As ClsDMSet = Riser.GuySys.DMSets.Item(num)
                Dim orien As Double = dmset.Item(count).Orientation
                LugTxt = $"Guy {LugStrShort} Lug @ Elev {LugStr} Orientation " & Unit.Angular.Degrees.Places0.SendStrToForm(orien, "ENGLISH", True)
                CheckOut.Add($"{Riser.Name.Trim}|Guy Lug {LugStrShort} @ {LugStr} & Orien = " & Unit.Angular.Degrees.Places0.SendStrToForm(orien, "ENGLISH", True), Format(r, "0.000"))
            Else
                LugTxt = $"Guy {LugStrShort} Lug @ Elev " & LugStr
                CheckOut.Add($"{Riser.Name.Trim}|Guy Lug {LugStrShort} @ " & LugStr, Format(r, "0.000"))
            End If

            ' The header carries testPass, so the section title shows this guy's verdict ahead of
            ' the detailed text.
            analysis_text.AddHdr(0, LugTxt, LugTxt, $"Guy {LugStrShort} Lug Analysis",
                             testPass, HorizontalAlignment.Center, Nothing, 12, HTMLFontStyle.Bold)
            analysis_text.AddBlank()
            analysis_text.Add(GuyLugText)
            ' Clearing here, after the text has been copied into analysis_text, lets the next
            ' guy's section start empty, because GuyLugText is reused across iterations.
            GuyLugText.Clear()

            'Add worstcase table
            analysis_text.AddTable(worstcase.Create_Table(1), True)
        Next


        ' When hardware is absent, each section holds only the loads, material and lug-body
        ' checks, plus a table of whatever those helpers recorded.
        Return analysis_text
    End Function

    ''' <summary>
    ''' Set only by getWorstResult and never reset in Analysis, so a True value carries into every
    ''' later Analysis call until getWorstResult is called again.
    ''' </summary>
    Private ResultFailBool As Boolean

    ''' <summary>
    ''' Must be called before Analysis to affect the verdicts. A MaxRatio above 1 forces FAIL, and 1
    ''' or below clears the flag.
    ''' </summary>
    Public Sub getWorstResult(MaxRatio As Double)
        ResultFailBool = MaxRatio > 1
    End Sub

End Class
