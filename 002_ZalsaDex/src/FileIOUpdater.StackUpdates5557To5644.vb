Imports MathNet.Numerics

Partial Public Class FileIOUpdater
#Region "StackFileIO Functions"

    ''' <summary>
    ''' Updating format for Input stack to 2023.12.28.xx - Nozzle Fatigue Rework
    ''' </summary>
    Private Shared Sub StackFileIO5644()
        '-----Stiffners-----
        'Set default values for R0_StiffRing and R0_StiffVer Stiff Types
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_StiffRing_Count") Then
            'There are Stiff Rings
            If CDbl(ValretroFileIO.FileIODictionary("R0_StiffRing_Count")) > 0 Then
                'For each Stiffner loop
                For i = 0 To CDbl(ValretroFileIO.FileIODictionary("R0_StiffRing_Count")) - 1
                    'Find the Shape
                    Dim KeyShape As String = $"R0_StiffRing_{i}_Shape"
                    'Set the Stiff Type
                    ValretroFileIO.FileIODictionary($"R0_StiffRing_{i}_StiffType") = GetStiffType(KeyShape)
                Next
            End If
        End If
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_StiffVer_Count") Then
            'There are Vertical Stiffners
            If CDbl(ValretroFileIO.FileIODictionary("R0_StiffVer_Count")) > 0 Then
                'For each Stiffner loop
                For i = 0 To CDbl(ValretroFileIO.FileIODictionary("R0_StiffVer_Count")) - 1
                    'Find the Shape
                    Dim KeyShape As String = $"R0_StiffVer_{i}_Shape"
                    'Set the Stiff Type
                    ValretroFileIO.FileIODictionary($"R0_StiffVer_{i}_StiffType") = GetStiffType(KeyShape)
                Next
            End If
        End If

        'Check for Breech1 Parts
        Dim B1Count As Integer = 0
        ' A missing Breech1 count leaves B1Count at 0, which skips the loop.
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_Breech1_Count") Then
            B1Count = CInt(ValretroFileIO.FileIODictionary("R0_Breech1_Count"))
        End If
        If B1Count > 0 Then
            For i = 0 To B1Count - 1
                'Breech1, VStiff values
                'This still won't catch a manual change back tothe older version of a 5635 file that had none of these added values'
                Dim KeyBase As String = $"R0_Breech1_{i}_VSTIFF_StiffRing"
                ' The _Count key must exist for every Breech1 entry, or the lookup throws. Add
                ' also throws if a StiffType key for that ring is already present.
                For x As Double = 0 To CDbl(ValretroFileIO.FileIODictionary($"{KeyBase}_Count")) - 1
                    ValretroFileIO.FileIODictionary.Add($"{KeyBase}_{x}_StiffType", GetStiffType($"{KeyBase}_{x}_Shape"))
                Next
                KeyBase = $"R0_Breech1_{i}_CSTIFF_StiffRing"
                For x As Double = 0 To CDbl(ValretroFileIO.FileIODictionary($"{KeyBase}_Count")) - 1
                    ValretroFileIO.FileIODictionary.Add($"{KeyBase}_{x}_StiffType", GetStiffType($"{KeyBase}_{x}_Shape"))
                Next
            Next
        End If

        'Match any "_Breech1_" to "_Breach_"
        ReplaceKeyContains("_Breech1_", "_Breach_")
        'Match any "_VSTIFF_StiffRing_" to "_VStiff_"
        ReplaceKeyContains("_VSTIFF_StiffRing_0_", "_VStiff_")
        ' The two index-0 renames must run before the general ones, so ring 0 loses its index:
        ' R0_Breach_2_VSTIFF_StiffRing_0_Shape becomes R0_Breach_2_VStiff_Shape, while ring 1
        ' becomes R0_Breach_2_VStiff_1_Shape. In the other order, ring 0 would end up as
        ' _VStiff_0_.
        ReplaceKeyContains("_CSTIFF_StiffRing_0_", "_CStiff_")
        ReplaceKeyContains("_VSTIFF_StiffRing_", "_VStiff_")
        ReplaceKeyContains("_CSTIFF_StiffRing_", "_CStiff_")

    End Sub
    ''' <summary>
    ''' Find the Replace the Contains Old with Contains New
    ''' </summary>
    ''' <param name="ContainsOld"></param>
    ''' <param name="ContainsNew"></param>
    Private Shared Sub ReplaceKeyContains(ContainsOld As String, ContainsNew As String)
        'This should be fast enough, and Keys cannot be overwritten until it loops through all keys.
        For i = 0 To ValretroFileIO.FileIODictionary.Count - 1
            ' Count is read once, and each rename removes one key and adds one, so the total stays
            ' the same. ElementAt walks the dictionary from the start on every pass, so this loop
            ' is quadratic in the number of keys.
            Dim Key As String = ValretroFileIO.FileIODictionary.ElementAt(i).Key
            'If the the Key contains the old Value
            If Key.Contains(ContainsOld) Then
                Dim OldKey As String = Key
                Dim NewKey As String = Key.Replace(ContainsOld, ContainsNew)
                'Replace the Keys
                Dim OldValue As String = ValretroFileIO.FileIODictionary(Key)
                ' The old key is removed before the new one is added. If NewKey already exists,
                ' Add throws after the old key has been dropped.
                ValretroFileIO.FileIODictionary.Remove(OldKey)
                ValretroFileIO.FileIODictionary.Add(NewKey, OldValue)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Get the Stiffner Type from the Stiffner Shape key
    ''' </summary>
    ''' <param name="KeyShape"></param>
    ''' <returns></returns>
    Private Shared Function GetStiffType(KeyShape As String) As String
        ' The shape key must exist, or the lookup throws. Matching ignores case, and any value
        ' other than flat or none becomes Structural Shape.
        Select Case ValretroFileIO.FileIODictionary(KeyShape).ToLower
            Case "flat"
                Return "Flat Bar(s)"
            Case "none"
                Return "None"
            Case Else
                Return "Structural Shape"
        End Select
    End Function

    Private Shared Sub StackFileIO5635()
        'Get the Guy Cable Diameter value to an English value. (PublicUnits.Unit.Length.In_mm.Metric_Per_English)
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_Guy_Num") Then
            For i = 0 To CDbl(ValretroFileIO.FileIODictionary("R0_Guy_Num")) - 1
                Dim G_KeyBase As String = $"R0_GUYSET_{i}_GUY"
                If ValretroFileIO.FileIODictionary.ContainsKey($"{G_KeyBase}_OVERRIDE") Then
                    If CBool(ValretroFileIO.FileIODictionary($"{G_KeyBase}_OVERRIDE")) Then
                        ' When the override is true, the _UNITS key must exist. Only METRIC, in
                        ' any case, triggers the conversion.
                        If ValretroFileIO.FileIODictionary($"{G_KeyBase}_UNITS").ToUpper = "METRIC" Then
                            ValretroFileIO.FileIODictionary($"R0_GUYSET_{i}_Cable_Dia") = CStr(CDbl(ValretroFileIO.FileIODictionary($"R0_GUYSET_{i}_Cable_Dia")) * PublicUnits.Unit.Length.In_mm.Metric_Per_English)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Shared Sub StackFileIO5623()

        'If metric convert Jacket Weight from kg to Lb
        If ValretroFileIO.FileIODictionary("Units") = "METRIC" Then
            For x As Double = 0 To CDbl(ValretroFileIO.FileIODictionary("R0_Jacket_NUM")) - 1
                Dim key = $"R0_Jacket_{x}_WT"
                ValretroFileIO.FileIODictionary(key) = CStr(CDbl(ValretroFileIO.FileIODictionary(key)) * PublicUnits.lb_per_kg)
            Next
        End If

    End Sub

    Private Shared Sub StackFileIO5615()
        ReplaceKeys("^R0_TMD_Num$", "R0_TMD_Count", True)
        ' Trailing indexes move forward: R0_TMD_Mass_3 becomes R0_TMD_3_Mass. Renamed keys no
        ' longer end in digits, so they do not match this pattern again.
        ReplaceKeys("^R0_TMD_(.*)_(\d+)$", "R0_TMD_$2_$1", True)
        ReplaceKeys("^R0_T_(.*)_(\d+)$", "R0_TMD_$2_$1", True)
        ReplaceKeys("^R0_Steel_Weight", "R0_TLD_Steel_Weight", True)
        ReplaceKeys("^R0_Fluid_Weight", "R0_TLD_Fluid_Weight", True)


    End Sub

    Private Shared Sub StackFileIO5614()
        '---Fix the Cable Type so that it is all Upper Case.  
        Dim Guy_Num As Integer = GetValue("R0_Guy_Num", 0)
        For i = 0 To Guy_Num - 1
            Dim Key As String = $"R0_GUYSET_{i}_Cable_Type"
            If ValretroFileIO.FileIODictionary.ContainsKey(Key) Then
                ' The value is uppercased first, so the strand and wire-rope test matches
                ' regardless of the stored case.
                ValretroFileIO.FileIODictionary(Key) = ValretroFileIO.FileIODictionary(Key).ToUpper
                '---Check for "Structural Strand" or "Structural Wire Rope"
                If ValretroFileIO.FileIODictionary(Key).In("STRUCTURAL STRAND", "STRUCTURAL WIRE ROPE") Then
                    ValretroFileIO.FileIODictionary($"R0_GUYSET_{i}_CABLE_CORE") = "Not Applicable"
                    ValretroFileIO.FileIODictionary($"R0_GUYSET_{i}_CABLE_GRADE") = "Not Applicable"
                End If
            End If
        Next
    End Sub

    Private Shared Sub StackFileIO5608()
        ReplaceKeys("^R0_PIPING_NUM$", "R0_Piping_Count", True)
        ReplaceKeys("^R0_Ladder_Num$", "R0_LADDER_Count", True)
        ReplaceKeys("^R0_Strakes_Num$", "R0_Strakes_Count", True)
        ReplaceKeys("^R0_Strakes_(.*)_(\d+)$", "R0_Strakes_$2_$1", True)

        'Structural Flanges Radial Dimensions
        'Create the Radial Distance values from the Diameter and thickness values
        'StrucFlg_{0}_RadialDistOD = (StrucFlg_{0}_DOD - StrucFlg_{0}_DBC) / 2
        'StrucFlg_{0}_RadialDistBC = (StrucFlg_{0}_DBC - Riser(StrucFlg_{0}_Elev).DIA_ID) / 2

        'If the R0_STRUCFLG_Count is > 0 Then
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_STRUCFLG_Count") Then
            If CDbl(ValretroFileIO.FileIODictionary("R0_STRUCFLG_Count")) > 0 Then
                ' The diameter type defaults to OD when it is not stored.
                Dim diaType As String = GetValue("R0_Dia_Type", "OD")
                For i = 0 To CDbl(ValretroFileIO.FileIODictionary("R0_STRUCFLG_Count")) - 1
                    'if StrucFlg_{0}_RadialDistOD And StrucFlg_{0}_RadialDistBC exists, 
                    Dim KeyDistOD As String = $"R0_STRUCFLG_{i}_RADIALDISTOD"
                    Dim KeyDistBC As String = $"R0_STRUCFLG_{i}_RADIALDISTBC"
                    ' When both radial keys already exist, only the OD value is rebased onto the
                    ' bolt circle: OD 6 and BC 2 give a new OD of 4.
                    If ValretroFileIO.FileIODictionary.ContainsKey(KeyDistOD) AndAlso ValretroFileIO.FileIODictionary.ContainsKey(KeyDistBC) Then
                        'RadialDistOD = RadialDistOD - RadialDistBC
                        ValretroFileIO.FileIODictionary(KeyDistOD) = CStr(GetValue(KeyDistOD, 0.0) - GetValue(KeyDistBC, 0.0))
                    Else
                        ' Without stored radial values, both are derived from diameters: DBC 50,
                        ' DOD 56 and riser ID 46 give BC (50-46)/2 = 2 and OD (56-50)/2 = 3.
                        Dim elev As Double = GetValue($"R0_STRUCFLG_{i}_ELEV", 0.0)
                        Dim RiserID As Double
                        ' This depends on the loaded stack rather than on the dictionary. With no
                        ' riser dims, RiserID is 0 and BC becomes DBC/2.
                        If Not GlobalValretroStack.StackSys.Riser.Dims Is Nothing Then
                            RiserID = FileIOFindDia(elev, diaType) * 12
                        Else
                            RiserID = 0
                        End If
                        'RadialDistBC
                        Dim dbc As Double = GetValue($"R0_STRUCFLG_{i}_DBC", 0.0)
                        'Create the Radial Distance value from DBC and Riser ID
                        ValretroFileIO.FileIODictionary(KeyDistBC) = CStr((dbc - RiserID) / 2)
                        'RadialDistOD
                        Dim dOD As Double = GetValue($"R0_STRUCFLG_{i}_DOD", 0.0)
                        'Create the Radial Distance value from DOD and DBC
                        ValretroFileIO.FileIODictionary(KeyDistOD) = CStr((dOD - dbc) / 2)
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Find the Diameter at the current elevation.
    ''' </summary>
    ''' <param name="elev"></param>
    ''' <param name="diaType">if "ID" then get Insulated ID, other wise get OD</param>
    ''' <returns></returns>
    Private Shared Function FileIOFindDia(elev As Double, diaType As String) As Double
        'Get the Dia at the elevation
        Dim count As Integer = GetValue("R0_Dia_Count", 0)
        'From the higest Elevation Dia index to zero.
        For c = 0 To count - 1
            ' Entries are read from index 0 upward, so the list is expected in descending
            ' elevation. Each entry spans from its own elevation down to the next entry's
            ' elevation, and the last entry reaches down to 0. The first match wins, so an
            ' elevation on a boundary uses the upper segment.
            Dim ElevHigh As Double = GetValue($"R0_Dia_{c}_Elev", 0.0)
            Dim DiaHigh As Double = GetValue($"R0_Dia_{c}_Dia", 0.0)
            'if current Diameter is the last in the Diameter list then  the next Diameter (high Elelvation) can be zero
            Dim ElevLow As Double = If(c = count - 1, 0, GetValue($"R0_Dia_{c + 1}_Elev", 0.0))
            ' The last entry interpolates against its own diameter, so its span has a constant
            ' diameter.
            Dim DiaLow As Double = If(c = count - 1, DiaHigh, GetValue($"R0_Dia_{c + 1}_Dia", 0.0))
            'If the Shell element is between these Diameter Elevations then interpolate the Diameter
            If elev <= ElevHigh AndAlso elev >= ElevLow Then
                Dim dia As Double = ValretroFunctions.Interpolate_LinLin(ElevHigh, elev, ElevLow, DiaHigh, DiaLow, True)
                'Coverted to Insulated Dia if needed.
                Return If(diaType = "ID", dia + 2 * FileIOFindThk(elev) / 12, dia)
            End If
        Next
        ' An elevation above the top entry, or an empty list, gives 0.
        Return 0
    End Function
    Private Shared Function FileIOFindThk(elev As Double) As Double
        'Get the Thk at the elevation
        Dim count As Integer = GetValue("R0_Thk_Count", 0)
        'From the higest Elevation Dia index to zero.
        For c = 0 To count - 1
            ' This uses the same descending layout as the diameter list, but it returns the
            ' segment's stored thickness without interpolating. Elevations outside every segment
            ' give 0.
            Dim ElevTopThk As Double = GetValue($"R0_Thk_{c}_Elev", 0.0)
            Dim ElevBottomThk As Double = If(c = count - 1, 0, GetValue($"R0_Thk_{c + 1}_Elev", 0.0))
            'If the Shell element is between these Thickness Elevations then interpolate the Thickness
            If elev <= ElevTopThk AndAlso elev >= ElevBottomThk Then
                Return GetValue($"R0_Thk_{c}_Thk", 0.0)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' This creates R0_STRUCFLG_Count, which StackFileIO5608 reads. StackFileIO5557 still reads the
    ''' older R0_STRUCFLG_NUM name.
    ''' </summary>
    Private Shared Sub StackFileIO5607()
        ReplaceKeys("^R0_STRUCFLG_NUM$", "R0_STRUCFLG_Count", True)
        ReplaceKeys("^R0_StrucFlg_RadialDims$", "R0_STRUCFLG_RadialDims", True)

        'Update for Stiff Ring Configuration
        'R0_StiffRing_1_Config ("Channel Rolled the Hard Way" --> "Channel in Strong Direction") - OK
        'R0_StiffRing_1_Config ("Channel Rolled Easy Way with Flanges Inward" --> "Channel in Weak Direction with Flanges Welded") - OK
        'R0_StiffRing_1_Config ("Channel Rolled Easy Way with Flanges Outward" --> "Channel in Weak Direction with web Welded") - OK
        'R0_StiffRing_1_Config ("IBeam Rolled the Hard Way" --> "IBeam Strong Direction") - OK
        'R0_StiffRing_1_Config ("Ibeam Rolled the Easy way" --> "IBeam Weak Direction") - OK
        Dim sCount As String = ValretroFileIO.FileIODictionary("R0_StiffRing_Count")
        For i As Double = 0 To CDbl(sCount) - 1
            Dim config As String = GetValue($"R0_StiffRing_{i}_Config", "")
            Select Case config
                Case "Channel Rolled the Hard Way"
                    config = "Channel in Strong Direction"
                Case "Channel Rolled Easy Way with Flanges Inward"
                    config = "Channel in Weak Direction with Flanges Welded"
                Case "Channel Rolled Easy Way with Flanges Outward"
                    config = "Channel in Weak Direction with web Welded"
                Case "IBeam Rolled the Hard Way"
                    config = "IBeam Strong Direction"
                Case "Ibeam Rolled the Easy way"
                    config = "IBeam Weak Direction"
                Case Else
            End Select
            ' This writes a Config key for every ring, including rings that had none. Unlisted
            ' values are kept unchanged.
            ValretroFileIO.FileIODictionary($"R0_StiffRing_{i}_Config") = config
        Next

        ReplaceKeys("^R0_Pressure_Elev_(\d+)$", "R0_Pressure_$1_Elev", True)
        ReplaceKeys("^R0_Pressure_(\d+)$", "R0_Pressure_$1_Pressure", True)
        ReplaceKeys("^R0_Pressure_Circ_Joint_Eff_(\d+)$", "R0_Pressure_$1_Circ_Joint_Eff", True)
        ReplaceKeys("^R0_Pressure_Long_Joint_Eff_(\d+)$", "R0_Pressure_$1_Long_Joint_Eff", True)
    End Sub

    Private Shared Sub StackFileIO5606()

        'R0_ShapeFactor_0_RiserElev_Num --> R0_RiserShape_Num
        'R0_ShapeFactor_0_RiserElev_Elev_XX --> R0_RiserShape_Elev_0
        'R0_ShapeFactor_0_RiserElev_Riser_XX --> R0_RiserShape_Factor_0

        'Change R0_ShapeFactor_0 to R0_RiserShape 
        ReplaceKeys("^R0_ShapeFactor_0_RiserElev_Num$", "R0_RiserShape_Num", True)
        ReplaceKeys("^R0_ShapeFactor_0_RiserElev_Elev_(.*)$", "R0_RiserShape_Elev_$1", True)
        ReplaceKeys("^R0_ShapeFactor_0_RiserElev_Riser_(.*)$", "R0_RiserShape_Factor_$1", True)

        'Common folders Stress code
        ReplaceKeys("^Codes.Stress_(.*)$", "Code_Stress_$1", True)
        ' EN1993 keys are first moved into Code_Stress_Euro., and the stress-code block further
        ' down then moves them to CODES.STRESS.EURO. That block has to stay after these renames.
        ReplaceKeys("^EN1993-1-6(.*)$", "Code_Stress_Euro.$1", True)
        ReplaceKeys("^CODES_Stress_STS11(.*)$", "Code_Stress_STS16$1", True)
        ReplaceKeys("^Code_Stress_(.*)\.USEFLGBOLTSPACING$", "Code_Stress_$1.DisableFlangeMaxBoltSpacing", True)
        ReplaceKeys("^Code_Stress_(.*)\.FLG_BOLT_SPACING$", "Code_Stress_$1.FlangeMaxBoltSpacingMultiple", True)
        ReplaceKeys("^Code_Stress_(.*)\.FlangeMaxBoltSpacing$", "Code_Stress_$1.FlangeMaxBoltSpacingMultiple", True)
        ' This must run before the general ASCE705 move below, so the key ends up as
        ' CODES.WIND.ASCE705.V.
        ReplaceKeys("^CODES.WIND_ASCE705.V_INPUT$", "CODES.WIND_ASCE705.V", True)

        'Base Plate values
        ReplaceValue("R0_BPType", "Chair Continuous Plates", "Chair Continuous Plate")
        ' Fcu is derived only when it is missing or reads as zero and Fc exists. Fc 1000 gives Fcu
        ' 2500. Val reads non-numeric text as 0.
        If (Not ValretroFileIO.FileIODictionary.ContainsKey("R0_BPFcu") OrElse ValretroFileIO.FileIODictionary.ContainsKey("R0_BPFcu") AndAlso Val(ValretroFileIO.FileIODictionary("R0_BPFcu")).IsZero(0.0001)) AndAlso ValretroFileIO.FileIODictionary.ContainsKey("R0_BPFc") Then
            ValretroFileIO.FileIODictionary("R0_BPFcu") = (Val(ValretroFileIO.FileIODictionary("R0_BPFc")) / 0.4).ToString
        End If
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_BPTensionSTS") Then
            ' Only boolean-like strings are mapped. Any other value is left as it is.
            Select Case ValretroFileIO.FileIODictionary("R0_BPTensionSTS").ToLower
                Case "true", "1"
                    ValretroFileIO.FileIODictionary("R0_BPTensionSTS") = "ASME STS-1-2016"
                Case "false", "0"
                    ValretroFileIO.FileIODictionary("R0_BPTensionSTS") = "Brownell & Young"
            End Select
        End If

        'Diameter, Thickness and Corrosion lists
        ReplaceKeys("^R0_ElevDia_(\d+)$", "R0_Dia_$1_Elev", True)
        ' The $ anchor limits this to bare indexed keys, so R0_Dia_3_Elev, produced just above, is
        ' not renamed again. StackFileIO5608's diameter lookup reads these new names.
        ReplaceKeys("^R0_Dia_(\d+)$", "R0_Dia_$1_Dia", True)
        ReplaceKeys("^R0_ElevThk_(\d+)$", "R0_Thk_$1_Elev", True)
        ReplaceKeys("^R0_Thk_(\d+)$", "R0_Thk_$1_Thk", True)
        ReplaceKeys("^R0_ElevCor_(\d+)$", "R0_Cor_$1_Elev", True)
        ReplaceKeys("^R0_Cor_(\d+)$", "R0_Cor_$1_Cor", True)

        'Wind codes
        ReplaceKeys("^WIND_NBCC10\.(.*)$", "CODES.WIND.NBCC10.$1", True)
        ReplaceKeys("^WIND_NBCC15\.(.*)$", "CODES.WIND.NBCC15.$1", True)
        ReplaceKeys("^WIND_BS6399\.(.*)$", "CODES.WIND.BS6399.$1", True)
        ReplaceKeys("^WIND_BSCP3\.(.*)$", "CODES.WIND.BSCP3.$1", True)
        ReplaceKeys("^WIND_CICIND99\.(.*)$", "CODES.WIND.CICIND99.$1", True)
        ' The literal dot after INDIAN keeps WIND_INDIAN16. keys for the next line.
        ReplaceKeys("^WIND_INDIAN\.(.*)$", "CODES.WIND.INDIAN.$1", True)
        ReplaceKeys("^WIND_INDIAN16\.(.*)$", "CODES.WIND.INDIAN16.$1", True)
        ReplaceKeys("^WIND_NBR6123\.(.*)$", "CODES.WIND.NBR6123.$1", True)
        ReplaceKeys("^WIND_UBC97\.(.*)$", "CODES.WIND.UBC97.$1", True)
        ReplaceKeys("^WIND_CFE2008\.(.*)$", "CODES.WIND.CFE2008.$1", True)
        ReplaceKeys("^Wind_Euro_(.*)$", "CODES.WIND.EURO.$1", True)
        ReplaceKeys("^CODES\.WIND_ASCE705\.(.*)$", "CODES.WIND.ASCE705.$1", True)
        ReplaceKeys("^CODES\.WIND_ASCE710\.(.*)$", "CODES.WIND.ASCE710.$1", True)
        ReplaceKeys("^CODES\.WIND_ASCE716\.(.*)$", "CODES.WIND.ASCE716.$1", True)
        ReplaceKeys("^CODES\.WIND_CICIND10\.(.*)$", "CODES.WIND.CICIND10.$1", True)
        ReplaceKeys("^CODES\.WIND_MANUAL_(.*)$", "CODES.WIND.MANUAL.$1", True)
        ' This runs after the MANUAL_ move: CODES.WIND_MANUAL_2_Vel becomes
        ' CODES.WIND.MANUAL.2_Vel, then CODES.WIND.MANUAL.2.Vel.
        ReplaceKeys("^CODES\.WIND\.MANUAL\.(\d+)_(.*)$", "CODES.WIND.MANUAL.$1.$2", True)
        ' - Euro Orography
        ReplaceKeys("^CODES\.WIND\.EURO\.Co_Count$", "CODES.WIND.EURO.OROGRAPHY.Count", True)
        ' These renames depend on the Wind_Euro_ move above: CODES.WIND.EURO.Co2 becomes
        ' CODES.WIND.EURO.OROGRAPHY.2.OF.
        ReplaceKeys("^CODES\.WIND\.EURO\.Co_Elev(\d+)$", "CODES.WIND.EURO.OROGRAPHY.$1.Elev", True)
        ReplaceKeys("^CODES\.WIND\.EURO\.Co(\d+)$", "CODES.WIND.EURO.OROGRAPHY.$1.OF", True)

        'Vortex codes
        ReplaceKeys("^VORTEX_BS4076\.(.*)$", "CODES.VORTEX.BS4076.$1", True)
        ReplaceKeys("^VORTEX_CFE2008\.(.*)$", "CODES.VORTEX.CFE2008.$1", True)
        ReplaceKeys("^VORTEX_EURO\.(.*)$", "CODES.VORTEX.EURO.$1", True)
        ReplaceKeys("^VORTEX_INDIAN\.(.*)$", "CODES.VORTEX.INDIAN.$1", True)
        ReplaceKeys("^CODES\.VORTEX_CICIND10\.(.*)$", "CODES.VORTEX.CICIND10.$1", True)
        ReplaceKeys("^CODES\.VORTEX_CICIND99\.(.*)$", "CODES.VORTEX.CICIND99.$1", True)
        ReplaceKeys("^CODES\.VORTEX_API560\.(.*)$", "CODES.VORTEX.API560.$1", True)
        ReplaceKeys("^CODES\.VORTEX_STS11\.(.*)$", "CODES.VORTEX.STS16.$1", True)

        'Stress codes
        ReplaceKeys("^Code_Stress_AISC36010\.(.*)$", "CODES.STRESS.AISC36016.$1", True)
        ReplaceKeys("^Code_Stress_BS4076\.(.*)$", "CODES.STRESS.BS4076.$1", True)
        ReplaceKeys("^Code_Stress_CICIND10\.(.*)$", "CODES.STRESS.CICIND10.$1", True)
        ReplaceKeys("^Code_Stress_Euro\.(.*)$", "CODES.STRESS.EURO.$1", True)
        ReplaceKeys("^Code_Stress_Indian\.(.*)$", "CODES.STRESS.INDIAN.$1", True)
        ReplaceKeys("^Code_Stress_ISO13705\.(.*)$", "CODES.STRESS.ISO13705.$1", True)
        ReplaceKeys("^Code_Stress_Euro\.(.*)$", "CODES.STRESS.EURO.$1", True)
        ReplaceKeys("^Code_Stress_Euro\.(.*)$", "CODES.STRESS.EURO.$1", True)

        'Fatigue codes
        ReplaceKeys("^CODES\.FATIGUE_(.*)$", "CODES.FATIGUE.$1", True)
        ReplaceKeys("^FATIGUE_(.*)$", "CODES.FATIGUE.$1", True)
        ReplaceKeys("^CODES\.CICINDCATEGORY\.NUM$", "CODES.FATIGUE.CICIND10.CICINDCATEGORY.Count", True)
        ReplaceKeys("^CODES\.CICIND_CATEGORY\.(\d+)_(.*)$", "CODES.FATIGUE.CICIND10.CICINDCATEGORY.$1.$2", True)
        ReplaceKeys("^CODES\.FATIGUECATEGORY\.NUM$", "CODES.FATIGUE.EURO.FATIGUECATEGORY.Count", True)
        ' This matches keys produced by the FATIGUE_ moves above: FATIGUE_CATEGORY.3_X becomes
        ' CODES.FATIGUE.CATEGORY.3_X, then CODES.FATIGUE.EURO.FATIGUECATEGORY.3.X.
        ReplaceKeys("^CODES\.FATIGUE\.CATEGORY\.(\d+)_(.*)$", "CODES.FATIGUE.EURO.FATIGUECATEGORY.$1.$2", True)
        ReplaceKeys("^CODES\.FATIGUE\.AISC36010\.NUM$", "CODES.FATIGUE.AISC36010.Count", True)
        ReplaceKeys("^CODES\.FATIGUE\.AISC36010\.(\d+)_(.*)$", "CODES.FATIGUE.AISC36010.$1.$2", True)

        'Seismic codes
        ReplaceKeys("^CODES\.EQ_(.*)$", "CODES.SEISMIC.$1", True)
        ReplaceKeys("^EQUBC97\.(.*)$", "CODES.SEISMIC.UBC97.$1", True)
        ReplaceKeys("^EQ_(.*)$", "CODES.SEISMIC.$1", True)
        ReplaceKeys("^CODES\.SEISMIC\.EURO\.\.(.*)$", "CODES.SEISMIC.EURO.$1", True)
        ' The exact Count key is renamed first, then its dotted children, then the indexed entries
        ' are split into .N. parts.
        ReplaceKeys("^CODES\.SEISMIC\.RESPONSE_NUM$", "CODES.SEISMIC.RESPONSE.Count", True)
        ReplaceKeys("^CODES\.SEISMIC\.RESPONSE_NUM\.(.+)$", "CODES.SEISMIC.RESPONSE.$1", True)
        ReplaceKeys("^CODES\.SEISMIC\.RESPONSE\.(\d+)_(.*)$", "CODES.SEISMIC.RESPONSE.$1.$2", True)

        '#SEISMIC_OLD,0 ->  
        ReplaceValue("CODES.Seismic", "0", "Code_Seismic_None")

        'Stress Codes.  They were fine, now they are combined: "Code_Stress_AISC36010" to "Code_Stress_AISC36016" with different Radio button 
        ReplaceValue("CODES.STRESS", "Code_Stress_AISC36010", "AISC36016")
        ReplaceValue("CODES.STRESS", "Code_Stress_ISO13705", "ISO13705")
        ReplaceValue("CODES.STRESS", "Code_Stress_STS16", "STS16")
        ReplaceValue("CODES.STRESS", "Code_Stress_BS4076", "BS4076")
        ReplaceValue("CODES.STRESS", "Code_Stress_CICIND99", "CICIND99")
        ReplaceValue("CODES.STRESS", "Code_Stress_Euro", "EURO")
        ReplaceValue("CODES.STRESS", "Code_Stress_CICIND10", "CICIND10")
        ReplaceValue("CODES.STRESS", "Code_Stress_Indian", "INDIAN")
        ReplaceValue("CODES.STRESS", "Code_Stress_NBCC10", "NBCC10")
        ReplaceValue("CODES.STRESS", "Code_Stress_NBCC15", "NBCC15")

        ReplaceKeys("^DEFL_CRITERIA\.(.*)", "CODES.DEFL_CRITERIA.$1", True)

        ReplaceKeys("^QT_(.*)", "Quote.$1", True)

        'Moving the _Criteria  R0.DAMP_CRITERIA.*
        ReplaceKeys("^DAMP_CRITERIA\.(.*)$", "R0.DAMP_CRITERIA.$1", True)
        ReplaceKeys("^DAMP_CRITERIA\.(.*)$", "R0.DAMP_CRITERIA.$1", True)
    End Sub
    Private Shared Sub StackFileIO5596()
        'Update to Version 21.11.16.xx 
        If Not ValretroFileIO.FileIODictionary.ContainsKey("SETTINGS_GUY_WEIGHTFACTOR") Then
            ' The default is set only when the key is missing, so an existing weight factor is
            ' kept.
            ValretroFileIO.FileIODictionary("SETTINGS_GUY_WEIGHTFACTOR") = "0.5"
        End If
    End Sub

    Private Shared Sub StackFileIO5584()
        'Fix the BasePlate OCBPFcu value
        If Not ValretroFileIO.FileIODictionary.ContainsKey("R0_BPCAplt") AndAlso ValretroFileIO.FileIODictionary.ContainsKey("R0_BPCA") Then
            ' The value is copied only when R0_BPCAplt is absent, so an existing plate value is
            ' never overwritten.
            ValretroFileIO.FileIODictionary("R0_BPCAplt") = ValretroFileIO.FileIODictionary("R0_BPCA")
        End If
    End Sub

    Private Shared Sub StackFileIO5557()

        '5 Add the r0.Building()._Override_Ht_Checkbox boolean
        '   - set it to true if _Override_Ht > 0
        Dim OverrideHtChecked = Function(x) (x > 0).ToString
        ' The checkbox is marked True when the stored height is positive.
        NewKeyFromOldKeys("^Building\.(.+)\.Override_Ht$", "Building.$1.Override_Ht_Checkbox", OverrideHtChecked)

        '6 Add keys for each Structural Flange _IsInsideStack to be True if _DOD is less than _DBC 
        Dim sCount As String = ValretroFileIO.FileIODictionary("R0_STRUCFLG_NUM")
        ' Both DOD and DBC keys must exist for every flange. Val reads non-numeric text as 0. DOD
        ' 40 with DBC 44 gives "True".
        For i As Double = 0 To CDbl(sCount) - 1
            ValretroFileIO.FileIODictionary($"R0_STRUCFLG_{i}_IsInsideStack") = (Val(ValretroFileIO.FileIODictionary($"R0_STRUCFLG_{i}_DOD")) < Val(ValretroFileIO.FileIODictionary($"R0_STRUCFLG_{i}_DBC"))).ToString
        Next

    End Sub

#End Region
End Class
