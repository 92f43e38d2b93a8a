' The shackle catalogue as ClsShackleData reads it. FindShackle itself compares through a ZalsaDex
' extension whose module builds WPF values, so it does not run under Mono; the reader behind it
' (ClsShackleData.GetDataTable into ClsShackleEntryCollection) does, and is called here as it stands.
Public Class ShackleTests

    <Fact>
    Public Sub Catalogue_HasRowsForEveryModelThePickerOffers()
        Dim data As New QualaTia.ClsShackleData
        GetType(QualaTia.ClsShackleData).GetMethod("GetDataTable", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(data, Nothing)
        Dim entries = CType(GetType(QualaTia.ClsShackleData).GetProperty("ShackleData", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), QualaTia.ClsShackleEntryCollection)

        ' FindShackle takes the first entry within 0.01 t of Val(capacity text) whose Model matches,
        ' so every row must give back its own tons and no pair may repeat.
        Dim keys As New HashSet(Of String)
        For Each e In entries
            Assert.Equal(e.CapacityTons, Val(e.Cap.Trim), 2)
            Assert.True(keys.Add($"{e.CapacityTons}|{e.Model}"), $"{e.Cap} {e.Model} repeats")
            ' The 3D shackle needs a body, pin and eye, and a bow no narrower than the jaw.
            Assert.True(e.JawWidth > 0 AndAlso e.PinSize > 0 AndAlso e.ShackleDia > 0 AndAlso e.BossSize > 0 AndAlso e.InsideDepth > e.JawWidth / 2, $"{e.Cap} {e.Model}")
            Assert.True(e.InsideDia >= e.JawWidth, $"{e.Cap} {e.Model}")
        Next
        ' The lug's default shackle.
        Assert.Contains("12|G-2130/S-2130", keys)

        ' The picker names a model by its first part (G-2130); ShackleModelClick maps it to the
        ' catalogue model that carries that part.
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until dir Is Nothing OrElse Directory.Exists(Path.Combine(dir.FullName, "003_QualaTia"))
            dir = dir.Parent
        Loop
        Dim xaml = XDocument.Load(Path.Combine(dir.FullName, "003_QualaTia", "src", "WPFShackleModel.xaml"))
        Dim offered = xaml.Descendants().Where(Function(x) x.Name.LocalName = "RadioButton").Select(Function(x) CStr(x.Attribute("Content"))).ToList
        Assert.Equal(11, offered.Count)
        For Each m In offered
            Assert.True(entries.Any(Function(e) e.Model.Split("/"c).Contains(m.Trim)), $"no catalogue rows for {m}")
        Next
    End Sub

End Class
