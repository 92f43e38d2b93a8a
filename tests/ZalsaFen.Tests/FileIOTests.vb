' Opens and saves .wnd project files the way ClsASCE7.FileIOTop does: the keys of the file are in
' ValretroFileIO's dictionary, the WPF-free settings classes read and write their own keys, and the
' writer list is saved back to disk. (ValretroFileIO.ReadFile itself ends in FileIOUpdater, which
' names a WPF window, so the dictionary is filled here the way ReadFile fills it.)
Public Class FileIOTests

    Private Shared Sub Load(ParamArray lines As String())
        ' As ReadFile: split at the first comma, quotes removed, a repeated key keeps the last value.
        ValretroFileIO.FileIODictionary.Clear()
        For Each line In lines
            Dim parts = line.Split({","c}, 2)
            ValretroFileIO.FileIODictionary(parts(0).Replace("""", "")) = If(parts.Length > 1, parts(1).Replace("""", ""), "")
        Next
    End Sub

    Private Shared Function ReadSettings() As (Topo As ZalsaFen.ClsTopographic, Elevs As ZalsaFen.ClsGenerate_Elevs)
        ValretroFileIO.ReadOrWrite = "READ"
        Dim topo As New ZalsaFen.ClsTopographic
        topo.FileIO("Setting")
        Dim elevs As New ZalsaFen.ClsGenerate_Elevs
        elevs.FileIO("Setting")
        Return (topo, elevs)
    End Function

    <Fact>
    Public Sub OpenedWnd_IsReadAndSavedBack()
        Load("""VersionNum"",""2.5.2.9""",
             """Setting.TOPOGRAPHIC.HillType"",""2-D RIDGE""",
             """Setting.TOPOGRAPHIC.Topographic"",True",
             """Setting.TOPOGRAPHIC.TLh"",250",
             """Setting.GeneratedElevations.Elev_Type"",""Manual""",
             """Setting.GeneratedElevations.Manual_List_Count"",2",
             """Setting.GeneratedElevations.Manual_List_Item_0"",30",
             """Setting.GeneratedElevations.Manual_List_Item_1"",15.5")
        Dim read = ReadSettings()
        Dim topo = read.Topo, elevs = read.Elevs

        Assert.Equal("2-D RIDGE", topo.HillType)
        Assert.True(topo.Topographic)
        Assert.Equal(250.0, topo.Lh)
        ' A missing key takes FileIO's default (100), not the constructor's 50.
        Assert.Equal(100.0, topo.H)
        Assert.Equal("Manual", elevs.ElevType)
        Assert.Equal(10.0, elevs.Elev_Inc)
        Assert.Equal(New List(Of Double) From {30, 15.5}, elevs.Manual_List)

        ValretroFileIO.ReadOrWrite = "WRITE"
        ValretroFileIO.FileIOWriterList.Clear()
        ValretroFileIO.LineIO("VersionNum", "2.5.2.9")
        topo.FileIO("Setting")
        elevs.FileIO("Setting")
        Dim saved = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".wnd")
        ValretroFileIO.FileIOWriter(saved)
        Dim lines = IO.File.ReadAllLines(saved)
        Assert.Contains("""Setting.TOPOGRAPHIC.HillType"",""2-D RIDGE""", lines)
        Assert.Contains("""Setting.TOPOGRAPHIC.TLh"",250", lines)
        Assert.Contains("""Setting.GeneratedElevations.Manual_List_Item_1"",15.5", lines)

        Load(lines)
        Dim again = ReadSettings()
        Assert.Equal(topo.HillType, again.Topo.HillType)
        Assert.Equal(topo.H, again.Topo.H)
        Assert.Equal(elevs.Manual_List, again.Elevs.Manual_List)
    End Sub

    <Fact>
    Public Sub OldWnd_BaseDistanceStepTurnsInchesIntoFeet()
        FileIOUpdater.WindListUpdate()
        Dim step2525 = FileIOUpdater.FileIOUpdaterList.Single(Function(u) u.NewVersionID = "2525")
        Load("""VersionNum"",""2.5.2.4""", """RefElevs.Base_Dist"",120")
        step2525.Updater.Invoke()
        Assert.Equal("10", ValretroFileIO.FileIODictionary("RefElevs.Base_Dist"))
        ' Zero is left as it is.
        Load("""VersionNum"",""2.5.2.4""", """RefElevs.Base_Dist"",0")
        step2525.Updater.Invoke()
        Assert.Equal("0", ValretroFileIO.FileIODictionary("RefElevs.Base_Dist"))
    End Sub

End Class
