' Holds a riser's internal pressure zones top-down, checks them against the riser's floor, finds
' the zone covering a given elevation, and reports both the raw input and the pressure stress
' check for one load combination. Each zone runs from its own Elevation down to the next item's
' Elevation, or to 0 for the last item, so Validate and Find_Press depend on items being stored in
' descending order, which Validate checks through ElevationHelper. PressureStress works per finite
' element rather than per zone, reading each element's own pressure. It passes every element's
' governing ratio to the caller's worst-stress collection at the same index.
Imports System.Windows

Imports MathNet.Numerics

<Serializable>
Public Class ClsPressure_Collection
    Inherits WPFNotificationsCollectionBaseRiser(Of ClsPressure)
    Implements IUserInputs, IInputEcho

#Region "New, Validate, Edit, & FileIO Sub-Routines"

#Region "Validate-IUserInputs"

    ''' <summary>
    ''' Rebuilds every warning from scratch. Example: floor at 30, zones at 100 (pressure 5) and 20
    ''' (pressure 0). The first zone spans 100 to 20, so it gets both the straddle warning and the
    ''' below-floor warning. The second spans 20 to 0, lies wholly below the floor with zero
    ''' pressure and gets none.
    ''' </summary>
    Public Overrides Sub Validate()
        ' Both clears run before any check, so warnings from an earlier pass do not survive once
        ' the data is corrected.
        ClearErrorsAll()
        ClearSubCollectionErrorsAll()

        'Validate Elevation Field
        ElevationHelper.ValidateElevationsDescending(Of ClsPressure)(Me, "Elevation")


        'If the Riser has a floor then there should not be any pressure below the floor; therefore, show a warning if there is pressure below the floor.
        If Riser()?.Floor?.IsFloor Then
            ' The loop runs only when Riser()?.Floor?.IsFloor is True; a missing riser or floor
            ' yields Nothing, which If treats as False.
            For x = 0 To Count - 1
                Dim top = Item(x).Elevation
                ' A zone's bottom is the next item's Elevation; the last item always reaches down
                ' to 0.
                Dim bot = If(x = Count - 1, 0, Item(x + 1).Elevation)

                ' Both comparisons are strict, so a floor exactly on a zone boundary raises no
                ' straddle warning.
                If Riser().Floor.Elevation > bot AndAlso Riser().Floor.Elevation < top Then
                    'warning sign
                    Item(x).AddCollectionError("Elevation", $"Pressure zone should not straddle the floor, add a pressure at Elevation {Riser().Floor.Elevation.ToString_LenBig}.", Severity.Warning)
                End If

                ' Non-zero pressure below the floor takes precedence. Only otherwise is a zone
                ' reaching above the floor with pressure within 0.0001 of zero flagged.
                If Riser().Floor.Elevation > bot AndAlso Item(x).Pressure.IsNotZero Then
                    'pressure is in an area below the floor
                    Item(x).AddCollectionError("Elevation", $"There should not be any pressure below the floor, which is at Elevation {Riser().Floor.Elevation.ToString_LenBig}.", Severity.Warning)
                ElseIf Riser().Floor.Elevation < top AndAlso Item(x).Pressure.IsZero(0.0001) Then
                    'pressure is not in an area above the floor
                    Item(x).AddCollectionError("Elevation", $"There should be pressure above the floor, which is at Elevation {Riser().Floor.Elevation.ToString_LenBig}.", Severity.Warning)
                End If
            Next
        End If


        ' Raised after the checks so anything bound to the save state re-reads it with the new
        ' errors.
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub

#End Region

#Region "Edit-IUserInputs"

    Public Overrides Function Edit() As Boolean Implements IUserInputs.Edit
        Return WPFUserInputDG.Edit(Me, "Stack Pressure", 725, 500)
    End Function

#End Region

#Region "FileIO-IFileIO"

    Public Sub FileIO(prefix As String)

        ' The extraction-range call runs on the whole collection before the per-item I/O, whose
        ' keys start with prefix & "_Pressure_".
        ValretroFileIO.FileIOExtractionRangeSingle(Me)
        ValretroFileIO.FileIOCollection(Of ClsPressure)(Me, prefix & "_Pressure_", "Count", "_")

    End Sub

#End Region

#End Region

#Region " Functions and Subroutines "

#Region "Find_Press Function"
    ''' <summary>
    ''' Returns the first zone, top-down, whose band contains Elev. With zones at 100, 50 and 20:
    ''' Elev 30 returns the 50 zone. Elev 50 is snapped to the first band's bottom, fails that
    ''' band's strict range test, then matches the 50 zone's top, so a boundary belongs to the zone
    ''' starting there. Elev 0 returns the 20 zone through the base check.
    ''' </summary>
    Public Function Find_Press(Elev As Double) As ClsPressure
        'Purpose: This function returns the pressure for a
        '   particular elevation

        Dim elements As ClsPressure

        Dim x As Integer
        For x = 0 To Count - 1
            elements = Item(x)
            Dim elTop As Double, elbot As Double

            elTop = elements.Elevation
            elbot = If(x + 1 > Count - 1, 0, Item(x + 1).Elevation)

            'Determine if element Values match input elevations
            If ElevMatch(Elev, elbot) Then Elev = elbot
            ' When ElevMatch pairs Elev with elbot, Elev is snapped to elbot first, so a value on
            ' the bottom boundary is left for the next zone.
            If ElevMatch(Elev, elTop) Then Return elements

            'Return element if it is in range and does not match one of the boundaries
            If Elev < elTop And Elev > elbot And Not ElevMatch(Elev, elbot) Then Return elements

            'Return element if Elevation is zero (Base of Structure)
            If Elev.IsZero(0.0001) And elbot.IsZero(0.0001) Then Return elements

        Next

        ' Elevations above the top zone or below 0 fall through to an empty ClsPressure, not
        ' Nothing.
        Return New ClsPressure 'Pressure not found

    End Function
#End Region

#Region " Input Echo Function "
    ''' <summary>
    ''' The four lists come from the same enumeration in collection order, so each row pairs one
    ''' zone's elevation, pressure and both joint efficiencies.
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        ' Create List of Elevation, Pressure, & Joint Efficiencies
        Dim elev As New List(Of Double)(From pressure In Me Select pressure.Elevation)
        Dim pres As New List(Of Double)(From pressure In Me Select pressure.Pressure)
        Dim circ As New List(Of Double)(From pressure In Me Select pressure.Circ_Joint_Eff)
        Dim lng As New List(Of Double)(From pressure In Me Select pressure.Long_Joint_Eff)

        Dim Name As String = $"{Riser.RiserType}Internal Pressure"

        ' Return Output Collection
        Dim TableData As New Reports.Add.ClsTableData(Me, TOCLevel, Name)
        TableData.Cols.AddDouble("Elevation", "", Unit.Elevation.Places3, elev)
        TableData.Cols.AddDouble("Pressure", "", Unit.Stress.Psi_KPa, pres)
        TableData.Cols.AddDouble("Joint Eff Circum", "", Unit.None.Places2, circ)
        TableData.Cols.AddDouble("Joint Eff Longitudinal", "", Unit.None.Places2, lng)

        TableData.Notes.AddLine("It is recommended that a complete pressure vessel design be performed using")
        TableData.Notes.AddLine("a pressure vessel code.  ValretroStack only checks hoop and longitudinal stresses")
        TableData.Notes.AddLine("and combines wind/seismic, dead loads, and thermal.")


        Return TableData.Output
    End Function
#End Region

#Region "Predicate Functions"

#Region "IsPressure-Function"
    Public Function IsPressure() As Boolean
        'Purpose:   This function returns true if at least one Pressure.Pressure is not zero
        Return Me.Any(Function(pressure) pressure.Pressure.IsNotZero)
    End Function
#End Region

#End Region

#Region "Pressure_Stress"
    ''' <summary>
    ''' fa, fb and WorstRisStresses are indexed by element position JX, so each needs at least
    ''' FEA.RisElems.Count entries. The pressure load factor from Combo scales only the pressure
    ''' terms; fa and fb are used as passed.
    ''' </summary>
    Public Function PressureStress(TOCLevel As Integer, RiserType As String, FEA As ClsRisFEA, Combo As ClsLoadCombo, fa As List(Of Double), fb As List(Of Double), ByRef WorstRisStresses As ClsWorstRisStress_Collection) As ClsOutput_Collection
        Dim Fac = Combo.Load_Factors.Get_Factor("Pressure")

        ' Set List Declarations
        Dim fpl As New List(Of Object),
            fpc As New List(Of Object),
            Long_Ratio As New List(Of Object),
            Circ_Ratio As New List(Of Object),
            PassLst As New List(Of Object),
            PerAllowable As New List(Of String),
            ElTopLst As New List(Of Object),
            ElBotLst As New List(Of Object),
            AxBend As New List(Of Object),
            AllowStr As New List(Of Object),
            JECLst As New List(Of Object),
            JELLst As New List(Of Object)


        For JX As Integer = 0 To FEA.RisElems.Count - 1 ' Loop Over Each Element
            Dim element = FEA.RisElems(JX)
            Dim Eltop As Double = FEA.RisElems.El(JX)
            Dim Elbot As Double = FEA.RisElems.ElBot(element)
            Dim Thick = element.Thick(FEA.Config.Corroded)
            Dim OD = element.OD
            ElTopLst.Add(Eltop)
            ElBotLst.Add(Elbot)
            JECLst.Add(element.Circ_Joint_Eff)
            JELLst.Add(element.Long_Joint_Eff)

            Dim PCirc As Double, PLong As Double
            Dim tension As Double
            ' Example with Fac 1, Press 50, OD 10, Thick 0.5 and both efficiencies 1: PCirc =
            ' 50*(60-0.2)/(2*0.5) = 2990 and PLong = 50*(60+0.3)/0.5 = 6030. Zero-pressure
            ' elements skip the division and contribute 0.
            If element.Press.IsNotZero Then
                'Calculate Pressure Stresses (ASME VIII D1 UG-27)
                PCirc = Fac * element.Press * (OD * 12 / 2 - 0.4 * Thick) / (2 * element.Circ_Joint_Eff * Thick)
                PLong = Fac * element.Press * (OD * 12 / 2 + 0.6 * Thick) / (element.Long_Joint_Eff * Thick)
                ' Only the report lists are divided by 1000; PCirc and PLong stay unscaled for the
                ' ratios.
                fpl.Add(PCirc / 1000)
                fpc.Add(PLong / 1000)
            Else
                PCirc = 0
                PLong = 0
                fpl.Add(PCirc)
                fpc.Add(PLong)
            End If
            ' With zero pressure, fa 3000 and fb 1000, tension is -2000.
            tension = (PCirc + fb(JX) - fa(JX)) ' allow for some compression due to axial and bending

            ' Calculate Ratio, pressure only
            Dim Allow = element.Allow(FEA.Config.IsHot)
            Dim Ratio1 As Double = PLong / Allow
            Dim Ratio2 As Double = tension / Allow

            'Add Ratio & Combined Stress to Local Lists
            Long_Ratio.Add(Ratio1)
            Circ_Ratio.Add(Ratio2)

            'Allowable Pass Fail
            PassLst.Add("PASS")
            AllowStr.Add(Allow / 1000)
            AxBend.Add(tension / 1000)

            ' Clamping happens after Long_Ratio and Circ_Ratio were filled. The table therefore
            ' shows negative ratios as computed, while FAIL (a ratio strictly above 1) and the
            ' worst-stress record use clamped values; the -2000 case reports 0 and PASS.
            If Ratio1 < 0 Then Ratio1 = 0 ' pressure only
            If Ratio2 < 0 Then Ratio2 = 0 ' fb - fa > F, tension only
            Dim str = If(Ratio1 > 1 Or Ratio2 > 1, "FAIL", "PASS")
            PerAllowable.Add(str)

            'store in worst stress

            Dim CurrentRes = New ClsWorstRisStress
            With CurrentRes
                .ElTop.Feet.Value = Eltop
                .ElBot.Feet.Value = Elbot
                .LoadNum.All.Value = Combo.Number
                .LoadCase = Combo.Desc_Long
            End With
            ' A tie, including both ratios being 0, takes the else branch.
            If Ratio1 > Ratio2 Then
                CurrentRes.ControllingCase = "Circumferential Tensile"
                CurrentRes.Ratio.Places3.Value = Ratio1
            Else
                CurrentRes.ControllingCase = "Longitudinal Tensile"
                CurrentRes.Ratio.Places3.Value = Ratio2
            End If
            Dim Worst = WorstRisStresses(JX)
            Worst.CheckWorst(CurrentRes)

        Next 'JX Loop

        ' Generate Output
        Dim ldata = List_Factor(fa, 1 / 1000)
        Dim lmdata = List_Factor(fb, 1 / 1000)

        Dim title As String = $"{RiserType}Tensile Stress: Load # {Combo.Number}"

        Dim ToTitle As String = $"{RiserType}Tensile Stress, Load # {Combo.Number}"
        Dim Desc As String = $"Load Combination: {Combo.Desc_Long}, Pressure Load Factor = {Fac}"

        Dim TableData As New Reports.Add.ClsTableData(Me, TOCLevel, title, ToTitle, Desc)
        TableData.Cols.AddCol("Top", "Elev",
                 Unit.Elevation.Places3, 2, 1, ElTopLst)
        TableData.Cols.AddCol("Bot", "Elev",
                 Unit.Elevation.Places3, 2, 1, ElBotLst)
        TableData.Cols.AddDouble("fa", "",
                 Unit.Stress.Ksi_Mpa.Places2, ldata)
        TableData.Cols.AddDouble("fb", "",
                 Unit.Stress.Ksi_Mpa.Places2, lmdata)
        TableData.Cols.AddCol("fpl", "",
                 Unit.Stress.Ksi_Mpa.Places2, 2, 1, fpl)
        TableData.Cols.AddCol("fpc", "",
                 Unit.Stress.Ksi_Mpa.Places2, 2, 1, fpc)
        TableData.Cols.AddCol("Sa", "", Unit.Stress.Ksi_Mpa.Places2, 2, 1, AllowStr)
        TableData.Cols.AddCol("ft", "",
                 Unit.Stress.Ksi_Mpa.Places2, 2, 1, AxBend)
        TableData.Cols.AddCol("Ratio", "Circ",
                 Unit.Unity.Places3, 2, 1, Long_Ratio)
        TableData.Cols.AddCol("Ratio", "Long",
                 Unit.Unity.Places3, 2, 1, Circ_Ratio)
        TableData.Cols.AddResults(PerAllowable, "Result", "")

        ' Add Notes
        TableData.Notes.AddLine("fa   = Axial Compressive Stress   fb  = Bending Stress       ft = Tensile: fpl+fb-fa")
        TableData.Notes.AddLine("OD   = Outer Diameter             T   = Corroded Thickness   Fac= Press Load Fac")
        TableData.Notes.AddLine("JEC  = Joint Eff Circ             JEL = Joint Eff Long")
        TableData.Notes.AddLine("Long = Long Tensile Ratio: ft/Sa  Circ = Circ Stress Ratio: fpc/Sa")
        TableData.Notes.AddLine("fpl  = Long Stress due to Press:  Fac*P*(OD/2 - 0.4*T) / (2*JEC * T)  {ASME VIII D1 UG-27}")
        TableData.Notes.AddLine("fpc  = Circ Tensile Stress:       Fac*P*(OD/2 + 0.6*T) / (JEL * T)    {ASME VIII D1 UG-27}")
        TableData.Notes.AddLine("")
        TableData.Notes.AddLine("The unity ratios for tensile stress use the entered allowable tensile stress (Sa)")
        TableData.Notes.AddLine("and the factor of safety entered for the load combination is not used for this ratio.")
        TableData.Notes.AddLine("A negative (-) value for ft indicates that the shell will never be in tension.")


        Return TableData.Output
    End Function
#End Region

#End Region

End Class
