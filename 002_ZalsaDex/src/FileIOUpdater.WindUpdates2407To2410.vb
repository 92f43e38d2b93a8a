' Upgrades the flat key/value store FileIODictionary of an older wind-load file in three steps:
' WindFileIO2407, WindFileIO2408 and WindFileIO2410. Each step renames keys, rewrites values and
' adds entries through the shared helpers ReplaceKeys, ReplaceValue, ReplaceValues and GetValue.
' WindFileIO2408 reads "Structures.Building..." keys that only the consolidation at the end of
' WindFileIO2407 produces, so the steps must run in that order. Within WindFileIO2407, every
' rename of a "Building." or "OtherStruc." key must come before those keys are moved under
' "Structures.". Booleans assigned into the string-valued store end up as "True" or "False".
Imports System.Text.RegularExpressions

Partial Public Class FileIOUpdater

    Private Shared Sub WindFileIO2407()
        ' Keys ending in ".Vult" under a "GENERAL_" prefix are collapsed to the single key "V"
        ' before the per-standard block runs.
        ReplaceKeys("^GENERAL_(.*)\.Vult$", "V", True)

        'Fix type for standard-specific CC Location Enums which "munged" into global enums
        Dim seSR As String = "Setting.WindBasis"
        ' Removes the standard prefix from wind speed, category, exposure and the C&C and MWFRS
        ' settings so that later code can use plain keys. Only the five listed standards are
        ' handled. Any other Standard value keeps its prefixed keys and gets no WindBasis. The
        ' seSR variable is reused further down for a different key.
        Select Case FileIODictionary("Standard")
            Case "ASCE 7-05"
                ReplaceKeys("GENERAL_A705.V", "V", True)
                ReplaceKeys("GENERAL_A705.CATEGORY", "CATEGORY", True)
                ReplaceKeys("GENERAL_A705.EXPOSURE", "EXPOSURE", True)
                ReplaceKeys("Setting.A705_CC.CCType", "CCType", True)
                ReplaceKeys("Setting.A705_MWFRS.MWFRSType", "MWFRSType", True)
                ' For ASCE 7-05, a true Include_Load_Factor gives "LRFD" and false gives "ASD".
                ' The other four standards below map true to "ASD" and false to "LRFD".
                FileIODictionary(seSR) = If(CBool(GetValue("Setting.Include_Load_Factor", "False")), "LRFD", "ASD")
                ReplaceKeys("Setting.A705_CC.CCSummary", "CCSummary", True)
                ReplaceKeys("Setting.A705_CC.CCSummary_InclOH", "CCSummary_InclOH", True)
                ReplaceKeys("Setting.A705_CC.CCArea", "CCArea", True)
            Case "ASCE 7-10"
                ReplaceKeys("GENERAL_A710.V", "V", True)
                ReplaceKeys("GENERAL_A710.CATEGORY", "CATEGORY", True)
                ReplaceKeys("GENERAL_A710.EXPOSURE", "EXPOSURE", True)
                ReplaceKeys("Setting.A710_CC.CCType", "CCType", True)
                ReplaceKeys("Setting.A710_MWFRS.MWFRSType", "MWFRSType", True)
                FileIODictionary(seSR) = If(CBool(GetValue("Setting.Include_Load_Factor", "False")), "ASD", "LRFD")
                ReplaceKeys("Setting.A710_CC.CCSummary", "CCSummary", True)
                ReplaceKeys("Setting.A710_CC.CCSummary_InclOH", "CCSummary_InclOH", True)
                ReplaceKeys("Setting.A710_CC.CCArea", "CCArea", True)
            Case "ASCE 7-16"
                ReplaceKeys("GENERAL_A716.V", "V", True)
                ReplaceKeys("GENERAL_A716.CATEGORY", "CATEGORY", True)
                ReplaceKeys("GENERAL_A716.EXPOSURE", "EXPOSURE", True)
                ReplaceKeys("Setting.A716_CC.CCType", "CCType", True)
                ReplaceKeys("Setting.A716_MWFRS.MWFRSType", "MWFRSType", True)
                FileIODictionary(seSR) = If(CBool(GetValue("Setting.Include_Load_Factor", "False")), "ASD", "LRFD")
                ReplaceKeys("Setting.A716_CC.CCSummary", "CCSummary", True)
                ReplaceKeys("Setting.A716_CC.CCSummary_InclOH", "CCSummary_InclOH", True)
                ReplaceKeys("Setting.A716_CC.CCArea", "CCArea", True)
            Case "FBC 2017"
                ReplaceKeys("GENERAL_FBC17.V", "V", True)
                ReplaceKeys("GENERAL_FBC17.CATEGORY", "CATEGORY", True)
                ReplaceKeys("GENERAL_FBC17.EXPOSURE", "EXPOSURE", True)
                ReplaceKeys("Setting.FBC17_CC.CCType", "CCType", True)
                ReplaceKeys("Setting.FBC17_MWFRS.MWFRSType", "MWFRSType", True)
                FileIODictionary(seSR) = If(CBool(GetValue("Setting.Include_Load_Factor", "False")), "ASD", "LRFD")
                ReplaceKeys("Setting.FBC17_CC.CCSummary", "CCSummary", True)
                ReplaceKeys("Setting.FBC17_CC.CCSummary_InclOH", "CCSummary_InclOH", True)
                ReplaceKeys("Setting.FBC17_CC.CCArea", "CCArea", True)
            Case "FBC 2020"
                ReplaceKeys("GENERAL_FBC20.V", "V", True)
                ReplaceKeys("GENERAL_FBC20.CATEGORY", "CATEGORY", True)
                ReplaceKeys("GENERAL_FBC20.EXPOSURE", "EXPOSURE", True)
                ReplaceKeys("Setting.FBC20_CC.CCType", "CCType", True)
                ReplaceKeys("Setting.FBC20_MWFRS.MWFRSType", "MWFRSType", True)
                FileIODictionary(seSR) = If(CBool(GetValue("Setting.Include_Load_Factor", "False")), "ASD", "LRFD")
                ReplaceKeys("Setting.FBC20_CC.CCSummary", "CCSummary", True)
                ReplaceKeys("Setting.FBC20_CC.CCSummary_InclOH", "CCSummary_InclOH", True)
                ReplaceKeys("Setting.FBC20_CC.CCArea", "CCArea", True)
            Case Else
        End Select
        ' This has to come after the Select, because a plain "MWFRSType" key only exists once a
        ' standard-specific key has been renamed above.
        ReplaceValue("MWFRSType", "No Analysis", "None")

        'Update to be standard agnostic
        ReplaceKeys("^Setting\.(.*)_CC.CCType$", "CCAnalysis", True)

        'Update NumStories & flags to be standard agnostic
        ReplaceKeys("^Setting\.(.*)_MWFRS.NUM_STORIES$", "Setting.NUM_STORIES", True)
        ' Each standard-specific MWFRS flag is collapsed into one Setting key, whatever standard
        ' prefix it had.
        ReplaceKeys("^Setting\.(.*)_MWFRS.FLEXIBLE_DIAPHRAGM$", "Setting.FLEXIBLE_DIAPHRAGM", True)
        ReplaceKeys("^Setting\.(.*)_MWFRS.LIGHT_FRAME$", "Setting.LIGHT_FRAME", True)

        'Update Building width/length keys
        ReplaceKeys("^Building\.(.*)\.W$", "Building.$1.BldgWidth", True)
        ' Two older spellings, W and BldgWid, both end up as BldgWidth. In the same way, L and
        ' BldgLen both become BldgDepth in the lines below.
        ReplaceKeys("^Building\.(.*)\.BldgWid$", "Building.$1.BldgWidth", True)
        ReplaceKeys("^Building\.(.*)\.L$", "Building.$1.BldgDepth", True)
        ReplaceKeys("^Building\.(.*)\.BldgLen$", "Building.$1.BldgDepth", True)

        'Update Building eave/roof height keys
        ReplaceKeys("^Building\.(.*)\.EHt$", "Building.$1.EaveHt", True)
        ReplaceKeys("^Building\.(.*)\.RoofHt$", "Building.$1.EaveHt", True)

        'Update Building slope keys
        ReplaceKeys("^Building\.(.*)\.Slope_Input$", "Building.$1.Pitch", True)
        ' This runs after the Slope_Input rename, so an L-shaped Slope_Input first becomes Pitch
        ' and is then moved on to PitchEnd1.
        ReplaceKeys("^Building\.LShaped\.Pitch$", "Building.LShaped.PitchEnd1", True)
        ReplaceValue("Building.Gabled.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Flat.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.MonoSlope.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Arched.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Domed.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Hipped.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Mansard.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.GabledMultiSpan.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Sawtooth.EntryType", "Slope", "Pitch")
        ReplaceValue("Building.Stepped.EntryType", "Slope", "Pitch")
        ' The L-shaped building uses its own entry-type values (Pitch1, RidgeHt), unlike the
        ' single Pitch used by the other shapes.
        ReplaceValue("Building.LShaped.EntryType", "Slope", "Pitch1")
        ReplaceValue("Building.LShaped.EntryType", "Ridge", "RidgeHt")

        'Update Building base width/length keys
        ReplaceKeys("^Building\.(.*)\.HorizontalWidth$", "Building.$1.L", True)
        ReplaceKeys("^Building\.(.*)\.RidgeLength", "Building.$1.D", True)

        'Update Building "theta" keys
        ReplaceKeys("^Building\.(.*)\.RoofSlope", "Building.$1.Theta", True)

        ReplaceKeys("^Building\.Open(.*)\.h", "Building.Open$1.H", True)

        ReplaceKeys("Setting.Override_Kd", "Setting.OverrideKd", True)
        ' A numeric override such as "0.85" is copied into Setting.Kd, and the flag becomes True.
        ' Any other value sets the flag to False, including "True", "False", or a number at or
        ' below zero.
        If Not {"True", "False"}.Contains(
            FileIODictionary("Setting.OverrideKd")) AndAlso CDbl(FileIODictionary("Setting.OverrideKd")) > 0 Then
            FileIODictionary("Setting.Kd") = FileIODictionary("Setting.OverrideKd")
            FileIODictionary("Setting.OverrideKd") = True
        Else
            'change value of override Kd to boolean
            FileIODictionary("Setting.OverrideKd") = False
        End If

        'Rename Natural Frequency to point to container
        ReplaceKeys("Setting.NF", "Setting.NFEstimation.NaturalFrequency", True)

        ReplaceKeys("Setting.Override_G", "Setting.OverrideG", True)
        ' Setting.G and OverrideG follow the same rule as Kd. For example, "0.85" is copied to
        ' Setting.G and OverrideG becomes True, while "0" makes OverrideG False.
        If Not {"True", "False"}.Contains(
            FileIODictionary("Setting.OverrideG")) AndAlso CDbl(FileIODictionary("Setting.OverrideG")) > 0 Then
            FileIODictionary("Setting.G") = FileIODictionary("Setting.OverrideG")
            FileIODictionary("Setting.OverrideG") = True
        Else
            FileIODictionary("Setting.OverrideG") = False
        End If

        'Add .Count to overhang entries
        ReplaceKeys("Building.Hipped.Overhangs_Num", "Building.Hipped.Overhangs.Count", True)
        ReplaceKeys("Building.Gabled.Overhangs_Num", "Building.Gabled.Overhangs.Count", True)
        ReplaceKeys("Building.Monoslope.Overhangs_Num", "Building.Monoslope.Overhangs.Count", True)
        ReplaceKeys("Building.Arched.Overhangs_Num", "Building.Arched.Overhangs.Count", True)
        ReplaceKeys("Building.Mansard.Overhangs_Num", "Building.Mansard.Overhangs.Count", True)
        ReplaceKeys("Building.Dome.Overhangs_Num", "Building.Dome.Overhangs.Count", True)
        ReplaceKeys("Building.Flat.Overhangs_Num", "Building.Flat.Overhangs.Count", True)


        'Fix Structures with missing "structype"
        If GetValue("Setting.StrucType", "") = "Other" Then
            ' When no OtherType is stored, the structure type falls back to "Freestanding Wall".
            FileIODictionary("Setting.StrucType") = GetValue("OtherStruc.OtherType", "Freestanding Wall")
        End If

        ' This reads OtherType again, defaulting to the structure type. A file with StrucType "Other" but
        ' no OtherType gets the fallback type above, and its SolidSign entries are moved too.
        If GetValue("OtherStruc.OtherType", If(GetValue("Setting.StrucType", "") = "Freestanding Wall", "Freestanding Wall", "")) = "Freestanding Wall" Then
            ReplaceKeys("^OtherStruc\.SolidSign\.(\d+)$", "OtherStruc.FreestandingWall.$1", True)
        End If

        'Fix earlier bug that saved the Topography with "Axisymetrical" misspelled
        seSR = "Setting.TOPOGRAPHIC.HillType"
        ' String.Replace fixes the misspelling wherever it appears inside the stored value and
        ' leaves other text untouched.
        FileIODictionary(seSR) = FileIODictionary(seSR).Replace("Axisymetrical", "Axisymmetrical")

        'If overhangs have enter as "0" then change it to "None"
        ReplaceKeys("^Building\.(.+)\.Overhangs_Num$", "Building.$1.Overhangs.Count", True)
        ' Old singular "Overhang." entries are moved under "Overhangs." so that the OHType scan
        ' below finds them.
        ReplaceKeys("^Building\.(.+)\.Overhang\.(.+)$", "Building.$1.Overhangs.$2", True)
        Dim dict As New Dictionary(Of String, String)
        ' Changes are collected in a separate dictionary and applied after the loop, because
        ' writing to FileIODictionary while enumerating it would throw an
        ' InvalidOperationException.
        For Each entry As KeyValuePair(Of String, String) In FileIODictionary.Where(Function(keyValuePair) Regex.Match(keyValuePair.Key, "^Building\.(.+)\.Overhangs\.(.+)\.OHType$").Success)

            Dim Value As String = entry.Value
            ' "sofit" in any letter case becomes "Soffit". "0" and any value other than Soffit,
            ' Overhang or None become "None". For example, "Gutter" becomes "None", while
            ' "Overhang" is left as it is.
            If Value.ToUpper = "SOFIT" Then
                dict(entry.Key) = "Soffit"
            ElseIf Value = "0" Then
                dict(entry.Key) = "None"
            ElseIf Not {"Soffit", "Overhang", "None"}.Contains(Value) Then
                dict(entry.Key) = "None"
            End If
        Next
        For Each entry As KeyValuePair(Of String, String) In dict
            FileIODictionary(entry.Key) = entry.Value
        Next

        'Check Hipped Overhangs
        If GetValue("Building.Hipped.Overhangs.IsStd", "True") = "False" Then
            'Turn into Standard for simplicity
            FileIODictionary("Building.Hipped.Overhangs.IsStd") = "True"
            'Now see if any of the "old" overhang values held a "Soffit" designation
            Dim oh1 As String = GetValue("Building.Hipped.Overhangs.1.OHType", "")
            ' Slot 0 takes the first match in this priority order: side 1 Soffit, side 2 Soffit,
            ' side 1 Overhang, side 2 Overhang. Its OH defaults to "3" when the matching side has
            ' no size. With no match, slot 0 is set to None with size 0.
            Dim oh2 As String = GetValue("Building.Hipped.Overhangs.2.OHType", "")
            If oh1 = "Soffit" Then
                FileIODictionary("Building.Hipped.Overhangs.0.OHType") = "Soffit"
                FileIODictionary("Building.Hipped.Overhangs.0.OH") = GetValue("Building.Hipped.Overhangs.1.OH", "3")
            ElseIf oh2 = "Soffit" Then
                FileIODictionary("Building.Hipped.Overhangs.0.OHType") = "Soffit"
                FileIODictionary("Building.Hipped.Overhangs.0.OH") = GetValue("Building.Hipped.Overhangs.2.OH", "3")
            ElseIf oh1 = "Overhang" Then
                FileIODictionary("Building.Hipped.Overhangs.0.OHType") = "Overhang"
                FileIODictionary("Building.Hipped.Overhangs.0.OH") = GetValue("Building.Hipped.Overhangs.1.OH", "3")
            ElseIf oh2 = "Overhang" Then
                FileIODictionary("Building.Hipped.Overhangs.0.OHType") = "Overhang"
                FileIODictionary("Building.Hipped.Overhangs.0.OH") = GetValue("Building.Hipped.Overhangs.2.OH", "3")
            Else
                'Set overhang to 0 since no value of Overhang or Soffit found
                FileIODictionary("Building.Hipped.Overhangs.0.OHType") = "None"
                FileIODictionary("Building.Hipped.Overhangs.0.OH") = "0"
            End If
        End If

        'Consolidate into Structures.
        ReplaceKeys("^OtherStruc\.(.*)$", "Structures.$1", True)
        ' This must come after every Building and OtherStruc rename above, since afterwards those
        ' keys no longer start with "Building." or "OtherStruc.".
        ReplaceKeys("^Building\.(.*)$", "Structures.Building.$1", True)

        'Convert ShowReacs to string, with Summary option
        '(Yes->Summary, No-> None)
        ReplaceValue("Setting.ShowReacs", "True", "Summary")
        ReplaceValue("Setting.ShowReacs", "False", "None")

        'Check each keypair for overhang override
        Dim addList As New Dictionary(Of String, String)
        ' The conversion is skipped when any key already contains "Ht_Checkbox", because
        ' FileIODictionary.Add would throw on a checkbox key that already exists. Otherwise, each
        ' Override_RoofArea or Override_Ht key gets a sibling "_Checkbox" key.
        If Not FileIODictionary.Any(Function(entry) entry.Key.Contains("Ht_Checkbox")) Then
            For Each keypair As KeyValuePair(Of String, String) In FileIODictionary
                If keypair.Key.Contains("Override_RoofArea") Then
                    Dim newKey As String = keypair.Key.Replace("Override_RoofArea", "Override_RoofArea_Checkbox")
                    ' The Boolean result is stored as text. A stored "0" gives "False", and any
                    ' other text, for example "12.5", gives "True".
                    addList.Add(newKey, If(keypair.Value.GetType() = GetType(Double), CDbl(keypair.Value) <> 0, keypair.Value <> "0"))
                End If
                If keypair.Key.Contains("Override_Ht") Then
                    Dim newKey As String = keypair.Key.Replace("Override_Ht", "Override_Ht_Checkbox")
                    addList.Add(newKey, If(keypair.Value.GetType() = GetType(Double), CDbl(keypair.Value) <> 0, keypair.Value <> "0"))
                End If
            Next
        End If
        ' New keys are added only after the loop, for the same enumeration reason as the
        ' overhang-type pass.
        If addList.Count > 0 Then
            For Each entry As KeyValuePair(Of String, String) In addList
                FileIODictionary.Add(entry.Key, entry.Value)
            Next
        End If

        'Update Zone "P" to one of the Enum values
        ReplaceValues("^CC\.(.+)\.Zone$", "2P", "2")
        ReplaceValues("^CC\.(.+)\.Zone$", "2P_OH", "2_OH")
        ReplaceValues("^CC\.(.+)\.Zone$", "2P_OHS", "2_OHS")
        ReplaceValues("^CC\.(.+)\.Zone$", "3P", "3")
        ReplaceValues("^CC\.(.+)\.Zone$", "3P_OH", "3_OH")
        ReplaceValues("^CC\.(.+)\.Zone$", "3P_OHS", "3_OHS")

    End Sub

    ''' <summary>
    ''' Second upgrade step. It works on keys already moved under "Structures." by WindFileIO2407.
    ''' </summary>
    Private Shared Sub WindFileIO2408()

        'Update Solar Panels to Solar Panels on Roof (some intermediate saves erroneously created Solar Panels)
        ReplaceValues("Setting.StrucType", "Solar Panels", "Solar Panels on Roof")

        'Update GE "Elev_Type" from "Mean Roof Ht" to "Mean Ht"
        ReplaceValues("Setting.GeneratedElevations.Elev_Type", "Mean Roof Ht", "Mean Ht")
        ' The same elevation-type value is also renamed inside each C&C entry's
        ' GeneratedElevations.
        ReplaceValues("^CC\.(.+)\.GeneratedElevations.Elev_Type", "Mean Roof Ht", "Mean Ht")

        'Update CC location indices to be standard agnostic
        FileIODictionary.Add("CCLocation.0.Description", "Roof & Wall")
        ' Each description is added with Add, so these CCLocation keys must not already be present
        ' in the file. The following ReplaceKeys call then moves the matching C&C entries under
        ' that location index.
        ReplaceKeys("^CC\.", "CCLocation.0.CC.", False)
        FileIODictionary.Add("CCLocation.2.Description", "End 1")
        ReplaceKeys("^CC\.", "CCLocation.2.CC.", False)
        FileIODictionary.Add("CCLocation.3.Description", "End 2")
        ReplaceKeys("^1CC\.", "CCLocation.3.CC.", False)
        FileIODictionary.Add("CCLocation.4.Description", "Bin/Silo/Wall")
        ReplaceKeys("^CC\.", "CCLocation.4.CC.", False)
        FileIODictionary.Add("CCLocation.5.Description", "Canopy")
        ReplaceKeys("^CC\.", "CCLocation.5.CC.", False)

        'Fix LShaped Enums
        ReplaceValue("Structures.Building.LShaped.EntryType", "Pitch", "Pitch1")
        ' The LShaped entry types are numbered here, on the Structures path that WindFileIO2407
        ' created.
        ReplaceValue("Structures.Building.LShaped.EntryType", "Slope", "Slope1")

        'Fix CC Location "Zones" for Standards prior to A710
        ReplaceValues("^CCLocation\.\d+\.CC\.\d+\.Zone$", "1C", "B")
        ReplaceValues("^CCLocation\.\d+\.CC\.\d+\.Zone$", "1W", "A")
        ReplaceValues("^CCLocation\.\d+\.CC\.\d+\.Zone$", "1L", "A")

        ' Uses And and Or rather than AndAlso and OrElse, so all three keys are read even when the
        ' first test fails.
        If FileIODictionary("Standard") = "ASCE 7-16" And
                (FileIODictionary("Setting.StrucType") = "Canopy" Or
                 FileIODictionary("Setting.StrucType") = "Rooftop Equipment") Then
            FileIODictionary("CCType") = "Ch 30 Pt 6"
        End If

        ' This runs after the canopy rule, so for a Chimney or Tower the final CCType is always
        ' "None".
        If FileIODictionary("Setting.StrucType") = "Chimney" Or FileIODictionary("Setting.StrucType") = "Tower" Then
            FileIODictionary("CCType") = "None"
        End If

        ' The dynamic type becomes Flexible only when the flag key exists, is true and the
        ' structure is a Chimney. Otherwise Setting.DynType is not changed.
        If FileIODictionary.ContainsKey("Structures.Chimney_NumAlwaysFlexGust") Then
            If FileIODictionary("Setting.StrucType") = "Chimney" Then
                If CBool(FileIODictionary("Structures.Chimney_NumAlwaysFlexGust")) Then
                    FileIODictionary("Setting.DynType") = "Flexible"
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Derives Setting.TornadoCheck from the tornado speed Vt, either updating the existing key or
    ''' adding it.
    ''' </summary>
    Private Shared Sub WindFileIO2410()
        Dim key As String = "Setting.TornadoCheck"

        ' AndAlso keeps CDbl from running when Vt is missing. For example, Vt "120" gives True,
        ' while "0" or a missing Vt gives False.
        If FileIODictionary.ContainsKey("Vt") AndAlso CDbl(FileIODictionary("Vt")) > 0 Then
            ' ContainsKey is checked first because Add throws on an existing key, while assigning
            ' through the indexer would simply overwrite the value.
            If FileIODictionary.ContainsKey(key) Then FileIODictionary(key) = True Else FileIODictionary.Add(key, True)
        Else
            If FileIODictionary.ContainsKey(key) Then FileIODictionary(key) = False Else FileIODictionary.Add(key, False)
        End If

    End Sub

End Class
