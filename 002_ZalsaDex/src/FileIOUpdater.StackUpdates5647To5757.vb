' Upgrades a saved file's key/value table so older saves match newer layouts. Each StackFileIO
' routine renames keys, rewrites stored values or adds derived entries in the shared
' ValretroFileIO.FileIODictionary, and changes its contents in place. A later routine therefore
' sees whatever earlier ones left behind. Key lists are usually copied with ToList before a loop,
' because the loop body adds, removes or renames entries while it walks them. ReplaceKeys is
' called with both literal key names and regular-expression patterns that use $1-style group
' references.
Imports ZalsaDex.EquipmentData
Imports ZalsaDex.Module_Flanges

Partial Public Class FileIOUpdater

    ''' <summary>
    ''' Goes through every key and changes the shape name MC9X25.5 to MC9X25.4 wherever it is the
    ''' stored value.
    ''' </summary>
    Private Shared Sub StackFileIO5757()
        Dim Keys = ValretroFileIO.FileIODictionary.Keys.ToList()
        For Each Key In Keys
            ShapeUpdate(Key, "MC9X25.5", "MC9X25.4")
        Next
    End Sub

    ''' <summary>
    ''' Changes the value of one key only when that key exists and currently holds OldShape, so keys
    ''' holding any other value are left alone.
    ''' </summary>
    Private Shared Sub ShapeUpdate(ByVal Key As String, ByVal OldShape As String, ByVal NewShape As String)
        If ValretroFileIO.FileIODictionary.ContainsKey(Key) AndAlso ValretroFileIO.FileIODictionary(Key) = OldShape Then
            ValretroFileIO.FileIODictionary(Key) = NewShape
        End If
    End Sub

    Private Shared Sub StackFileIO5752()
        ' Moves structural-flange STANDARD entries to the FLANGE_Specification layout. For
        ' example, R0_STRUCFLG_0_STANDARD becomes R0_STRUCFLG_0_FLANGE_Specification.
        Dim Keys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_STRUCFLG") AndAlso x.EndsWith("STANDARD")).ToList()

        For Each Key In Keys
            Dim newKey As String = Key.Replace("STANDARD", "FLANGE_Specification")
            ' Only Plate Flange and Angle Flange gain a WeldSize entry, with value 0.25, for
            ' example R0_STRUCFLG_0_FLANGE_WeldSize.
            If ValretroFileIO.FileIODictionary(Key).In("Plate Flange", "Angle Flange") Then
                Dim NewWeldKey As String = newKey.Replace("Specification", "WeldSize")
                ValretroFileIO.FileIODictionary.Add(NewWeldKey, 0.25)
            End If

            ReplaceKeys(Key, newKey, True)
        Next

        ' Rebuilds each nozzle's FlangeType into a set of FLANGE_ entries. Values come from the
        ' sibling keys ActualOuterDia, Thk, FlangeWidth and FlangeThk, which share the same
        ' prefix.
        Keys = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_Nozzle") AndAlso x.EndsWith("FlangeType")).ToList()
        For Each Key In Keys
            Dim newKey As String = Key.Replace("FlangeType", "FLANGE_Specification")
            Dim type As String = ValretroFileIO.FileIODictionary(Key)
            Dim DiaKey As String = Key.Replace("FlangeType", "ActualOuterDia")
            Dim TKey As String = Key.Replace("FlangeType", "Thk")
            Dim dia As Double = ValretroFileIO.FileIODictionary(DiaKey).ToDouble
            Dim t As Double = ValretroFileIO.FileIODictionary(TKey).ToDouble
            ' Diameters up to 12.75 are passed through ConvertActualToNominalDia. Larger ones are
            ' stored unchanged as the nominal diameter.
            Dim NominalDia As Double = If(dia <= 12.75, (New ClsPipeData).ConvertActualToNominalDia(dia), dia)


            Dim ODKey As String = newKey.Replace("Specification", "CylinderOD")
            ValretroFileIO.FileIODictionary.Add(ODKey, dia)

            Dim CylinderThkKey As String = newKey.Replace("Specification", "CylinderThk")
            ValretroFileIO.FileIODictionary.Add(CylinderThkKey, t)

            Dim NominalDiaKey As String = newKey.Replace("Specification", "NominalPipeDia")
            ValretroFileIO.FileIODictionary.Add(NominalDiaKey, NominalDia)

            Dim WidthKey As String = Key.Replace("FlangeType", "FlangeWidth")
            Dim ThkKey As String = Key.Replace("FlangeType", "FlangeThk")
            Dim width As Double = ValretroFileIO.FileIODictionary(WidthKey).ToDouble
            Dim Thk As Double = ValretroFileIO.FileIODictionary(ThkKey).ToDouble
            ' When the saved width or thickness is effectively zero, both are taken from a
            ' ClsFlange built for this type and size. Width is half the gap between the flange OD
            ' and the pipe diameter: an OD of 19 on a 12.75 pipe gives (19 - 12.75) / 2 = 3.125.
            If width.IsZero(0.0001) OrElse Thk.IsZero(0.0001) Then
                Dim tempFlange As New ClsFlange(type,
                                       NominalDia,
                                       t, 0.25, 1)
                width = (tempFlange.OD.Inches - dia) / 2
                Thk = tempFlange.T.Inches
            End If

            ' A weight is stored, with WeightOverride set to True, for every type except None.
            If type.NotIn("None") Then
                Const rho As Integer = 490
                Dim Weight As Double
                If width > 0 AndAlso Thk > 0 Then
                    ' Ring area times thickness, scaled by rho and divided by 12^3. For dia 10,
                    ' width 2 and Thk 1: pi/4 * (14^2 - 10^2) = 75.40, then 75.40 * 490 / 1728 =
                    ' 21.38.
                    Weight = pi / 4 * ((dia + width * 2) ^ 2 - dia ^ 2) * Thk * rho / 12 ^ 3
                Else
                    Weight = 0
                End If

                Dim WeightKey As String = newKey.Replace("Specification", "WeightManual")
                ValretroFileIO.FileIODictionary.Add(WeightKey, Weight)
                Dim WeightOverrideKey As String = newKey.Replace("Specification", "WeightOverride")
                ValretroFileIO.FileIODictionary.Add(WeightOverrideKey, True)
            End If

            ' Plate and angle flanges also get explicit geometry. OD is the pipe diameter plus two
            ' widths, and BCD is the pipe diameter plus one width, so dia 10 with width 2 gives OD
            ' 14 and BCD 12.
            If ValretroFileIO.FileIODictionary(Key).In("Plate Flange", "Angle Flange") Then
                Dim ODKey2 As String = newKey.Replace("Specification", "OD")
                ValretroFileIO.FileIODictionary.Add(ODKey2, dia + width * 2)
                Dim BCDKey As String = newKey.Replace("Specification", "BCD")
                ValretroFileIO.FileIODictionary.Add(BCDKey, dia + width)
                Dim tkey2 As String = newKey.Replace("Specification", "T")
                ValretroFileIO.FileIODictionary.Add(tkey2, Thk)
                Dim WeldSizeKey As String = newKey.Replace("Specification", "WeldSize")
                ValretroFileIO.FileIODictionary.Add(WeldSizeKey, 0.25)
            End If

            ' Only ANSI B16.5 150# Flange maps to Slip-On. Every other value, None included, maps
            ' to Weld Neck.
            Select Case ValretroFileIO.FileIODictionary(Key)
                Case "ANSI B16.5 150# Flange"
                    ValretroFileIO.FileIODictionary.Add(newKey.Replace("Specification", "FlangeType"), "Slip-On")
                Case Else
                    ValretroFileIO.FileIODictionary.Add(newKey.Replace("Specification", "FlangeType"), "Weld Neck")
            End Select

            ' The rename comes last because the lookups above still read the value under the old
            ' FlangeType key.
            ReplaceKeys(Key, newKey, True)

        Next

    End Sub

    Private Shared Sub StackFileIO5745()

        ' Goes through every entry and corrects two shape names: MC9X25.5 becomes MC9X25.4 and
        ' C8X13.7 becomes C8X13.75.
        Dim Keys = ValretroFileIO.FileIODictionary.Keys.ToList
        For Each Key In Keys
            If ValretroFileIO.FileIODictionary(Key) = "MC9X25.5" Then ValretroFileIO.FileIODictionary(Key) = "MC9X25.4"
            If ValretroFileIO.FileIODictionary(Key) = "C8X13.7" Then ValretroFileIO.FileIODictionary(Key) = "C8X13.75"
        Next

    End Sub

    Private Shared Sub StackFIleIO5742()
        ' Piping NOM_DIA values saved as text are rebuilt from their leading number. For example,
        ' "6 xx" is parsed as 6 and replaced with GetDiaDual(6).
        Dim Keys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_Piping") AndAlso x.EndsWith("NOM_DIA")).ToList
        For Each Key In Keys
            Dim value As String = ValretroFileIO.FileIODictionary(Key)
            Dim position As Integer = value.IndexOf(" ")
            ' A value with no space, or one that starts with a space, is left unchanged.
            If position > 0 Then
                Dim SystemSize As Double = value.Substring(0, position).ToDouble
                ValretroFileIO.FileIODictionary(Key) = ClsPipeData.GetDiaDual(SystemSize)
            End If
        Next
    End Sub

    Private Shared Sub StackFIleIO5741()
        ' Applies the same leading-number conversion to nozzle NomDiaDual values.
        Dim Keys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_Nozzle") AndAlso x.EndsWith("NomDiaDual")).ToList
        For Each Key In Keys
            Dim value As String = ValretroFileIO.FileIODictionary(Key)
            Dim position As Integer = value.IndexOf(" ")
            If position > 0 Then
                Dim SystemSize As Double = value.Substring(0, position).ToDouble
                ValretroFileIO.FileIODictionary(Key) = ClsPipeData.GetDiaDual(SystemSize)
            End If
        Next
    End Sub

    Private Shared Sub StackFIleIO5734()
        ' Lift and tail lug IDs are updated first. The value renames below then turn the Stack
        ' stub and trunnion IDs on those same keys into their Cylinder equivalents.
        UpdateLugID("LIFT.LIFT_CONFIG", "LIFT.LIFTID")
        UpdateLugID("LIFT.TAIL_CONFIG", "LIFT.TAILID")
        ReplaceValue("LIFT.LIFTID", "Lug_Stack_Stub", "Lug_Cylinder_Stub")
        ReplaceValue("LIFT.LIFTID", "Lug_Stack_Trunnion", "Lug_Cylinder_Trunnion")
        ReplaceValue("LIFT.TAILID", "Lug_Stack_Stub", "Lug_Cylinder_Stub")
        ReplaceValue("LIFT.TAILID", "Lug_Stack_Trunnion", "Lug_Cylinder_Trunnion")
    End Sub

    Private Shared Sub StackFileIO5718()
        ' A value of "0" means no vortex life was found, and in that case nothing is copied to the
        ' fatigue settings.
        Dim vibService As String = "0"
        Dim VortexCode As String = ""
        ' If CODES.VORTEX is missing, VortexCode matches neither case below and the routine exits.
        ValretroFileIO.FileIODictionary.TryGetValue("CODES.VORTEX", VortexCode)
        Select Case VortexCode
            Case "Code_Vortex_STS16"
                vibService = ValretroFileIO.FileIODictionary("CODES.VORTEX.STS16.LIFE")
            Case "Code_Vortex_STS21"
                vibService = ValretroFileIO.FileIODictionary("CODES.VORTEX.STS21.LIFE")
        End Select

        If vibService = "0" Then Exit Sub

        Dim FatigueCode As String = ""
        ValretroFileIO.FileIODictionary.TryGetValue("CODES.FATIGUE", FatigueCode)
        ' The vortex life is copied only into the AISC36010 or None fatigue life. Any other
        ' fatigue code is left untouched.
        Select Case FatigueCode
            Case "Code_Fatigue_AISC36010"
                ValretroFileIO.FileIODictionary("CODES.FATIGUE.AISC36010.LIFE") = vibService
            Case "Code_Fatigue_None"
                ValretroFileIO.FileIODictionary("CODES.FATIGUE.NONE.LIFE") = vibService
        End Select
    End Sub

    Private Shared Sub StackFileIO5717()
        ReplaceValues("R0_Baseplate_TensionSTS", "ASME STS-1-2016", "ASME STS-1")

        ' Renames the flange material's Hot_ keys to neutral names for every flange index captured
        ' by (.*). Hot_Allow becomes Sa and Hot_Tensile becomes Fu.
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_Temp$", "R0_STRUCFLG_$1_MATL_FLANGE_Temperature", True)
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_Fy$", "R0_STRUCFLG_$1_MATL_FLANGE_Fy", True)
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_E$", "R0_STRUCFLG_$1_MATL_FLANGE_E", True)
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_Allow$", "R0_STRUCFLG_$1_MATL_FLANGE_Sa", True)
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_Alpha$", "R0_STRUCFLG_$1_MATL_FLANGE_Alpha", True)
        ReplaceKeys("^R0_STRUCFLG_(.*)_MATL_FLANGE_Hot_Tensile$", "R0_STRUCFLG_$1_MATL_FLANGE_Fu", True)

        ReplaceKeyContains("R0_Floor_Material_Hot_Temp", "R0_Floor_Material_Temperature")
        ReplaceKeyContains("R0_Floor_Material_Hot_Sa", "R0_Floor_Material_Sa")
        ReplaceKeyContains("R0_Floor_Material_MatlSpec", "R0_Floor_Material_LookupMatlSpec")

        ' MatlOverride is renamed before Matl, because the text R0_Baseplate_Matl is a leading
        ' part of the override key.
        ReplaceKeyContains("R0_Baseplate_MatlOverride", "R0_Baseplate_Material_Override")
        ReplaceKeyContains("R0_Baseplate_Fyh", "R0_Baseplate_Material_Fy")
        ReplaceKeyContains("R0_Baseplate_Eh", "R0_Baseplate_Material_E")
        ReplaceKeyContains("R0_Baseplate_Dens", "R0_Baseplate_Material_Density")
        ReplaceKeyContains("R0_Baseplate_Temph", "R0_Baseplate_Material_Temperature")
        ReplaceKeyContains("R0_Baseplate_Matl", "R0_Baseplate_Material_OverrideMatlSpec")

        ' The support chair follows the same order, renaming its longer MatlOverride name before
        ' Matl.
        ReplaceKeyContains("R0_SupportChair_MatlOverride", "R0_SupportChair_Material_Override")
        ReplaceKeyContains("R0_SupportChair_Fyh", "R0_SupportChair_Material_Fy")
        ReplaceKeyContains("R0_SupportChair_Eh", "R0_SupportChair_Material_E")
        ReplaceKeyContains("R0_SupportChair_Dens", "R0_SupportChair_Material_Density")
        ReplaceKeyContains("R0_SupportChair_Temph", "R0_SupportChair_Material_Temperature")
        ReplaceKeyContains("R0_SupportChair_Matl", "R0_SupportChair_Material_OverrideMatlSpec")
    End Sub

    Private Shared Sub StackFileIO5715()
        ' Replaces the space in the stiffener Top Elev and Bot Elev key names with an underscore.
        ReplaceKeys("^R0_StiffVer_(.*)_Top Elev$", "R0_StiffVer_$1_Top_Elev", True)
        ReplaceKeys("^R0_StiffVer_(.*)_Bot Elev$", "R0_StiffVer_$1_Bot_Elev", True)

        ReplaceKeyContains("R0_Nozzle_Num", "R0_Nozzle_Count")
        ' Piping NOM_DIA values go through GetDiaDual unless the document version is exactly 5715.
        If DocumentVersion <> "5715" Then NewValueFromOldValue("^R0_Piping_(.*)_NOM_DIA$", Function(oldValue) ClsPipeData.GetDiaDual(oldValue))

        ' Collapses the double underscore before NozzleLoads and keeps whatever follows it. For
        ' example, R0_Nozzle_1__NozzleLoads_X becomes R0_Nozzle_1_NozzleLoads_X.
        ReplaceKeys("^R0_Nozzle_(.*)__NozzleLoads(.*)$", "R0_Nozzle_$1_NozzleLoads$2", True)
        ReplaceKeys("^R0_Nozzle_(.*)_NozzleLoads_Num$", "R0_Nozzle_$1_NozzleLoads_Count", True)

        ' Stored flags 0 and 1 for the load's Local setting become the words Global and Local.
        ReplaceValues("^R0_Nozzle_(.*)_NozzleLoads_(.*)_Local$", "0", "Global")
        ReplaceValues("^R0_Nozzle_(.*)_NozzleLoads_(.*)_Local$", "1", "Local")

        ' The TLD count is decided before the single R0_TLD_ entries are moved to index 0. After
        ' the move, R0_TLD_Bot no longer exists to be tested.
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_TLD_Bot") Then ValretroFileIO.FileIODictionary("R0_TLD_Count") = "1" Else ValretroFileIO.FileIODictionary("R0_TLD_Count") = "0"

        ReplaceKeyContains("R0_TLD_Bot", "R0_TLD_0_Bot")
        ReplaceKeyContains("R0_TLD_Top", "R0_TLD_0_Top")
        ReplaceKeyContains("R0_TLD_Width", "R0_TLD_0_Width")
        ReplaceKeyContains("R0_TLD_Plat", "R0_TLD_0_Plat")
        ReplaceKeyContains("R0_TLD_Steel_Weight", "R0_TLD_0_Steel_Weight")
        ReplaceKeyContains("R0_TLD_Fluid_Weight", "R0_TLD_0_Fluid_Weight")

        ReplaceKeyContains("R0_Platform_Num", "R0_Platform_Count")
        ReplaceKeyContains("R0_Jacket_NUM", "R0_Jacket_Count")
        ReplaceKeyContains("R0_ExtLoad_NUM", "R0_ExtLoad_Count")
        ReplaceKeyContains("R0_Refractory_NUM", "R0_Refractory_Count")
    End Sub

    Private Shared Sub StackFileIO5713()
        ' Renames the NUM counters for uniform and concentrated general attachments to Count.
        ReplaceKeyContains("R0_GenAttachUni_NUM", "R0_GenAttachUni_Count")
        ReplaceKeyContains("R0_GenAttachConc_NUM", "R0_GenAttachConc_Count")
    End Sub

    Private Shared Sub StackFileIO5705()
        ' For metric files saved at version 5700 or later, a warning about temperature values is
        ' shown, but not during batch processing.
        If ValretroFileIO.FileIODictionary("Units").ToUpper = "METRIC" AndAlso CDbl(ValretroFileIO.FileIODictionary("VersionNum")) >= 5700 Then
            If Not BatchTools.IsBatchProcess Then ValretroBox.Show("This file was saved for a version with a known problem regarding temperature conversion. Please double check temperature values for Riser material, Structural Flanges, Floor, Baseplate and/or Support Chair. These are the areas where a bug could have been introduced.  We are sorry for the inconvenience.", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
        End If
        ' The deadman renames run as a chain, and each step matches keys produced by the step
        ' before. Steps 237 to 239 must run before 240, because they match the singular Deadman.
        ReplaceKeys("^R0_Deadman_Num$", "R0_Deadman_Count", True)
        ' Traced example: R0_Deadman_Elev_2_Item_3 becomes R0_Deadman_2_Elev_Item_3, then
        ' R0_Deadmen_2_Elev_Item_3 at 240, then R0_Deadmen_2_Deadman_3_Elev at 242.
        ReplaceKeys("^R(\d+)_Deadman_Elev_(\d+)_(.*)$", "R$1_Deadman_$2_Elev_$3", True)
        ReplaceKeys("^R(\d+)_Deadman_Radius_(\d+)_(.*)$", "R$1_Deadman_$2_Radius_$3", True)
        ReplaceKeys("^R(\d+)_Deadman_Orien_(\d+)_(.*)$", "R$1_Deadman_$2_Orien_$3", True)
        ReplaceKeys("^R(\d+)_Deadman_(.*)$", "R$1_Deadmen_$2", True)
        ' Per-group counts follow the same path: R0_Deadman_Elev_2_Count ends as
        ' R0_Deadmen_2_Deadman_Count.
        ReplaceKeys("^R(\d+)_Deadmen_(.*)_Elev_Count$", "R$1_Deadmen_$2_Deadman_Count", True)
        ReplaceKeys("^R(\d+)_Deadmen_(\d+)_Elev_Item_(\d+)$", "R$1_Deadmen_$2_Deadman_$3_Elev", True)
        ReplaceKeys("^R(\d+)_Deadmen_(\d+)_Radius_Item_(\d+)$", "R$1_Deadmen_$2_Deadman_$3_Radius", True)
        ReplaceKeys("^R(\d+)_Deadmen_(\d+)_Orien_Item_(\d+)$", "R$1_Deadmen_$2_Deadman_$3_Orien", True)
    End Sub

    Private Shared Sub StackFileIO5692()
        ' Changes the prefix R0_BP to R0_Baseplate_, so R0_BPThk becomes R0_Baseplate_Thk.
        Dim Keys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_BP")).ToList
        For Each Key In Keys
            ReplaceKeys(Key, Key.Replace("R0_BP", "R0_Baseplate_"), True)
        Next

        ' These three baseplate settings had no prefix and are renamed only when present.
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_StraddleCenterlines") Then ReplaceKeys("R0_StraddleCenterlines", "R0_Baseplate_StraddleCenterlines", True)
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_BoltDesignBasis") Then ReplaceKeys("R0_BoltDesignBasis", "R0_Baseplate_BoltDesignBasis", True)
        If ValretroFileIO.FileIODictionary.ContainsKey("R0_SupportType") Then ReplaceKeys("R0_SupportType", "R0_Baseplate_SupportType", True)

        ' This type test reads the new R0_Baseplate_ name, so it must run after the prefix rename
        ' above. For a Support Lug Chair, every R0_Baseplate key moves on to R0_SupportChair.
        If ValretroFileIO.FileIODictionary("R0_Baseplate_Type") = "Support Lug Chair" Then
            Dim SupportKeys = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("R0_Baseplate")).ToList()

            For Each Key In SupportKeys
                ReplaceKeys(Key, Key.Replace("R0_Baseplate", "R0_SupportChair"), True)
            Next
        End If
    End Sub

    Private Shared Sub StackFileIO5689()
        ' Sets the R0_INCLUDE flag to True, overwriting any value already stored.
        ValretroFileIO.FileIODictionary("R0_INCLUDE") = True
    End Sub

    Private Shared Sub StackFileIO5684()
        ' Renames GProgVerNum to VersionNum, but only in files that still carry the old key.
        If ValretroFileIO.FileIODictionary.ContainsKey("GProgVerNum") Then ReplaceKeys("GProgVerNum", "VersionNum", True)
    End Sub

    Private Shared Sub StackFileIO5683()
        ' Puts the R0_ prefix in front of every SETTINGS_GUY_ key.
        Dim SettingKeys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.StartsWith("SETTINGS_GUY_")).ToList()

        For Each Key In SettingKeys
            ReplaceKeys(Key, Key.Replace("SETTINGS_GUY_", "R0_SETTINGS_GUY_"), True)
        Next

        ' Changes R0.DAMP_CRITERIA to DAMPCRITERIA in key names. A key that contains DAMP_CRITERIA
        ' without that exact prefix keeps its name.
        Dim DampingCriteriaKeys As List(Of String) = ValretroFileIO.FileIODictionary.Keys.Where(Function(x) x.Contains("DAMP_CRITERIA")).ToList()
        For Each Key In DampingCriteriaKeys
            ReplaceKeys(Key, Key.Replace("R0.DAMP_CRITERIA", "DAMPCRITERIA"), True)
        Next

        'now take Load Type line of Oper to Operating as that was a change that happened
        Dim NewKeys As New List(Of String)
        ' Matching keys are only collected here and changed in the next loop, so the dictionary is
        ' not altered while its Keys are being walked. Both the key test and the value test ignore
        ' case.
        For Each key In ValretroFileIO.FileIODictionary.Keys
            Dim o = ValretroFileIO.FileIODictionary(key)
            If key.ToLower.Contains("type") AndAlso TypeOf (o) Is String AndAlso o.ToLower = "oper" Then NewKeys.Add(key)
        Next

        For Each key In NewKeys
            ReplaceValue(key, "Oper", "Operating")
        Next
    End Sub

    Private Shared Sub StackFileIO5674()
        Dim StructCount As Integer = 0
        ' StructCount starts at 0, so the loop does nothing when no flange count is read.
        ValretroFileIO.LineIO("R0_STRUCFLG_Count", StructCount, 0)
        For i As Integer = 0 To StructCount - 1
            Dim StructTWKey As String = String.Format("R0_STRUCFLG_{0}_TW", i)
            Dim StructTWInside As String = String.Format("{0}INSIDE", StructTWKey)
            Dim StructTWOutside As String = String.Format("{0}OUTSIDE", StructTWKey)
            ' As soon as one flange already has a TWINSIDE key, the whole loop stops, including
            ' for every later index.
            If ValretroFileIO.FileIODictionary.ContainsKey(StructTWInside) Then Exit For
            ' Each TW key becomes TWINSIDE, and TWOUTSIDE is added as a copy of it. For example,
            ' R0_STRUCFLG_1_TW becomes R0_STRUCFLG_1_TWINSIDE, plus R0_STRUCFLG_1_TWOUTSIDE
            ' holding the same value.
            ReplaceKeys(StructTWKey, StructTWInside, True)
            ValretroFileIO.FileIODictionary.Add(StructTWOutside, ValretroFileIO.FileIODictionary(StructTWInside))
        Next
    End Sub

    Private Shared Sub StackFileIO5647()
        'this only applies to FileIO in 1st generation BatchXML which was prior to introduction of items in ctrcmtr
        Dim BaseNames As String() = {"StiffRing", "Breach", "StiffVer"}
        ' Each suffix belongs to the base name at the same position, so StiffRing keys have no
        ' suffix, Breach uses VStiff_ and StiffVer uses CStiff_.
        Dim SuffixNames As String() = {"", "VStiff_", "CStiff_"}
        For i As Integer = 0 To BaseNames.Count - 1
            Dim StiffRingCountKey As String = String.Format("R0_{0}_Count", BaseNames(i))
            If ValretroFileIO.FileIODictionary.ContainsKey(StiffRingCountKey) AndAlso CDbl(ValretroFileIO.FileIODictionary(StiffRingCountKey)) > 0 Then
                For j As Double = 0 To CDbl(ValretroFileIO.FileIODictionary(StiffRingCountKey)) - 1
                    Dim NumHolesKey As String = String.Format("R0_{0}_{1}_{2}Custom_Rectangle_Count", BaseNames(i), j, SuffixNames(i))
                    If ValretroFileIO.FileIODictionary.ContainsKey(NumHolesKey) AndAlso CDbl(ValretroFileIO.FileIODictionary(NumHolesKey)) > 0 Then
                        Dim Kept As Double = 0
                        ' The loop's upper bound is read once at the start. Decrementing the count
                        ' below therefore does not shorten this walk over the original rectangles.
                        For k As Double = 0 To CDbl(ValretroFileIO.FileIODictionary(NumHolesKey)) - 1
                            Dim KeyPartA As String = String.Format("R0_{0}_{1}_{2}Custom_Rectangle_{3}", BaseNames(i), j, SuffixNames(i), k)
                            Dim DX As Double = CDbl(ValretroFileIO.FileIODictionary($"{KeyPartA}_Dx"))
                            Dim DY As Double = CDbl(ValretroFileIO.FileIODictionary($"{KeyPartA}_Dy"))

                            ' A rectangle whose Dx and Dy are both effectively zero is dropped:
                            ' its five entries are removed and the stored count drops by one.
                            If DX.IsZero(0.0001) AndAlso DY.IsZero(0.0001) Then
                                ValretroFileIO.FileIODictionary.Remove($"{KeyPartA}_Description")
                                ValretroFileIO.FileIODictionary.Remove($"{KeyPartA}_Dx")
                                ValretroFileIO.FileIODictionary.Remove($"{KeyPartA}_Dy")
                                ValretroFileIO.FileIODictionary.Remove($"{KeyPartA}_Xc")
                                ValretroFileIO.FileIODictionary.Remove($"{KeyPartA}_Yc")
                                ValretroFileIO.FileIODictionary(NumHolesKey) -= 1
                            Else
                                ' Kept rectangles move down to close any gap left by dropped ones.
                                If k <> Kept Then
                                    Dim KeyPartB As String = String.Format("R0_{0}_{1}_{2}Custom_Rectangle_{3}", BaseNames(i), j, SuffixNames(i), Kept)
                                    For Each Suffix In {"_Description", "_Dx", "_Dy", "_Xc", "_Yc"}
                                        If ValretroFileIO.FileIODictionary.ContainsKey(KeyPartA & Suffix) Then
                                            ValretroFileIO.FileIODictionary(KeyPartB & Suffix) = ValretroFileIO.FileIODictionary(KeyPartA & Suffix)
                                            ValretroFileIO.FileIODictionary.Remove(KeyPartA & Suffix)
                                        End If
                                    Next
                                End If
                                ' Kept is the next free index. With three rectangles where number
                                ' 1 is empty, rectangle 0 stays, rectangle 1 is removed, rectangle
                                ' 2 moves to index 1, and the count ends at 2.
                                Kept += 1
                            End If
                        Next
                    End If
                Next
            End If

        Next
    End Sub


End Class
