' Migrates the shared string-keyed store ValretroFileIO.FileIODictionary to newer key names and
' values, one step per version number, for stack data and for lift lug data. Each step reads
' entries through GetValue with a fallback default, or directly through the indexer, and then
' writes new keys, renames keys by regular expression, or rewrites values in place. LiftListUpdate
' clears FileIOUpdaterList and registers the lift steps in ascending version order. The shared
' LugTypes table maps old lug configuration IDs to new lug IDs and stiffener types for both
' UpdateLugID and LiftFileIO1068. Some steps work on keys an earlier-numbered step created:
' StackFileIO5491 and StackFileIO5554 match the _0-suffixed TMD keys that StackFileIO5479
' produces.
Partial Public Class FileIOUpdater
#Region "G Program FileIO"
#Region "Global VORTEX Changes"
    Private Shared Sub StackFileIO5554()
        ' Normalises the TMD mode flags that StackFileIO5479 created as R0_TMD_ModeType_0 and any
        ' later indices.
        ChangeYesNoToTrueFalse("^R0_TMD_ModeType_(.*)$")
        ' ToUpper makes the code match case-insensitive. A missing key falls back to "None" and
        ' lands in Case Else, as does any unrecognised value. A value already spelled out, such as
        ' "Tuned Mass Damper", is not a listed code either, so a second run of this step turns
        ' every device into "None".
        Select Case GetValue("DAMP_CRITERIA.VORTEX_DEVICE", "None").ToUpper
            Case "TMD"
                ValretroFileIO.FileIODictionary("DAMP_CRITERIA.VORTEX_DEVICE") = "Tuned Mass Damper"
            Case "TLD"
                ValretroFileIO.FileIODictionary("DAMP_CRITERIA.VORTEX_DEVICE") = "Tuned Liquid Damper"
            Case "PAD"
                ValretroFileIO.FileIODictionary("DAMP_CRITERIA.VORTEX_DEVICE") = "Damping Pad"
            Case "STRAKES"
                ValretroFileIO.FileIODictionary("DAMP_CRITERIA.VORTEX_DEVICE") = "Helical Strakes"
            Case Else
                ValretroFileIO.FileIODictionary("DAMP_CRITERIA.VORTEX_DEVICE") = "None"
        End Select

        'Updating fileio tags for Secondary Structural Search
        Dim Type As String = GetValue("DAMP_CRITERIA.STS_STACK_TYPE", "UnLined")
        Dim Support As String = GetValue("DAMP_CRITERIA.STS_SUPPORT", "RIGID")
        ' A guyed stack was stored as a stack type. It is split into an unlined type plus a GUYED
        ' support. For example, Type GUYED and Support RIGID become Type UnLined and Support
        ' GUYED. Other pairs are written back unchanged, or as their defaults if absent.
        If Type = "GUYED" Then
            Type = "UnLined"
            Support = "GUYED"
        End If
        ValretroFileIO.FileIODictionary("DAMP_CRITERIA.STS_STACK_TYPE") = Type
        ValretroFileIO.FileIODictionary("DAMP_CRITERIA.STS_SUPPORT") = Support

        'Performing custom FileIO conversion
        Dim NumSupports As Integer = GetValue("R0_Support_Num", 0)
        ' A missing or zero R0_Support_Num gives no iterations, so no support classification is
        ' written.
        For i As Integer = 0 To NumSupports - 1
            Dim fx As Double = GetValue(String.Format("R0_Support_{0}_Fx", i), 0.0)
            Dim fy As Double = GetValue(String.Format("R0_Support_{0}_Fy", i), 0.0)
            Dim fz As Double = GetValue(String.Format("R0_Support_{0}_Fz", i), 0.0)
            Dim mx As Double = GetValue(String.Format("R0_Support_{0}_Mx", i), 0.0)
            Dim mz As Double = GetValue(String.Format("R0_Support_{0}_Mz", i), 0.0)
            ' The restraint flags are compared exactly with 1 and 0. All five set gives Fixed.
            ' Forces set with moments free gives Pinned. Fx and Fz set with Fy and both moments
            ' free gives Guide. For example, 1,0,1,0,0 gives Guide. Missing flags default to 0, so
            ' all-missing, and any value other than 0 or 1, gives Custom.
            If fx = 1 And fy = 1 And fz = 1 And mx = 1 And mz = 1 Then
                ValretroFileIO.FileIODictionary(String.Format("R0_Support_{0}_Support", i)) = "Fixed"
            ElseIf fx = 1 And fy = 1 And fz = 1 And mx = 0 And mz = 0 Then
                ValretroFileIO.FileIODictionary(String.Format("R0_Support_{0}_Support", i)) = "Pinned"
            ElseIf fx = 1 And fy = 0 And fz = 1 And mx = 0 And mz = 0 Then
                ValretroFileIO.FileIODictionary(String.Format("R0_Support_{0}_Support", i)) = "Guide"
            Else
                ValretroFileIO.FileIODictionary(String.Format("R0_Support_{0}_Support", i)) = "Custom"
            End If
        Next
    End Sub
    Private Shared Sub StackFileIO5553()
        ' For each R0_STRUCFLG_<x>_TYPE key, a GUSSETS key is created holding Boolean.ToString of
        ' the test. That is "True" only when the type is exactly "With Gussets", and "False"
        ' otherwise.
        NewKeyFromOldKeys("^R0_STRUCFLG_(.*)_TYPE$", "R0_STRUCFLG_$1_GUSSETS", Function(x) (x = "With Gussets").ToString)
        ReplaceKeys("^R0_StrucFlg_0_RadialDims$", "R0_STRUCFLG_RadialDims", True)

        'Adding R0_StackHt
        ValretroFileIO.FileIODictionary("R0_StackHt") = If(ValretroFileIO.FileIODictionary.ContainsKey("R0_ElevDia_0"), ValretroFileIO.FileIODictionary("R0_ElevDia_0"), 0)

        'Updating Wind Euro Code Names
        ReplaceKeys("^Wind_Euro_Co_Item(\d+)$", "Wind_Euro_Co$1", True)

        'Adding Material Properties to Structure Flange/Bolts
        Dim NumStructs As String = ValretroFileIO.FileIODictionary("R0_STRUCFLG_NUM")
        ' i is a Double. String.Format prints whole Doubles without decimals, so the keys still
        ' read R0_STRUCFLG_0_..., R0_STRUCFLG_1_..., and so on.
        For i As Double = 0 To NumStructs - 1
            Dim BoltMatl As String = GetValue(String.Format("R0_STRUCFLG_{0}_BOLTMATL", i), "Gr8 US")
            Dim BoltMatlOptions As List(Of String) = MaterialPropertiesMaster.List_BoltMatl()
            ' Stored bolt material names are compared with the master options after stripping
            ' double-quote characters from the options. On a match, the option text with its
            ' quotes is written as the lookup spec, not the stored name.
            Dim BoltMatlOptionsNoQuotes As List(Of String) = BoltMatlOptions.Select(Function(boltM) boltM.Replace(ControlChars.Quote, "")).ToList()
            Dim BoltMatlIndex As Integer = BoltMatlOptionsNoQuotes.IndexOf(BoltMatl)
            ' IndexOf returns -1 when no stripped option equals the stored name, which includes
            ' the default "Gr8 US" if absent from the list. Custom mode then copies EB and FU,
            ' with their defaults, and writes a fixed yield of 36000.
            If BoltMatlIndex >= 0 Then 'Lookup Version
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_Override", i)) = "False"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_LookupMatlSpec", i)) = BoltMatlOptions(BoltMatlIndex)
            Else 'Custom version
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_Override", i)) = "True"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_OverrideMatlSpec", i)) = BoltMatl
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_ModulusOfElasticity", i)) = GetValue(String.Format("R0_STRUCFLG_{0}_EB", i), "29400000")
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_UltimateStress", i)) = GetValue(String.Format("R0_STRUCFLG_{0}_FU", i), "58000")
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_BOLT_YieldStress", i)) = "36000"
            End If
            Dim E As String = GetValue(String.Format("R0_STRUCFLG_{0}_EF", i), "29300000")
            Dim Fy As String = GetValue(String.Format("R0_STRUCFLG_{0}_FYS", i), "36000")
            Dim Matl As String = GetValue(String.Format("R0_STRUCFLG_{0}_MATL", i), "A-36")
            Dim temp As Integer = 350 'since this function must be run before the material temperature change
            Dim matProps As MaterialPropertiesStruc = MaterialPropertiesMaster.GetMaterial(Matl)
            ' Table properties are taken at 350 whatever temperature the file itself records.
            Dim propsAtTemp As MaterialPropertyRow = matProps.PropertiesAtTemperature(temp)
            ' The table yield and modulus are multiplied by 1000 before being compared with the
            ' stored strings, whose defaults are 36000 and 29300000. IsMatch gets 10 for yield and
            ' 100 for modulus. Both comparisons run because And does not short-circuit.
            Dim match As Boolean = ValretroFunctions.IsMatch(propsAtTemp.YieldStress * 1000, Fy, 10) And ValretroFunctions.IsMatch(propsAtTemp.ModulusOfElasticity * 1000, E, 100)
#Disable Warning BC42016
            ' Plate materials keep the table lookup and take allowable stress, tensile stress and
            ' density from the 350 row. All other materials are forced to override, with allowable
            ' "0", tensile "58000" and density "490".
            If MaterialPropertiesMaster.List_Plate.Contains(Matl) Then
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Override", i)) = "False"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_LookupMatlSpec", i)) = Matl
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Fy", i)) = String.Format("{0}", Fy)
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_E", i)) = String.Format("{0}", E)
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Allow", i)) = (propsAtTemp.AllowTensileStress * 1000).ToString
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Tensile", i)) = (propsAtTemp.UltTensileStress * 1000).ToString
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Density", i)) = matProps.Density.ToString
                ' This overwrites the "False" written above. The override is on only when the
                ' stored Fy or E disagrees with the table, and the Boolean is assigned to the
                ' string entry implicitly, which the surrounding warning directives cover. The
                ' override spec is written in both branches, so it always holds the material name.
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Override", i)) = Not match
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_OverrideMatlSpec", i)) = Matl
            Else
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Override", i)) = "True"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_OverrideMatlSpec", i)) = Matl
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Fy", i)) = String.Format("{0}", Fy)
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_E", i)) = String.Format("{0}", E)
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Allow", i)) = "0"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Hot_Tensile", i)) = "58000"
                ValretroFileIO.FileIODictionary(String.Format("R0_STRUCFLG_{0}_MATL_FLANGE_Density", i)) = "490"
            End If
#Enable Warning BC42016
        Next
    End Sub
    Private Shared Sub StackFileIO5549()
        'Updating Wind Euro Code Names
        ReplaceKeys("^Wind_Euro_Co_Item(\d+)$", "Wind_Euro_Co$1", True)
        ReplaceKeys("^Wind_Euro_Co_Elev_Item(\d+)$", "Wind_Euro_Co_Elev$1", True)
    End Sub
    Private Shared Sub StackFileIO5533()
        'Updating Nozzle DiaThk Lookup for Braches on Heads
        ValretroFileIO.FileIODictionary("R0_BoltDesignBasis") = "Brownell & Young"
        ' For each nozzle, a nominal dual diameter is derived from the outside diameter, and a
        ' schedule from that diameter and the thickness. Both are written whether or not the
        ' diameter is custom.
        Dim NumNozz As Integer = GetValue("R0_Nozzle_Num", 0)
        For i As Integer = 0 To NumNozz - 1
            Dim OutDia As Double = GetValue(String.Format("R0_Nozzle_{0}_OD", i), 0.0)
            Dim Thk As Double = GetValue(String.Format("R0_Nozzle_{0}_Thk", i), 0.0)
            Dim DualDia As String = ClsPipeData.GetNomDiaDual(OutDia)
            Dim Schedule As String = ClsPipeData.GetSchedule(DualDia, Thk)
            ' The "custom" test is case-insensitive. Only custom diameters get the actual OD
            ' stored. Thk is rewritten from the parsed Double, so a missing thickness is written
            ' back as "0".
            If DualDia.ToLower.Contains("custom") Then
                ValretroFileIO.FileIODictionary(String.Format("R0_Nozzle_{0}_ActualOuterDia", i)) = OutDia.ToString
                ValretroFileIO.FileIODictionary(String.Format("R0_Nozzle_{0}_Thk", i)) = Thk.ToString
            End If
            ValretroFileIO.FileIODictionary(String.Format("R0_Nozzle_{0}_NomDiaDual", i)) = DualDia
            ValretroFileIO.FileIODictionary(String.Format("R0_Nozzle_{0}_Schedule", i)) = Schedule
        Next
    End Sub
    Private Shared Sub StackFileIO5508()
        ' Each nozzle that has a Desc key gains a BreachAnal key set to "False".
        NewKeyFromOldKeys("^R0_Nozzle_(\d+)_Desc$", "R0_Nozzle_$1_BreachAnal", "False")
    End Sub
    Private Shared Sub StackFileIO5505()
        ' The global EN1993-1-6 flag is added only when absent, so an existing value is kept.
        If Not ValretroFileIO.FileIODictionary.ContainsKey("EN1993-1-6INCLMOMECC") Then ValretroFileIO.FileIODictionary("EN1993-1-6INCLMOMECC") = "False"
        ' The three calls differ only in the letter case of the prefix. The greedy first group
        ' runs up to the last dot, so "CODES.STRESS_EN.X" yields "CODES.STRESS_EN.INCLMOMECC". The
        ' unescaped dot after CODES matches any character.
        NewKeyFromOldKeys("^CODES.STRESS_(.*)\.(.*)", "CODES.STRESS_$1.INCLMOMECC", "False")
        NewKeyFromOldKeys("^CODES.Stress_(.*)\.(.*)", "CODES.Stress_$1.INCLMOMECC", "False")
        NewKeyFromOldKeys("^Codes.Stress_(.*)\.(.*)", "Codes.Stress_$1.INCLMOMECC", "False")
    End Sub
#End Region
#Region "Stack Changes"
    Private Shared Sub StackFileIO5491()
        ' These patterns need the _<index> suffix that StackFileIO5479 added to the single TMD
        ' keys.
        ConvertFeetToInch("^R0_TMD_Pend_Length_(.*)$")
        ConvertFeetToInch("^R0_TMD_Mass_OD_(.*)$")
        ConvertFeetToInch("^R0_TMD_Mass_Ht_(.*)$")
        ReplaceKeys("^R0_TMD_Wt_(.*)$", "R0_TMD_Wt_Tot_$1", True)
    End Sub
    Private Shared Sub StackFileIO5490()
        'Update Vertical Stiffeners
        ReplaceKeyContains("R0_VerStiff_NUM", "R0_StiffVer_Count")
        ReplaceKeyContains("R0_VerStiff_Asymmetric", "R0_StiffVer_Asymmetric")
        ' The specific renames run before the catch-all at the end. If the catch-all ran first,
        ' R0_VerStiff_0_TOP_ELEV would become R0_StiffVer_0_TOP_ELEV instead of "Top Elev", and
        ' the later patterns would no longer match.
        ReplaceKeys("^R0_VerStiff_(.*)_Orientation_Count$", "R0_StiffVer_$1_Orientations_Count", True)
        ReplaceKeys("^R0_VerStiff_(.*)_Orientation$", "R0_StiffVer_$1_OrienFirst", True)
        ReplaceKeyContains("R0_VerStiff_Qty", "R0_StiffVer_Qty")
        ReplaceKeys("^R0_VerStiff_(.*)_TOP_ELEV$", "R0_StiffVer_$1_Top Elev", True)
        ReplaceKeys("^R0_VerStiff_(.*)_BOT_ELEV$", "R0_StiffVer_$1_Bot Elev", True)
        For i As Double = 0 To ValretroFileIO.FileIODictionary("R0_StiffVer_Count") - 1
            ' Every counted stiffener gets these fixed defaults, overwriting any value already
            ' under the new names.
            ValretroFileIO.FileIODictionary($"R0_StiffVer_{i}_Country") = "American"
            ValretroFileIO.FileIODictionary($"R0_StiffVer_{i}_Shape") = "FLAT"
            ValretroFileIO.FileIODictionary($"R0_StiffVer_{i}_Config") = "Not Applicable"
            ValretroFileIO.FileIODictionary($"R0_StiffVer_{i}_Size") = ""
        Next
        ReplaceKeys("^R0_VerStiff_(.*)_Material$", "R0_StiffVer_$1_Material", True)
        ReplaceKeys("^R0_VerStiff_(.*)_DEPTH$", "R0_StiffVer_$1_Depth", True)
        ReplaceKeys("^R0_VerStiff_(.*)_THK$", "R0_StiffVer_$1_Thk", True)
        ReplaceKeys("^R0_VerStiff_(.*)_Orien_First$", "R0_StiffVer_$1_OrienFirst", True)
        ReplaceKeys("^R0_VerStiff_(.*)_QTY$", "R0_StiffVer_$1_Qty", True)
        ReplaceKeys("^R0_VerStiff_(.*)_SHAPE_FAC$", "R0_StiffVer_$1_Shape_Fac", True)
        ' This renames whatever VerStiff keys the specific patterns above did not match, keeping
        ' their suffixes unchanged.
        ReplaceKeys("^R0_VerStiff_(.*)$", "R0_StiffVer_$1", True)
    End Sub
    Private Shared Sub StackFileIO5488()
        ' Each VORTEX_BS4076 key moves to the VORTEX_INDIAN prefix, keeping everything after the
        ' dot.
        ReplaceKeys("^VORTEX_BS4076\.(.*)$", "VORTEX_INDIAN.$1", True)
    End Sub
    Private Shared Sub StackFileIO5479()
        ValretroFileIO.FileIODictionary("R0_TMD_Num") = "0"
        ' The anchored patterns match only the exact unindexed names, so each single TMD and T_
        ' value becomes entry 0 of an indexed set.
        ReplaceKeys("^R0_TMD_Elev$", "R0_TMD_Elev_0", True)
        ReplaceKeys("^R0_TMD_Pend_Length$", "R0_TMD_Pend_Length_0", True)
        ReplaceKeys("^R0_TMD_Mass_OD$", "R0_TMD_Mass_OD_0", True)
        ReplaceKeys("^R0_TMD_Mass_Ht$", "R0_TMD_Mass_Ht_0", True)
        ReplaceKeys("^R0_TMD_Wt$", "R0_TMD_Wt_0", True)
        ' This reads the renamed _0 keys through the indexer, so both must exist after the
        ' renames. The mode is "True" only when elevation and weight are both positive. For
        ' example, elevation 120 with weight 0 gives "False".
        ValretroFileIO.FileIODictionary("R0_TMD_ModeType_0") = If(ValretroFileIO.FileIODictionary("R0_TMD_Elev_0") > 0 AndAlso ValretroFileIO.FileIODictionary("R0_TMD_Wt_0") > 0, "True", "False")
        ReplaceKeys("^R0_T_u$", "R0_T_u_0", True)
        ReplaceKeys("^R0_T_Dr$", "R0_T_Dr_0", True)
        ReplaceKeys("^R0_T_Fl$", "R0_T_Fl_0", True)
        ReplaceKeys("^R0_T_Fu$", "R0_T_Fu_0", True)
        ReplaceKeys("^R0_T_Nc$", "R0_T_Nc_0", True)
        ReplaceKeys("^R0_T_Nsp$", "R0_T_Nsp_0", True)
        ReplaceKeys("^R0_T_Dc$", "R0_T_Dc_0", True)
        ReplaceKeys("^R0_T_Tm$", "R0_T_Tm_0", True)
        ReplaceKeys("^R0_T_Ns$", "R0_T_Ns_0", True)
        ReplaceKeys("^R0_T_Nsu$", "R0_T_Nsu_0", True)
        ReplaceKeys("^R0_T_Rw$", "R0_T_Rw_0", True)
        ReplaceKeys("^R0_T_Rt$", "R0_T_Rt_0", True)
        ReplaceKeys("^R0_T_Ds$", "R0_T_Ds_0", True)
        ReplaceKeys("^R0_T_Ts$", "R0_T_Ts_0", True)
        ReplaceKeys("^R0_T_La$", "R0_T_La_0", True)
        ReplaceKeys("^R0_T_Ta$", "R0_T_Ta_0", True)
        ReplaceKeys("^R0_T_S$", "R0_T_S_0", True)
        ReplaceKeys("^R0_T_Tb$", "R0_T_Tb_0", True)
        ReplaceKeys("^R0_T_Lb$", "R0_T_Lb_0", True)
        ReplaceKeys("^R0_T_CO$", "R0_T_CO_0", True)
        ReplaceKeys("^R0_T_Bs$", "R0_T_Bs_0", True)
        ReplaceKeys("^R0_T_Bm$", "R0_T_Bm_0", True)
        ReplaceKeys("^R0_T_Cm$", "R0_T_Cm_0", True)
        ReplaceKeys("^R0_T_Cs$", "R0_T_Cs_0", True)
    End Sub
    Private Shared Sub StackFileIO5301()
        ' The pressure line count and each indexed elevation, pressure and joint-efficiency entry
        ' move to R0_Pressure_ names, keeping the numeric index.
        ReplaceKeys("^PressLines$", "R0_Pressure_Count", True)
        ReplaceKeys("^PressEl_(\d+)$", "R0_Pressure_Elev_$1", True)
        ReplaceKeys("^Press_(\d+)$", "R0_Pressure_$1", True)
        ReplaceKeys("^PressLJE_(\d+)$", "R0_Pressure_Long_Joint_Eff_$1", True)
        ReplaceKeys("^PressCJE_(\d+)$", "R0_Pressure_Circ_Joint_Eff_$1", True)
    End Sub
    Private Shared Sub StackFileIO5297()
        'Update Taper Section
        ReplaceKeys("^ConeElem$", "R0_Cone_Num_Elem", True)
        ReplaceKeys("^RiserDiaType$", "R0_Dia_Type", True)
        ' The override is forced on so that the carried-over cone element count is kept.
        ValretroFileIO.FileIODictionary("R0_Cone_Num_Elem_Override") = "True"
        ReplaceKeys("^RiserSect$", "R0_Dia_Count", True)
        ' The captured suffix and the new prefix go to ReduceKeyByOne for each indexed series. The
        ' count keys are renamed with ReplaceKeys and passed through unchanged.
        ReduceKeyByOne("^RiserEl_(.*)", "$1", "R0_ElevDia_", "")
        ReduceKeyByOne("^RiserDia_(.*)", "$1", "R0_Dia_", "")
        ReplaceKeys("^TotalThk$", "R0_Thk_Count", True)
        ReduceKeyByOne("^ThkEl_(.*)", "$1", "R0_ElevThk_", "")
        ReduceKeyByOne("^RiserThk_(.*)", "$1", "R0_Thk_", "")
        ReplaceKeys("^TotalCor$", "R0_Cor_Count", True)
        ReduceKeyByOne("^RisCorEl_(.*)", "$1", "R0_ElevCor_", "")
        ReduceKeyByOne("^RisCor_(.*)", "$1", "R0_Cor_", "")
    End Sub
    Private Shared Sub StackFileIO5262()
        ' CStr stores the version number as a string. No other key is touched.
        ValretroFileIO.FileIODictionary("GProgVerNum") = CStr(5313)
    End Sub
#End Region
#End Region
#Region "Lift Changes"
    Public Shared Sub LiftListUpdate()
        ' Clearing first leaves only the lift steps in the list. Each item pairs a version number
        ' with its step, and the steps are added in ascending version order.
        FileIOUpdaterList.Clear()
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1031, AddressOf LiftFileIO1031, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1056, AddressOf LiftFileIO1056, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1060, AddressOf LiftFileIO1060, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1068, AddressOf LiftFileIO1068, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1071, AddressOf LiftFileIO1071, Nothing))
    End Sub
    ''' <summary>
    ''' UpdateLugID and LiftFileIO1068 both iterate this list. The old IDs are the Config_ key
    ''' prefixes the earlier steps rename; stub, trunnion and ring lugs get the interim IDs the
    ''' later steps turn into the cylinder IDs. A stiffened lug gets the type its old keys describe:
    ''' flat bars on the vertical lug, both rings on the ring lug, partial stiffeners (Ws, Ts)
    ''' elsewhere. No caller reads Prefix.
    ''' </summary>
    Private Shared Property LugTypes As New List(Of (Prefix As String, OldLugID As String, NewLugID As String, StiffType As String)) From {
        ("", "Config_PltPer", "Lug_Plate_Perpendicular", "Partial Stiffeners"),
        ("", "Config_PltPar", "Lug_Plate_Parallel", "Partial Stiffeners"),
        ("", "Config_CylLong", "Lug_Cylinder_Longitudinal", "Partial Stiffeners"),
        ("", "Config_CylLongRing", "Lug_Cylinder_Longitudinal_Rings", "Stiffening Rings"),
        ("", "Config_CylVer", "Lug_Cylinder_Vertical", "Flat Bar(s)"),
        ("", "Config_CylTran", "Lug_Cylinder_Transverse", "Partial Stiffeners"),
        ("", "Config_Stub", "Lug_Stack_Stub", "Partial Stiffeners"),
        ("", "Config_Trun", "Lug_Stack_Trunnion", "Partial Stiffeners"),
        ("", "Config_Chan", "Lug_Channel_Web", "Partial Stiffeners"),
        ("", "Config_ChanEnd", "Lug_Channel_End", "Partial Stiffeners"),
        ("", "Config_IBeamPar", "Lug_IBeam_Parallel", "Partial Stiffeners"),
        ("", "Config_IBeamParLap", "Lug_IBeam_Lapped", "Partial Stiffeners"),
        ("", "Config_IBeamTran", "Lug_IBeam_Transverse", "Partial Stiffeners"),
        ("", "Config_IBeamEnd", "Lug_IBeam_End", "Partial Stiffeners")}
    Private Shared Sub UpdateLugID(oldID As String, newID As String)
        ' When oldID is absent, nothing is written. An unknown value writes "None". Any is checked
        ' first because FirstOrDefault on this value-tuple list returns a default tuple with a
        ' Nothing NewLugID rather than failing. For example, "Config_Stub" gives "Lug_Stack_Stub",
        ' which LiftFileIO1068 later renames to Lug_Cylinder_Stub.
        If ValretroFileIO.FileIODictionary.ContainsKey(oldID) Then
            Dim curLug As String = ValretroFileIO.FileIODictionary(oldID)
            Dim newLug As String = If(LugTypes.Any(Function(lug) lug.OldLugID = curLug), LugTypes.FirstOrDefault(Function(lug) lug.OldLugID = curLug).NewLugID, "None")
            ValretroFileIO.FileIODictionary(newID) = newLug
        End If
    End Sub
    Private Shared Sub LiftFileIO1071()
        'Update Cylinder Stub thickness keys
        Dim NumLug As Integer = GetValue("LUG_NUM", 0)
        For i As Integer = 0 To NumLug - 1
            ' Each lug's single stub thickness is split into inner and outer thicknesses holding
            ' the same value. The old key is removed only after both copies are added.
            Dim curKey As String = String.Format("LUG_{0}_Lug_Cylinder_Stub.Tk", i)
            If ValretroFileIO.FileIODictionary.ContainsKey(curKey) Then
                ValretroFileIO.FileIODictionary.Add(String.Format("LUG_{0}_Lug_Cylinder_Stub.Tki", i), ValretroFileIO.FileIODictionary(curKey))
                ValretroFileIO.FileIODictionary.Add(String.Format("LUG_{0}_Lug_Cylinder_Stub.Tko", i), ValretroFileIO.FileIODictionary(curKey))
                ValretroFileIO.FileIODictionary.Remove(curKey)
            End If
        Next
    End Sub
    Private Shared Sub LiftFileIO1068()
        'Updating Cylinder Longitudinal and Cylinder Stub Lift Lugs
        Dim NumLug As Integer = GetValue("LUG_NUM", 0)
        For i As Integer = 0 To NumLug - 1
            'Move data from old stack lug types to new cylinder lug types
            For Each oldNewLug In LugTypes
                ' The escaped dot after the old ID keeps Config_CylLong from catching
                ' Config_CylLongRing keys, and likewise for Chan/ChanEnd and IBeamPar/IBeamParLap.
                ReplaceKeys(String.Format("^LUG_{0}_{1}\.(.*)$", i, oldNewLug.OldLugID), String.Format("LUG_{0}_{1}.$1", i, oldNewLug.NewLugID), True)
                ' This runs for all 14 table rows, whatever the lug's configuration. So each lug
                ' ends up with a StiffenerType under every new ID: the row's type where IsStiff
                ' reads True, otherwise "None". A missing IsStiff defaults to False.
                If Not ValretroFileIO.FileIODictionary.ContainsKey(String.Format("LUG_{0}_{1}.LugStiffeners.StiffenerType", i, oldNewLug.NewLugID)) Then
                    If GetValue(String.Format("LUG_{0}_{1}.LugStiffeners.IsStiff", i, oldNewLug.NewLugID), False) Then
                        ValretroFileIO.FileIODictionary.Add(String.Format("LUG_{0}_{1}.LugStiffeners.StiffenerType", i, oldNewLug.NewLugID), String.Format("{0}", oldNewLug.StiffType))
                    Else
                        ValretroFileIO.FileIODictionary.Add(String.Format("LUG_{0}_{1}.LugStiffeners.StiffenerType", i, oldNewLug.NewLugID), "None")
                    End If
                End If
            Next
            'Update Stack Stub and Stack Trunnion
            UpdateLugID(String.Format("LUG_{0}_Config_selected", i), String.Format("LUG_{0}_ID", i))
            'Rename lug ID in fileio to the new ID (Cylinder)
            ReplaceValue(String.Format("LUG_{0}_ID", i), "Lug_Stack_Stub", "Lug_Cylinder_Stub")
            ReplaceValue(String.Format("LUG_{0}_ID", i), "Lug_Stack_Trunnion", "Lug_Cylinder_Trunnion")
            'Rename old key to new key for lugs
            ReplaceKeys(String.Format("^LUG_{0}_Lug_Stack_Stub(.*)$", i), String.Format("LUG_{0}_{1}$1", i, "Lug_Cylinder_Stub"), True)
            ReplaceKeys(String.Format("^LUG_{0}_Lug_Stack_Trunnion(.*)$", i), String.Format("LUG_{0}_{1}$1", i, "Lug_Cylinder_Trunnion"), True)
            ' This reads LUG_i_ID through the indexer, and UpdateLugID writes it only when
            ' LUG_i_Config_selected exists. For a rings lug, the plain longitudinal keys are
            ' deleted first and the rings keys are then moved onto the plain name. Reversing the
            ' order would delete the moved data. The StiffenerType moved this way keeps
            ' "Stiffening Rings".
            If ValretroFileIO.FileIODictionary(String.Format("LUG_{0}_ID", i)).In("Lug_Cylinder_Longitudinal_Rings") Then
                RemoveKeysMatchingPattern(String.Format("^LUG_{0}_Lug_Cylinder_Longitudinal\.(.*)$", i))
                ReplaceValue(String.Format("LUG_{0}_ID", i), "Lug_Cylinder_Longitudinal_Rings", "Lug_Cylinder_Longitudinal")
                ReplaceKeys(String.Format("^LUG_{0}_Lug_Cylinder_Longitudinal_Rings\.(.*)$", i), String.Format("LUG_{0}_Lug_Cylinder_Longitudinal.$1", i), True)
            Else
                ' Other lugs drop the rings keys, including the StiffenerType added for them
                ' above.
                RemoveKeysMatchingPattern(String.Format("^LUG_{0}_Lug_Cylinder_Longitudinal_Rings\.(.*)$", i))
            End If
        Next


        'Updating Stack Stub and Stack Trunnion ID Values
        ReplaceValues("^LUG_(.*)_ID", "Lug_Stack_Stub", "Lug_Cylinder_Stub")
        ReplaceValues("^LUG_(.*)_ID", "Lug_Stack_Trunnion", "Lug_Cylinder_Trunnion")
        'Rename old key to new key for Stack Stub and Stack Trunnion
        ReplaceKeys("^LUG_(.*)_Lug_Stack_Stub(.*)$", String.Format("LUG_$1_{0}$2", "Lug_Cylinder_Stub"), True)
        ReplaceKeys("^LUG_(.*)_Lug_Stack_Trunnion(.*)$", String.Format("LUG_$1_{0}$2", "Lug_Cylinder_Trunnion"), True)

        'Update Lug Material Keys
        ReplaceKeys("^LUG_(\d+)_LookupMatlSpec$", "LUG_$1_Material.LookupMatlSpec", True)
        ReplaceKeys("^LUG_(\d+)_OverrideMatlSpec$", "LUG_$1_Material.OverrideMatlSpec", True)
        ReplaceKeys("^LUG_(\d+)_Override$", "LUG_$1_Material.Override", True)
        ReplaceKeys("^LUG_(\d+)_Density$", "LUG_$1_Material.Density", True)
        ReplaceKeys("^LUG_(\d+)_Temperature$", "LUG_$1_Material.Temperature", True)
        ReplaceKeys("^LUG_(\d+)_Fy$", "LUG_$1_Material.Fy", True)
        ReplaceKeys("^LUG_(\d+)_E$", "LUG_$1_Material.E", True)
        ReplaceKeys("^LUG_(\d+)_Sa$", "LUG_$1_Material.Sa", True)
        ReplaceKeys("^LUG_(\d+)_Alpha$", "LUG_$1_Material.Alpha", True)
        ReplaceKeys("^LUG_(\d+)_Fu$", "LUG_$1_Material.Fu", True)

        'Updating wizard switches
        Dim curConfig As String = "Wiz_Lift_Stack"

        ' All three stack wizard selections collapse into the single Wiz_Lift_Stack value.
        ReplaceValues("^Config_Selected$", "Wiz_Stk_Lugs", curConfig)
        ReplaceValues("^Config_Selected$", "Wiz_Stk_Stubs", curConfig)
        ReplaceValues("^Config_Selected$", "Wiz_Stk_Truns", curConfig)

        'Remove copies of all three wizard switches (Wiz_Lift_Stack)
        ReplaceKeys("^Wiz_Stk_Lugs(.*)$", String.Format("{0}$1", curConfig), True)
        ReplaceKeys("^Wiz_Stk_Stubs(.*)$", String.Format("{0}$1", curConfig), True)
        ReplaceKeys("^Wiz_Stk_Truns(.*)$", String.Format("{0}$1", curConfig), True)
    End Sub
    Private Shared Sub LiftFileIO1060()
        'Updating Stack Lug Type Selection
        ReplaceValues("^.*_Config_.+\.Nw$", "2", "Vertical Sides")
        ReplaceValues("^.*_Config_.+\.Nw$", "3", "Vertical Sides & Bottom")
        ReplaceValues("^.*_Config_.+\.Nw$", "4", "All Sides")
    End Sub
    Private Shared Sub LiftFileIO1056()
        'Removing extra "."
        ReplaceKeys("^LUG_(.+)_\.Config_selected$", "LUG_$1_Config_selected", True)

        'Adding new key LUG_Fexx
        If ValretroFileIO.FileIODictionary.ContainsKey("Fexx") AndAlso ValretroFileIO.FileIODictionary.ContainsKey("LUG_NUM") Then
            For i As Double = 0 To Val(ValretroFileIO.FileIODictionary("LUG_NUM")) - 1
                If Not ValretroFileIO.FileIODictionary.ContainsKey(String.Format("LUG_{0}_Fexx", i)) Then
                    ValretroFileIO.FileIODictionary.Add(String.Format("LUG_{0}_Fexx", i), ValretroFileIO.FileIODictionary("Fexx"))
                End If
            Next
        End If
    End Sub
#End Region
End Class
