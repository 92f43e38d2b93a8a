' Upgrades the key/value data held in the shared FileIODictionary from older layouts to newer
' ones, one step per version number. LugListUpdate registers the step routines against versions
' 1031 through 1071 in ascending order. Each step renames keys by regex, rewrites coded values, or
' fills in derived entries. The lift routines first rewrite the Wiz_ lug selections into the "Lug#
' n - description" form. They then migrate per-lug keys for every index below LUG_NUM, and finally
' choose Category from those rewritten selections. Several blocks read keys that an earlier rename
' in the same routine produced, so their order matters.
Imports System.Text.RegularExpressions
Imports ZalsaDex.ValretroFileIO
Imports Utils = ZalsaDex.ValretroFunctions

Partial Public Class FileIOUpdater

    ''' <summary>
    ''' Runs the 1031 lift in a fixed order. The six wizard selections are rewritten first, then
    ''' per-lug keys are migrated, and Category is chosen last, so LiftLugInfo parses selections
    ''' already in the "Lug# n - description" form.
    ''' </summary>
    Private Shared Sub LiftFileIO1031()

        LiftLugUpdate("Lug1")
        LiftLugUpdate("Lug2")
        LiftLugUpdate("Lug3")
        LiftLugUpdate("Lug4")
        LiftLugUpdate("LiftLug")
        LiftLugUpdate("TailLug")

        LugFileIO1031Duplicate()

        LiftFileIO1031Category()

    End Sub

    ''' <summary>
    ''' Starts Category from lug 0's config, with default "B", and then lets each wizard selection
    ''' overwrite it. Because Lug1 is checked last, a Lug1 selection that resolves takes precedence,
    ''' then Lug2, and so on down to TailLug.
    ''' </summary>
    Private Shared Sub LiftFileIO1031Category()

        Dim key = "^LUG_0_Config_.*\.Category$"
        FileIODictionary("Category") = FindKeyValue(key, "B")

        LiftLugInfo("TailLug")
        LiftLugInfo("LiftLug")
        LiftLugInfo("Lug4")
        LiftLugInfo("Lug3")
        LiftLugInfo("Lug2")
        LiftLugInfo("Lug1")

    End Sub

    Private Shared Sub LiftLugInfo(lugName As String)

        Dim key = $"^Wiz_.+\.{lugName}$"
        Dim value = FindKeyValue(key, "")

        Dim lugNum As Integer = 0
        ' A selection written by LiftLugUpdate as "Lug# 3 - " strips to "3", which gives index 2.
        ' Text that does not parse leaves lugNum at 0, which becomes -1 and exits below.
        Dim LugNumStr As String = value.Replace("Lug# ", "").Replace(" - ", "")
        Integer.TryParse(LugNumStr, lugNum)
        lugNum = Math.Abs(lugNum) - 1

        ' exit if the lug number is outside scope of the # of lugs
        Dim lugCount = GetValue("LUG_NUM", 0)
        ' Valid indexes run from 0 to LUG_NUM-1. With LUG_NUM absent, the count defaults to 0 and
        ' every selection exits here.
        If lugNum > lugCount - 1 Or lugNum < 0 Then Exit Sub

        ' find the type and set it
        Dim lugKey = $"^LUG_{lugNum}_Config_.*\.Category$"
        Dim lugValue = FindKeyValue(lugKey, "")
        ' A blank category leaves the value set by earlier calls untouched.
        If Not IsBlank(lugValue) Then FileIODictionary("Category") = lugValue

    End Sub

    ''' <summary>
    ''' For every lug index below LUG_NUM, moves that lug's keys into their newer nested names and
    ''' fills in derived values. Later blocks read keys that the renames just before them produced.
    ''' </summary>
    Private Shared Sub LugFileIO1031Duplicate()

        Dim lugCount = GetValue("LUG_NUM", 0)

        For i = 0 To lugCount - 1

            ReplaceKeys($"^LUG_{i}_Config_Trun.L1$", $"LUG_{i}_Config_Trun.Hl", True)
            ReplaceKeys($"^LUG_{i}_Config_Trun.L2$", $"LUG_{i}_Config_Trun.Rlwr", True)

            ' Both calls read the same old Matl key, so the one passing False comes first and the
            ' True call is the last to use it. The spec ends up as both the lookup value and the
            ' override value.
            ReplaceKeys($"^LUG_{i}_LugMaterial.Matl$", $"LUG_{i}_Material.LookupMatlSpec", False)
            ReplaceKeys($"^LUG_{i}_LugMaterial.Matl$", $"LUG_{i}_Material.OverrideMatlSpec", True)
            FileIODictionary($"LUG_{i}_Material.Override") = False

            ' Material values are re-derived from the property table at temperature 0, using A-36
            ' when no lookup spec is found. Stress and modulus values are multiplied by 1000, so a
            ' yield stress of 36 is stored as 36000, while Alpha is copied as is.
            Dim matlText = GetValue($"LUG_{i}_Material.LookupMatlSpec", "A-36")
            Dim mpr As MaterialPropertyRow = MaterialPropertiesMaster.GetMaterial(matlText).PropertiesAtTemperature(0)

            FileIODictionary($"LUG_{i}_Material.Temperature") = 0
            FileIODictionary($"LUG_{i}_Material.Fy") = mpr.YieldStress * 1000
            FileIODictionary($"LUG_{i}_Material.E") = mpr.ModulusOfElasticity * 1000
            FileIODictionary($"LUG_{i}_Material.Sa") = mpr.AllowTensileStress * 1000
            FileIODictionary($"LUG_{i}_Material.Alpha") = mpr.CoeffOfExpansion
            FileIODictionary($"LUG_{i}_Material.Fu") = mpr.UltTensileStress * 1000

            '1053 update AttachmentCyl

            ReplaceKeys($"^LUG_{i}_Config_(.+)\.IsRepad$", $"LUG_{i}_Config_$1.AttachCyl.IsRepad", True)
            ' The captured group keeps the config name, so LUG_0_Config_CylLong.Dcyl becomes
            ' LUG_0_Config_CylLong.AttachCyl.Dcyl.
            ReplaceKeys($"^LUG_{i}_Config_(.+)\.Dcyl$", $"LUG_{i}_Config_$1.AttachCyl.Dcyl", True)
            ReplaceKeys($"^LUG_{i}_Config_(.+)\.Tcyl$", $"LUG_{i}_Config_$1.AttachCyl.Tcyl", True)
            ReplaceKeys($"^LUG_{i}_Config_(.+)\.Rt$", $"LUG_{i}_Config_$1.AttachCyl.Rt", True)
            ReplaceKeys($"^LUG_{i}_Config_(.+)\.Rl$", $"LUG_{i}_Config_$1.AttachCyl.Rl", True)
            ReplaceKeys($"^LUG_{i}_Config_(.+)\.Rwld$", $"LUG_{i}_Config_$1.AttachCyl.Rwld", True)

            '1054 update LugStiffeners

            ReplaceKeys($"^LUG_{i}_(.+)\.IsStiff$", $"LUG_{i}_$1.LugStiffeners.IsStiff", True)
            ' Here the group spans everything after LUG_i_, so the config part of the key is kept.
            ' The $ anchor keeps the Ds pattern from matching Dsl keys.
            ReplaceKeys($"^LUG_{i}_(.+)\.Ws$", $"LUG_{i}_$1.LugStiffeners.Ws", True)
            ReplaceKeys($"^LUG_{i}_(.+)\.Ts$", $"LUG_{i}_$1.LugStiffeners.Ts", True)
            ReplaceKeys($"^LUG_{i}_(.+)\.Tsl$", $"LUG_{i}_$1.LugStiffeners.Tsl", True)
            ReplaceKeys($"^LUG_{i}_(.+)\.Tsu$", $"LUG_{i}_$1.LugStiffeners.Tsu", True)
            ReplaceKeys($"^LUG_{i}_(.+)\.Dsl$", $"LUG_{i}_$1.LugStiffeners.Dsl", True)
            ReplaceKeys($"^LUG_{i}_(.+)\.Ds$", $"LUG_{i}_$1.LugStiffeners.Ds", True)

            ' IsStiff for the CylLongRing config is recomputed rather than kept. It is True only
            ' when both Tsu and Tsl read above 0, with missing values counted as 0, and the key is
            ' written even when that config has no stiffener data.
            FileIODictionary($"LUG_{i}_Config_CylLongRing.LugStiffeners.IsStiff") = GetValue($"LUG_{i}_Config_CylLongRing.LugStiffeners.Tsu", 0.0) > 0 And
                GetValue($"LUG_{i}_Config_CylLongRing.LugStiffeners.Tsl", 0.0) > 0

            '1054 update AttachBeams

            ReplaceKeys($"^LUG_{i}_Config_Chan.Country$", $"LUG_{i}_Config_Chan.AttachBeam.Country", True)
            ' For each of the six channel and I-beam configs, MemberSize is renamed to
            ' AttachBeam.Size while Country keeps its name under AttachBeam.
            ReplaceKeys($"^LUG_{i}_Config_Chan.MemberSize$", $"LUG_{i}_Config_Chan.AttachBeam.Size", True)
            ReplaceKeys($"^LUG_{i}_Config_ChanEnd.Country$", $"LUG_{i}_Config_ChanEnd.AttachBeam.Country", True)
            ReplaceKeys($"^LUG_{i}_Config_ChanEnd.MemberSize$", $"LUG_{i}_Config_ChanEnd.AttachBeam.Size", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamPar.Country$", $"LUG_{i}_Config_IBeamPar.AttachBeam.Country", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamPar.MemberSize$", $"LUG_{i}_Config_IBeamPar.AttachBeam.Size", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamParLap.Country$", $"LUG_{i}_Config_IBeamParLap.AttachBeam.Country", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamParLap.MemberSize$", $"LUG_{i}_Config_IBeamParLap.AttachBeam.Size", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamTran.Country$", $"LUG_{i}_Config_IBeamTran.AttachBeam.Country", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamTran.MemberSize$", $"LUG_{i}_Config_IBeamTran.AttachBeam.Size", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamEnd.Country$", $"LUG_{i}_Config_IBeamEnd.AttachBeam.Country", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamEnd.MemberSize$", $"LUG_{i}_Config_IBeamEnd.AttachBeam.Size", True)

            '1059 Update 
            '-Defines stub "tab" size using Lug_Cylinder_Stub.AttachCyl.RadialWidth instead of Lug_Cylinder_Stub.AttachCyl.Rw
            '-Adds CylinderLong.Rw for old lug versions

            ReplaceKeys($"^LUG_{i}_Config_Stub.Rw$", $"LUG_{i}_Config_Stub.AttachCyl.RadialWidth", True)
            ' The stub's Rw becomes AttachCyl.RadialWidth, while the CylLong and CylTran Rw keep
            ' the Rw name under AttachCyl.
            ReplaceKeys($"^LUG_{i}_Config_CylLong.Rw$", $"LUG_{i}_Config_CylLong.AttachCyl.Rw", True)
            ReplaceKeys($"^LUG_{i}_Config_CylTran.Rw$", $"LUG_{i}_Config_CylTran.AttachCyl.Rw", True)

            '1062 update Lug.ID
            ReplaceKeys($"^LUG_{i}_LugIdentifier$", $"LUG_{i}_Lug.Identifier", True)

            '1062 update LugCheekPlates
            ReplaceKeys($"^LUG_{i}_Config_PltPer.IsCheek$", $"LUG_{i}_Config_PltPer.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_PltPar.IsCheek$", $"LUG_{i}_Config_PltPar.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_CylLong.IsCheek$", $"LUG_{i}_Config_CylLong.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_CylLongRing.IsCheek$", $"LUG_{i}_Config_CylLongRing.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_CylVer.IsCheek$", $"LUG_{i}_Config_CylVer.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_Trun.IsCheek$", $"LUG_{i}_Config_Trun.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_Chan.IsCheek$", $"LUG_{i}_Config_Chan.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_ChanEnd.IsCheek$", $"LUG_{i}_Config_ChanEnd.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamPar.IsCheek$", $"LUG_{i}_Config_IBeamPar.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamParLap.IsCheek$", $"LUG_{i}_Config_IBeamParLap.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamTran.IsCheek$", $"LUG_{i}_Config_IBeamTran.LugCheekPlates.IsCheek", True)
            ReplaceKeys($"^LUG_{i}_Config_IBeamEnd.IsCheek$", $"LUG_{i}_Config_IBeamEnd.LugCheekPlates.IsCheek", True)

            '1067 update for new LoadTypes array
            ReplaceKeys($"^LUG_{i}_LOADS\.NUM$", $"LUG_{i}_LOADS.Count", True)
            ' The count is read from the renamed key, so the NUM rename must come first. Indexes
            ' then shift from one-based to zero-based in ascending order: with Count 2, LOADS.1.*
            ' moves to LOADS.0.* before LOADS.2.* moves to LOADS.1.*, so no group is renamed onto
            ' keys that still exist.
            Dim loadCount = GetValue($"LUG_{i}_LOADS.Count", 0)
            For j = 0 To loadCount - 1
                ReplaceKeys($"^LUG_{i}_LOADS\.{j + 1}\.(.+)$", $"LUG_{i}_LOADS.{j}.$1", True)
            Next

            'update LugShackle
            FileIODictionary($"LUG_{i}_LugShackle.Shackle_Capacity") = GetValue($"LUG_{i}_LugShackle.Shackle_Capacity", "").Replace(" Ton", "").Trim

            ' Cheek flags are buffered in addedCheekVals and written after the loop, so
            ' FileIODictionary is not changed while the Where query is still enumerating it.
            Dim addedCheekVals As New Dictionary(Of String, String)
            Dim newCheekCrtKey = $"^LUG_{i}_Config_(.+)\.LugCheekPlates\.Dc$"
            For Each kvp In FileIODictionary.Where(Function(x) Regex.IsMatch(x.Key, newCheekCrtKey))
                ' The prefix keeps everything between LUG_i_ and LugCheekPlates. So
                ' LUG_0_Config_PltPer.LugCheekPlates.Dc gives Config_PltPer., the stored flag is
                ' read from Config_PltPer.IsCheek, and the result is written to
                ' Config_PltPer.LugCheekPlates.IsCheek.
                Dim newCheekPrefix = Regex.Replace(kvp.Key, $"^LUG_{i}_(.+)LugCheekPlates\.Dc$", "$1")
                Dim isCheek As Boolean = GetValue($"{newCheekPrefix}IsCheek", "True")
                newCheekPrefix = $"{newCheekPrefix}LugCheekPlates."
                Dim d = GetValue($"{newCheekPrefix}Dc", 0.0)
                Dim t = GetValue($"{newCheekPrefix}Tc", 0.0)
                Dim tw = GetValue($"{newCheekPrefix}Twc", 0.0)
                ' The flag keeps the stored IsCheek (default True) only when Dc, Tc and Twc are
                ' all nonzero. Any zero or missing dimension forces False.
                addedCheekVals($"{newCheekPrefix}IsCheek") =
                                   If(d.IsNotZero AndAlso t.IsNotZero AndAlso tw.IsNotZero, isCheek, False)
            Next
            For Each kvp In addedCheekVals
                FileIODictionary(kvp.Key) = kvp.Value
            Next

            ' Trun keeps any cheek flag already renamed above. Otherwise it falls back to the old
            ' Trun.IsCheek value, or False.
            If FileIODictionary.ContainsKey($"LUG_{i}_Config_Trun.LugCheekPlates.IsCheek") = False Then
                FileIODictionary($"LUG_{i}_Config_Trun.LugCheekPlates.IsCheek") = GetValue($"LUG_{i}_Config_Trun.IsCheek", "False")
            End If

            Dim Loc = GetValue($"LUG_{i}_Config_ChanEnd.Loc", "Outside")
            ' A missing Loc defaults to Outside. The values 0 and Outside map to Outside, and any
            ' other stored value, such as 1, maps to Inside.
            If {"0", "Outside"}.Contains(Loc) Then
                FileIODictionary($"LUG_{i}_Config_ChanEnd.Loc") = "Outside"
            Else
                FileIODictionary($"LUG_{i}_Config_ChanEnd.Loc") = "Inside"
            End If

        Next

    End Sub

    ''' <summary>
    ''' Rewrites one wizard selection, such as "Lug# 2", into "Lug# 2 - Front" by appending the old
    ''' description of the chosen lug. A missing selection exits first.
    ''' </summary>
    Private Shared Sub LiftLugUpdate(lugName As String)

        'find current key and value associated with the lug name
        Dim wzKey = $"^Wiz_.*\.{lugName}$"
        Dim wzValue = FindKeyValue(wzKey, "None")

        'check if value is none
        If wzValue = "None" Then Exit Sub

        'collect the old lug descriptions and clears the default ones ("Lug# n")
        Dim lugCount = GetValue("LUG_NUM", 0)
        Dim oldLugDescriptions As New List(Of String)
        For i = 0 To lugCount - 1
            Dim lugDescr = GetValue($"LUG_{i}_Description", "")
            ' Default descriptions like "Lug# 2", or a bare "Lug# ", are cleared both in the list
            ' and in the dictionary, even when the method exits below. The list keeps one entry
            ' per lug index so it can be read by lug number.
            If Regex.Match(lugDescr, "^Lug# \d*$").Success Then
                lugDescr = ""
                FileIODictionary($"LUG_{i}_Description") = ""
            End If
            oldLugDescriptions.Add(lugDescr)
        Next

        'find the new lug number
        Dim newLugNumber = Math.Abs(Int(wzValue.Replace("Lug# ", "")))

        'exit if the lug number as a integer is greater than the lug count
        If newLugNumber > lugCount Then Exit Sub

        'get the new value - it will be "Lug# {newLugNumber} - {oldLugDescriptions[newLugNumber - 1]}"
        Dim newValue = $"Lug# {newLugNumber} - {oldLugDescriptions(newLugNumber - 1)}"

        'get the key causing issues (LugX = Lug #) and replace it
        Dim duplicateKey = FileIODictionary.First(Function(kvp) Regex.IsMatch(kvp.Key, wzKey)).Key
        ' With LUG_NUM 3 and LUG_1_Description "Front", selection "Lug# 2" becomes "Lug# 2 -
        ' Front". If that description was the default "Lug# 2", it was cleared and the value is
        ' "Lug# 2 - ", which LiftLugInfo later parses to index 1. The rewritten key is the first
        ' one matching the lookup pattern.
        FileIODictionary(duplicateKey) = newValue

    End Sub

    ''' <summary>
    ''' Resets FileIOUpdaterList and registers the lug migration steps under their version numbers,
    ''' in ascending order from 1031 to 1071.
    ''' </summary>
    Public Shared Sub LugListUpdate()

        FileIOUpdaterList.Clear()

        FileIOUpdaterList.Add(New FileIOUpdaterItem(1031, AddressOf LugFileIO1031, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1044, AddressOf LugFileIO1044, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1056, AddressOf LugFileIO1056, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1060, AddressOf LugFileIO1060, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1063, AddressOf LugFileIO1063, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1067, AddressOf LugFileIO1067, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(1071, AddressOf LugFileIO1071, Nothing))

    End Sub

    ''' <summary>
    ''' Splits the single stub thickness Tk into Tki and Tko with the same value, then removes Tk.
    ''' Data without Tk is left unchanged.
    ''' </summary>
    Private Shared Sub LugFileIO1071()

        If FileIODictionary.ContainsKey("Lug_Cylinder_Stub.Tk") = True Then
            FileIODictionary.Add("Lug_Cylinder_Stub.Tki", FileIODictionary("Lug_Cylinder_Stub.Tk"))
            FileIODictionary.Add("Lug_Cylinder_Stub.Tko", FileIODictionary("Lug_Cylinder_Stub.Tk"))
            FileIODictionary.Remove("Lug_Cylinder_Stub.Tk")
        End If

    End Sub

    ''' <summary>
    ''' For each LugTypes entry, Item2 is the old key prefix, Item3 the new prefix, and Item4 the
    ''' stiffener type used when that lug is stiffened.
    ''' </summary>
    Private Shared Sub LugFileIO1067()

        For Each ItemToUse In LugTypes

            'adds stiffener type if it's one of the ones that can be stiffened which aren't currently
            If FileIODictionary.ContainsKey("Config_CylVer.LugStiffeners.IsStiff") AndAlso
                FileIODictionary("Config_CylVer.LugStiffeners.IsStiff") Then
                ' This check does not depend on the loop item, so it repeats on each pass. The
                ' ContainsKey guard adds the Flat Bar(s) entry at most once, and the generic rule
                ' below then leaves it in place.
                If Not FileIODictionary.ContainsKey($"Lug_Cylinder_Vertical.LugStiffeners.StiffenerType") Then
                    FileIODictionary.Add("Lug_Cylinder_Vertical.LugStiffeners.StiffenerType", "Flat Bar(s)")
                End If
            End If

            'updates old IDs that are to be changed to the new IDs
            ReplaceKeys($"^{ItemToUse.Item2}\.(.*)$", $"{ItemToUse.Item3}.$1", True)

            'adds stiffener type
            If Not FileIODictionary.ContainsKey($"{ItemToUse.Item3}.LugStiffeners.StiffenerType") Then
                ' Lugs whose IsStiff is missing or False get None.
                If GetValue($"{ItemToUse.Item3}.LugStiffeners.IsStiff", False) Then
                    FileIODictionary.Add($"{ItemToUse.Item3}.LugStiffeners.StiffenerType", $"{ItemToUse.Item4}")
                Else
                    FileIODictionary.Add($"{ItemToUse.Item3}.LugStiffeners.StiffenerType", "None")
                End If
            End If

        Next

        UpdateLugID("Config_selected", "ID")

        'handles the removal of "Lug_Stack_Stub" and "Lug_Stack_Trunnion" without mixing new IDs
        ReplaceValue("ID", "Lug_Stack_Stub", "Lug_Cylinder_Stub")
        ReplaceValue("ID", "Lug_Stack_Trunnion", "Lug_Cylinder_Trunnion")
        ' IDs are mapped first and then the key prefixes, so both the selected ID and its settings
        ' move to the cylinder names.
        ReplaceKeys($"^Lug_Stack_Stub(.*)$", $"{"Lug_Cylinder_Stub"}$1", True)
        ReplaceKeys($"^Lug_Stack_Trunnion(.*)$", $"{"Lug_Cylinder_Trunnion"}$1", True)

        'changes in pressure loading require that the Long_Rings ID be a major version update
        If {"Lug_Cylinder_Longitudinal_Rings"}.Contains(FileIODictionary("ID")) Then
            ' Existing Longitudinal keys are dropped before the Rings keys are renamed onto that
            ' prefix, so only the Rings settings remain. The escaped dot keeps this pattern from
            ' matching the Rings keys themselves.
            RemoveKeysMatchingPattern($"^Lug_Cylinder_Longitudinal\.(.*)$")
            ReplaceValue("ID", "Lug_Cylinder_Longitudinal_Rings", "Lug_Cylinder_Longitudinal")
            ReplaceKeys($"^Lug_Cylinder_Longitudinal_Rings\.(.*)$", $"Lug_Cylinder_Longitudinal.$1", True)
        Else
            ' When another lug is selected, leftover Rings keys are discarded.
            RemoveKeysMatchingPattern($"^Lug_Cylinder_Longitudinal_Rings\.(.*)$")
        End If

    End Sub

    ''' <summary>
    ''' Moves the top-level material keys under Material. The anchors match only the bare key, so E
    ''' is moved but LUG_0_Material.E is not.
    ''' </summary>
    Private Shared Sub LugFileIO1063()

        ReplaceKeys("^LookupMatlSpec$", "Material.LookupMatlSpec", True)
        ReplaceKeys("^OverrideMatlSpec$", "Material.OverrideMatlSpec", True)
        ReplaceKeys("^Override$", "Material.Override", True)
        ReplaceKeys("^Density$", "Material.Density", True)
        ReplaceKeys("^Temperature$", "Material.Temperature", True)
        ReplaceKeys("^Fy$", "Material.Fy", True)
        ReplaceKeys("^E$", "Material.E", True)
        ReplaceKeys("^Sa$", "Material.Sa", True)
        ReplaceKeys("^Alpha$", "Material.Alpha", True)
        ReplaceKeys("^Fu$", "Material.Fu", True)

    End Sub

    ''' <summary>
    ''' Turns the numeric Nw codes 2, 3 and 4 stored in each config into their text labels.
    ''' </summary>
    Private Shared Sub LugFileIO1060()

        ReplaceValues($"^Config_(.+)\.Nw$", "2", "Vertical Sides")
        ReplaceValues($"^Config_(.+)\.Nw$", "3", "Vertical Sides & Bottom")
        ReplaceValues($"^Config_(.+)\.Nw$", "4", "All Sides")

    End Sub

    Private Shared Sub LugFileIO1056()

        ' The selected config and identifier move to top-level keys, and Identifier becomes
        ' Description.
        ReplaceKeys($"^Lug\.Config_selected$", $"Config_selected", True)
        ReplaceKeys($"^Lug\.Identifier$", $"Description", True)

        'add Fexx for each lug (Stiff Post)
        If FileIODictionary.ContainsKey("Fexx") AndAlso
           FileIODictionary.ContainsKey("LUG_NUM") Then
            ' LUG_NUM is read with Val, so "3" covers indexes 0 to 2. Existing per-lug Fexx values
            ' are kept, and nothing is added unless both Fexx and LUG_NUM exist.
            For jLug = 0 To Val(FileIODictionary("LUG_NUM")) - 1
                If Not FileIODictionary.ContainsKey($"LUG_{jLug}_Fexx") Then
                    FileIODictionary.Add($"LUG_{jLug}_Fexx", FileIODictionary("Fexx"))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds the beam shape for each I-beam and channel config: four get IBEAM and two get CHANNEL.
    ''' </summary>
    Private Shared Sub LugFileIO1044()

        FileIODictionary.Add($"Config_IBeamPar.AttachBeam.Shape", $"IBEAM")
        FileIODictionary.Add($"Config_IBeamParLap.AttachBeam.Shape", $"IBEAM")
        FileIODictionary.Add($"Config_IBeamTran.AttachBeam.Shape", $"IBEAM")
        FileIODictionary.Add($"Config_IBeamEnd.AttachBeam.Shape", $"IBEAM")
        FileIODictionary.Add($"Config_Chan.AttachBeam.Shape", $"CHANNEL")
        FileIODictionary.Add($"Config_ChanEnd.AttachBeam.Shape", $"CHANNEL")

    End Sub

End Class
