Imports ZalsaDex

' Opens and saves .wnd project files the way ClsASCE7.FileIOTop does: the key file is read into
' ValretroFileIO (with the wind upgrade steps registered), the WPF-free settings classes read and
' write their own keys, and the writer list is saved back to disk.
Public Class FileIOTests

    Private Shared Function WriteWnd(ParamArray lines As String()) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".wnd")
        IO.File.WriteAllLines(path, lines)
        Return path
    End Function

    Private Shared Function ReadWnd(path As String) As (Topo As ZalsaFen.ClsTopographic, Elevs As ZalsaFen.ClsGenerate_Elevs)
        FileIOUpdater.WindListUpdate()
        ValretroFileIO.ReadFile(path)
        ValretroFileIO.ReadOrWrite = "READ"
        Dim topo As New ZalsaFen.ClsTopographic
        topo.FileIO("Setting")
        Dim elevs As New ZalsaFen.ClsGenerate_Elevs
        elevs.FileIO("Setting")
        Return (topo, elevs)
    End Function

    <Fact>
    Public Sub OldWnd_IsUpgradedReadAndSavedBack()
        Dim path = WriteWnd("""VersionNum"",""2.5.2.4""",
                            """RefElevs.Base_Dist"",120",
                            """Setting.TOPOGRAPHIC.HillType"",""2-D RIDGE""",
                            """Setting.TOPOGRAPHIC.Topographic"",True",
                            """Setting.TOPOGRAPHIC.TLh"",250",
                            """Setting.GeneratedElevations.Elev_Type"",""Manual""",
                            """Setting.GeneratedElevations.Manual_List_Count"",2",
                            """Setting.GeneratedElevations.Manual_List_Item_0"",30",
                            """Setting.GeneratedElevations.Manual_List_Item_1"",15.5")
        Dim read = ReadWnd(path)
        Dim topo = read.Topo, elevs = read.Elevs

        ' Step 2525 turns the base distance from inches into feet.
        Assert.Equal("10", ValretroFileIO.FileIODictionary("RefElevs.Base_Dist"))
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
        Dim saved = WriteWnd()
        ValretroFileIO.FileIOWriter(saved)
        Dim lines = IO.File.ReadAllLines(saved)
        Assert.Contains("""Setting.TOPOGRAPHIC.HillType"",""2-D RIDGE""", lines)
        Assert.Contains("""Setting.TOPOGRAPHIC.TLh"",250", lines)
        Assert.Contains("""Setting.GeneratedElevations.Manual_List_Item_1"",15.5", lines)

        Dim again = ReadWnd(saved)
        Assert.Equal(topo.HillType, again.Topo.HillType)
        Assert.Equal(topo.H, again.Topo.H)
        Assert.Equal(elevs.Manual_List, again.Elevs.Manual_List)
    End Sub

    <Fact>
    Public Sub CurrentWnd_IsNotUpgradedAgain()
        Dim path = WriteWnd("""VersionNum"",""2.5.2.9""", """RefElevs.Base_Dist"",120")
        ReadWnd(path)
        Assert.Equal("120", ValretroFileIO.FileIODictionary("RefElevs.Base_Dist"))
    End Sub

    <Fact>
    Public Sub UnknownText_FallsBackToDefaults()
        Dim path = WriteWnd("""VersionNum"",""2.5.2.9""", """RefElevs.Base_Dist"",0",
                            """Setting.TOPOGRAPHIC.Manual_Kzt"",""yes""")
        Dim topo = ReadWnd(path).Topo
        Assert.False(topo.Manual_Kzt)
        Assert.Equal("No Obstruction", topo.HillType)
        Assert.Equal(1.0, topo.KztValue)
    End Sub

End Class
