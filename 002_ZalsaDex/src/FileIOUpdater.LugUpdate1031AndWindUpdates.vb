' Migrates older saved input data, held as string keys and string values, to newer layouts through
' a lug step and a series of wind steps. Each step renames keys with regex patterns, rewrites
' stored values, or derives new keys from values already present. The lug step works on
' ValretroFileIO.FileIODictionary, and the wind steps work on FileIODictionary. WindListUpdate
' rebuilds FileIOUpdaterList, pairing each wind step with its version number in ascending order.
' Within a step, renames come before any reads of the renamed keys, so later reads see the new
' names.
Imports System.Runtime.InteropServices

Partial Public Class FileIOUpdater

    Private Shared Sub LugFileIO1031()
        ' updates
        ReplaceKeys("^Config_Trun.L1$", "Config_Trun.Hl")
        ReplaceKeys("^Config_Trun.L2$", "Config_Trun.Rlwr")

        ' type safety
        ReplaceKeys("^LugMaterial.Matl$", "Material.LookupMatlSpec", False)
        ReplaceKeys("^LugMaterial.Matl$", "Material.OverrideMatlSpec", True)
        ValretroFileIO.FileIODictionary("Material.Override") = False.ToString

        ' Falls back to "A-36" when no spec was stored. The properties are taken at temperature 0,
        ' which matches the Material.Temperature value written next.
        Dim MatlSpec As String = GetValue("Material.LookupMatlSpec", "A-36")
        Dim MatProp As MaterialPropertyRow = MaterialPropertiesMaster.GetMaterial(MatlSpec).PropertiesAtTemperature(0)
        ValretroFileIO.FileIODictionary("Material.Temperature") = 0
        ' Each property is scaled by 1000 before it is stored as text, so a yield stress of 36 is
        ' written as "36000". Alpha is stored without scaling.
        ValretroFileIO.FileIODictionary("Material.Fy") = (MatProp.YieldStress * 1000.0).ToString
        ValretroFileIO.FileIODictionary("Material.E") = (MatProp.ModulusOfElasticity * 1000.0).ToString
        ValretroFileIO.FileIODictionary("Material.Sa") = (MatProp.AllowTensileStress * 1000.0).ToString
        ValretroFileIO.FileIODictionary("Material.Alpha") = (MatProp.CoeffOfExpansion).ToString
        ValretroFileIO.FileIODictionary("Material.Fu") = (MatProp.UltTensileStress * 1000.0).ToString

        ' Listal grouping
        ReplaceKeys("^Config_(.+)\.IsRepad$", "Config_$1.AttachCyl.IsRepad", True)
        ReplaceKeys("^Config_(.+)\.Dcyl$", "Config_$1.AttachCyl.Dcyl", True)
        ReplaceKeys("^Config_(.+)\.Tcyl$", "Config_$1.AttachCyl.Tcyl", True)
        ReplaceKeys("^Config_(.+)\.Rt$", "Config_$1.AttachCyl.Rt", True)
        ReplaceKeys("^Config_(.+)\.Rl$", "Config_$1.AttachCyl.Rl", True)
        ReplaceKeys("^Config_(.+)\.Rwld$", "Config_$1.AttachCyl.Rwld", True)
        ReplaceKeys("^(.+)\.IsStiff$", "$1.LugStiffeners.IsStiff", True)
        ReplaceKeys("^(.+)\.Ws$", "$1.LugStiffeners.Ws", True)
        ReplaceKeys("^(.+)\.Ts$", "$1.LugStiffeners.Ts", True)
        ReplaceKeys("^(.+)\.Tsl$", "$1.LugStiffeners.Tsl", True)
        ReplaceKeys("^(.+)\.Tsu$", "$1.LugStiffeners.Tsu", True)
        ReplaceKeys("^(.+)\.Dsl$", "$1.LugStiffeners.Dsl", True)
        ReplaceKeys("^(.+)\.Ds$", "$1.LugStiffeners.Ds", True)

        ' This must run after the LugStiffeners renames above, because it reads the new key names.
        ' The stiffener counts as present only when both Tsu and Tsl are positive, and a missing
        ' key reads as 0.0.
        ValretroFileIO.FileIODictionary("Config_CylLongRing.LugStiffeners.IsStiff") = (GetValue("Config_CylLongRing.LugStiffeners.Tsu", 0.0) > 0.0 And GetValue("Config_CylLongRing.LugStiffeners.Tsl", 0.0) > 0.0).ToString

        ' Unstiffened beam grouping
        ReplaceKeys("^Config_Chan.Country$", "Config_Chan.AttachBeam.Country", True)
        ReplaceKeys("^Config_Chan.MemberSize$", "Config_Chan.AttachBeam.Size", True)
        ReplaceKeys("^Config_ChanEnd.Country$", "Config_ChanEnd.AttachBeam.Country", True)
        ReplaceKeys("^Config_ChanEnd.MemberSize$", "Config_ChanEnd.AttachBeam.Size", True)
        ReplaceKeys("^Config_IBeamPar.Country$", "Config_IBeamPar.AttachBeam.Country", True)
        ReplaceKeys("^Config_IBeamPar.MemberSize$", "Config_IBeamPar.AttachBeam.Size", True)
        ReplaceKeys("^Config_IBeamParLap.Country$", "Config_IBeamParLap.AttachBeam.Country", True)
        ReplaceKeys("^Config_IBeamParLap.MemberSize$", "Config_IBeamParLap.AttachBeam.Size", True)
        ReplaceKeys("^Config_IBeamTran.Country$", "Config_IBeamTran.AttachBeam.Country", True)
        ReplaceKeys("^Config_IBeamTran.MemberSize$", "Config_IBeamTran.AttachBeam.Size", True)
        ReplaceKeys("^Config_IBeamEnd.Country$", "Config_IBeamEnd.AttachBeam.Country", True)
        ReplaceKeys("^Config_IBeamEnd.MemberSize$", "Config_IBeamEnd.AttachBeam.Size", True)

        ' The Stub key is renamed to RadialWidth, while CylLong and CylTran keep the name Rw under
        ' AttachCyl.
        ReplaceKeys("^Config_Stub.Rw$", "Config_Stub.AttachCyl.RadialWidth", True)
        ReplaceKeys("^Config_CylLong.Rw$", "Config_CylLong.AttachCyl.Rw", True)
        ReplaceKeys("^Config_CylTran.Rw$", "Config_CylTran.AttachCyl.Rw", True)

        ' Lug namespace
        ReplaceKeys("^LugIdentifier$", "Lug.Identifier", True)


        ' Lug loads
        ReplaceKeys("^LOADS\.NUM$", "LOADS.Count", True)
        ' This reads the count under its new name, so the rename above must run first. A missing
        ' count gives 0 and skips the loop.
        Dim Num As Integer = GetValue("LOADS.Count", 0)
        ' This shifts one-based load indices to zero-based. With a count of 2, "LOADS.1.X" becomes
        ' "LOADS.0.X" and then "LOADS.2.X" becomes "LOADS.1.X". Going upward frees each target
        ' index before it is written.
        For i As Integer = 0 To Num - 1
            ReplaceKeys($"^LOADS\.{i + 1}\.(.+)$", $"LOADS.{i}.$1", True)
        Next

        ' Shackle units
        ValretroFileIO.FileIODictionary("LugShackle.Shackle_Capacity") = GetValue("LugShackle.Shackle_Capacity", "").Replace(" Ton", "").Trim

        ' Cheek Plate
        Dim CheekPlateIsCheek As New Dictionary(Of String, String)
        ' Finds each configuration that has a cheek plate thickness key Dc, whatever the
        ' configuration name.
        Dim Linq_CheekPlates = ValretroFileIO.FileIODictionary.Where(Function(keyValuePair) Text.RegularExpressions.Regex.Match(keyValuePair.Key, "^Config_(.+)\.LugCheekPlates\.Dc$").Success)
        For Each keyValuePair In Linq_CheekPlates
            ' For "Config_Trun.LugCheekPlates.Dc", this gives the root "Config_Trun.". The old
            ' flag is then read from "Config_Trun.IsCheek" and defaults to True.
            Dim CheekRoot As String = Text.RegularExpressions.Regex.Replace(keyValuePair.Key, "^(.+)LugCheekPlates\.Dc$", "$1")
            Dim Temp_IsCheek As Boolean = GetValue($"{CheekRoot}IsCheek", True)

            CheekRoot += "LugCheekPlates."
            Dim Dc As Double = GetValue($"{CheekRoot}Dc", 0.0)
            Dim Tc As Double = GetValue($"{CheekRoot}Tc", 0.0)
            Dim Twc As Double = GetValue($"{CheekRoot}Twc", 0.0)
            ' The new flag is True only when Dc, Tc and Twc are all nonzero and the old flag was
            ' True.
            CheekPlateIsCheek($"{CheekRoot}IsCheek") = (Dc.IsNotZero AndAlso Tc.IsNotZero AndAlso Twc.IsNotZero AndAlso Temp_IsCheek).ToString
        Next
        ' update IsCheek after I'm done enumerating
        For Each kvp In CheekPlateIsCheek
            ValretroFileIO.FileIODictionary(kvp.Key) = kvp.Value
        Next

        ' A Trun configuration without a Dc key gets no flag from the loop. It then copies the old
        ' Config_Trun.IsCheek value, or "False" when that is also missing.
        If ValretroFileIO.FileIODictionary.ContainsKey("Config_Trun.LugCheekPlates.IsCheek") = False Then
            ValretroFileIO.FileIODictionary("Config_Trun.LugCheekPlates.IsCheek") = GetValue("Config_Trun.IsCheek", False.ToString)
        End If

        ' ChanEnd Type
        Dim ChanEndLoc As String = GetValue("Config_ChanEnd.Loc", "Outside")
        ' A stored "0" or "Outside" becomes "Outside", and any other value, such as "1", becomes
        ' "Inside". A missing key also ends up "Outside".
        ValretroFileIO.FileIODictionary("Config_ChanEnd.Loc") = If(ChanEndLoc.In("0", "Outside"), "Outside", "Inside")

    End Sub

    Public Shared Sub WindListUpdate()
        ' The list is cleared first, so calling this again does not register any step twice.
        FileIOUpdaterList.Clear()
        'add the file I/O updates to the list. For any one file version, make sure to update to the version above it until latest file version
        'if the method to make the update is only used at one place, then can pass Nothing, rather than a one-line lambda or function
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2294, AddressOf WindFileIO2294, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2295, AddressOf WindFileIO2295, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2407, AddressOf WindFileIO2407, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2408, AddressOf WindFileIO2408, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2410, AddressOf WindFileIO2410, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2483, AddressOf WindFileIO2483, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2491, AddressOf WindFileIO2491, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2498, AddressOf WindFileIO2498, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2501, AddressOf WindFileIO2501, Nothing))
        FileIOUpdaterList.Add(New FileIOUpdaterItem(2525, AddressOf WindfileIO2525, Nothing))

    End Sub

    Private Shared Sub WindfileIO2525()
        ' Divides the base distance by 12 only when it is positive, so 120 becomes 10. Zero and
        ' negative values are left alone.
        If CDbl(FileIODictionary("RefElevs.Base_Dist")) > 0 Then ReplaceValue("RefElevs.Base_Dist", FileIODictionary("RefElevs.Base_Dist"), CDbl(FileIODictionary("RefElevs.Base_Dist")) / 12)
    End Sub

    Private Shared Sub WindFileIO2501()
        ' An existing CustomHip value is kept; the "True" default is added only when the key is
        ' absent.
        If Not FileIODictionary.ContainsKey("Structures.Building.Hipped.CustomHip") Then FileIODictionary.Add("Structures.Building.Hipped.CustomHip", True.ToString)
    End Sub

    Private Shared Sub WindFileIO2498()

        Const varName As String = "Structures.Building.Stepped"
        Dim W1Key As String = $"{varName}.W1"
        If FileIODictionary.ContainsKey(W1Key) Then Exit Sub    ' this is updating to version 2498 only, drawing is newer

        ' The stepped building is seeded from the single-block values. Both widths equal the
        ' building width, and the depth becomes L.
        Dim BldgWidth As String = FileIODictionary($"{varName}.BldgWidth")
        Dim BldgDepth As String = FileIODictionary($"{varName}.BldgDepth")
        Dim EaveHt As String = FileIODictionary($"{varName}.EaveHt")

        Dim W2 As String = BldgWidth
        Dim Nhi As String = 1
        ' The eave height is split evenly between the two step heights, so an EaveHt of 20 gives
        ' hs1 = hs2 = 10.
        Dim hs1 As Double = CDbl(EaveHt) / 2
        Dim hs2 As Double = CDbl(EaveHt) / 2

        With FileIODictionary
            .Add(W1Key, BldgWidth)
            .Add($"{varName}.W2", W2)
            .Add($"{varName}.L", BldgDepth)
            .Add($"{varName}.Nhi", Nhi)
            .Add($"{varName}.hs1", hs1)
            .Add($"{varName}.hs2", hs2)
        End With
    End Sub

    Private Shared Sub WindFileIO2491()
        ' short-cut to convert all enum keys from nouns to sentence-case
        ReplaceValues("^.*BuildingType$", "ENCLOSED", "Enclosed")
        ReplaceValues("^.*BuildingType$", "OPEN", "Open")
        ReplaceValues("^.*BuildingType$", "PARTIALLY OPEN", "Partially Open")
        ReplaceValues("^.*BuildingType$", "PARTIALLY ENCLOSED", "Partially Enclosed")
        ReplaceValues("^.*BuildingType$", "L SHAPED", "L Shaped")
    End Sub

    Private Shared Sub WindFileIO2483()
        ' The matching keys are copied into a list first, because the loop below removes and
        ' renames keys.
        Dim OverhangsIsStd As List(Of String) = FileIODictionary.Keys.Where(Function(x) x.Contains("Overhangs.IsStd")).ToList

        For Each f As String In OverhangsIsStd

            Dim OverhangConfig As String = f.Replace("Overhangs.IsStd", "Overhangs.Configuration")
            Dim OverhangCount As String = f.Replace("Overhangs.IsStd", "Overhangs.Count")
            ' The overhang count is forced to 3 when present, which sets how many indexed
            ' overhangs are renamed below.
            If FileIODictionary.ContainsKey(OverhangCount) Then FileIODictionary(OverhangCount) = 3

            ' "true" maps to "All Same" and "false" maps to "Symmetrical". Any other value creates
            ' no Configuration key, but the IsStd key is still removed.
            Select Case FileIODictionary(f).ToLower
                Case "true" : NewKeyFromOldKeys(f, OverhangConfig, "All Same")
                Case "false" : NewKeyFromOldKeys(f, OverhangConfig, "Symmetrical")
            End Select

            FileIODictionary.Remove(f)

            If FileIODictionary.ContainsKey(OverhangCount) Then
                For i As Integer = 0 To FileIODictionary(OverhangCount) - 1
                    ' For f = "X.Overhangs.IsStd" and i = 0, this renames "X.Overhangs.0.OHType"
                    ' to "X.Overhangs.0.Type". OH and Param move to Width and Location in the same
                    ' way.
                    Dim key1 As String = f.Replace("Overhangs.IsStd", $"Overhangs.{i}.OHType")
                    ReplaceKeys(key1, key1.Replace("OHType", "Type"), True)
                    Dim key2 As String = f.Replace("Overhangs.IsStd", $"Overhangs.{i}.OH")
                    ReplaceKeys(key2, key2.Replace("OH", "Width"), True)
                    Dim key3 As String = f.Replace("Overhangs.IsStd", $"Overhangs.{i}.Param")
                    ReplaceKeys(key3, key3.Replace("Param", "Location"), True)
                Next
            End If

        Next

    End Sub

    Private Shared Sub WindFileIO2294()
        ' Both checkboxes come from the same Override_Ht value, and each becomes "True" for a
        ' positive height.
        NewKeyFromOldKeys("^Building\.(.+)\.Override_Ht$", "Building.$1.Override_Ht_Checkbox", Function(x) (x > 0).ToString)
        NewKeyFromOldKeys("^Building\.(.+)\.Override_Ht$", "Building.$1.Override_RoofArea_Checkbox", Function(x) (x > 0).ToString)
    End Sub

    Private Shared Function DictionaryValue(FileIOKey As String) As Double
        ' A missing key reads as 0, so the height formulas below still get a number when a key is
        ' absent.
        Return If(FileIODictionary.ContainsKey(FileIOKey), FileIODictionary(FileIOKey), 0)
    End Function

    Private Shared Sub WindFileIO2295()
        ' change English/Metric to ENGLISH/METRIC
        ReplaceKeys("FlagSwitchUnits", "Form_Units")
        If FileIODictionary.ContainsKey("Form_Units") Then
            ' A stored 0 means English units, and any other number becomes "METRIC".
            If CDbl(FileIODictionary("Form_Units")) = 0 Then FileIODictionary("Form_Units") = "ENGLISH" Else FileIODictionary("Form_Units") = "METRIC"
        End If

        ReplaceKeys("^Building\.Open(.*)\.D$", "Building.Open$1.HorizontalWidth", True)
        ReplaceKeys("^Building\.Open(.*)\.RidgeLength$", "Building.Open$1.L", True)
        ReplaceKeys("^Building\.Open(.*)\.RoofSlope$", "Building.Open$1.Slope", True)
        ' RoofSlope and Theta both end up as Slope.
        ReplaceKeys("^Building\.Open(.*)\.Theta$", "Building.Open$1.Slope", True)

        ' Every Open building that has a Slope gets RE set to "Slope" and HtEntry set to "Mean".
        NewKeyFromOldKeys("^Building\.Open(.*)\.(Slope)$", "Building.Open$1.RE", "Slope")
        NewKeyFromOldKeys("^Building\.Open(.*)\.(Slope)$", "Building.Open$1.HtEntry", "Mean")

        ' Pitch is the rise per 12 of run. A slope of 45 degrees gives 12, and about 18.43 degrees
        ' gives 4. Val reads only the leading number of the stored text.
        NewKeyFromOldKeys("^Building\.Open(.*)\.(Slope)$", "Building.Open$1.Pitch", Function(slope1) (Math.Tan(Val(slope1) * Math.PI / 180) * 12).ToString)

        ReplaceKeys("^Building\.Open(.*)\.MeanHeight", "Building.Open$1.H", True)
        ReplaceKeys("^Building\.Open(.*)\.h", "Building.Open$1.H", True)

        ' change building open height keys from eave to ridge, or eave to min, or mono-wall to ridge, etc.
        Dim H As Double = DictionaryValue("Building.OpenPitched.H")
        Dim Slope As Double = DictionaryValue("Building.OpenPitched.Slope")
        Dim L As Double = DictionaryValue("Building.OpenPitched.L")
        If FileIODictionary.ContainsKey("Building.OpenPitched.RHt") Then
            ' H is taken as a mean height, offset by the rise over a quarter of the span. With H =
            ' 20, a slope of 45 degrees and L = 40, RHt is 30 and EHt is 10. The heights are
            ' written only when an RHt key already exists.
            FileIODictionary("Building.OpenPitched.RHt") = (H + Math.Tan(Slope * Math.PI / 180) * L / 4).ToString
            FileIODictionary("Building.OpenPitched.EHt") = (H - Math.Tan(Slope * Math.PI / 180) * L / 4).ToString
        End If

        H = DictionaryValue("Building.OpenTroughed.H")
        Slope = DictionaryValue("Building.OpenTroughed.Slope")
        L = DictionaryValue("Building.OpenTroughed.L")
        If FileIODictionary.ContainsKey("Building.OpenTroughed.RHt") Then
            FileIODictionary("Building.OpenTroughed.RHt") = (H + Math.Tan(Slope * Math.PI / 180) * L / 4).ToString
            FileIODictionary("Building.OpenTroughed.EHt") = (H - Math.Tan(Slope * Math.PI / 180) * L / 4).ToString
        End If

        H = DictionaryValue("Building.OpenMonoslope.H")
        Slope = DictionaryValue("Building.OpenMonoslope.Slope")
        L = DictionaryValue("Building.OpenMonoslope.L")
        If FileIODictionary.ContainsKey("Building.OpenMonoslope.RHt") Then
            ' The monoslope offset uses half the span instead of a quarter. With H = 20, a slope
            ' of 45 degrees and L = 20, RHt is 30 and EHt is 10.
            FileIODictionary("Building.OpenMonoslope.RHt") = (H + Math.Tan(Slope * Math.PI / 180) * L / 2).ToString
            FileIODictionary("Building.OpenMonoslope.EHt") = (H - Math.Tan(Slope * Math.PI / 180) * L / 2).ToString
        End If
        ReplaceKeys("^Building\.(.+)\.Slope_Input", "Building.$1.Pitch", True)
    End Sub
End Class
