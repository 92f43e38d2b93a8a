Imports ZalsaDex

' Opens and saves .lug files the way ClsLug.FileIOTop does: QualaTia registers its lug upgrade
' steps, the key file is read into ValretroFileIO, and the writer list is saved back to disk.
Public Class FileIOTests

    Private Shared Function WriteLug(ParamArray lines As String()) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".lug")
        IO.File.WriteAllLines(path, lines)
        Return path
    End Function

    Private Shared Sub ReadLug(path As String)
        FileIOUpdater.LugListUpdate()
        ValretroFileIO.ReadFile(path)
        ValretroFileIO.ReadOrWrite = "READ"
    End Sub

    <Fact>
    Public Sub OldLug_IsUpgradedReadAndSavedBack()
        Dim path = WriteLug("""VersionNum"",""1.0.7.0""",
                            """ID"",""Lug_Cylinder_Stub""",
                            """Lug_Cylinder_Stub.Tk"",0.625",
                            """Fexx"",70000")
        ReadLug(path)

        ' Step 1071 splits the single keeper thickness into inner and outer plates.
        Assert.False(ValretroFileIO.FileIODictionary.ContainsKey("Lug_Cylinder_Stub.Tk"))
        Dim tki As Double, tko As Double, id As String = "", fexx As Double
        ValretroFileIO.LineIO("Lug_Cylinder_Stub.Tki", tki, 0)
        ValretroFileIO.LineIO("Lug_Cylinder_Stub.Tko", tko, 0)
        ValretroFileIO.LineIO("ID", id, "")
        ValretroFileIO.LineIO("Fexx", fexx, 0)
        Assert.Equal(0.625, tki)
        Assert.Equal(0.625, tko)
        Assert.Equal("Lug_Cylinder_Stub", id)

        ValretroFileIO.ReadOrWrite = "WRITE"
        ValretroFileIO.FileIOWriterList.Clear()
        ValretroFileIO.LineIO("VersionNum", "1.0.7.1")
        ValretroFileIO.LineIO("ID", id)
        ValretroFileIO.LineIO("Lug_Cylinder_Stub.Tki", tki)
        ValretroFileIO.LineIO("Lug_Cylinder_Stub.Tko", tko)
        ValretroFileIO.LineIO("Fexx", fexx)
        Dim saved = WriteLug()
        ValretroFileIO.FileIOWriter(saved)
        Assert.Equal({"""VersionNum"",""1.0.7.1""", """ID"",""Lug_Cylinder_Stub""", """Lug_Cylinder_Stub.Tki"",0.625",
                      """Lug_Cylinder_Stub.Tko"",0.625", """Fexx"",70000"}, IO.File.ReadAllLines(saved))
    End Sub

    <Fact>
    Public Sub CurrentLug_KeepsItsKeys()
        ReadLug(WriteLug("""VersionNum"",""1.0.7.1""", """Lug_Cylinder_Stub.Tk"",0.625"))
        Assert.True(ValretroFileIO.FileIODictionary.ContainsKey("Lug_Cylinder_Stub.Tk"))
        Assert.False(ValretroFileIO.FileIODictionary.ContainsKey("Lug_Cylinder_Stub.Tki"))
    End Sub

End Class
