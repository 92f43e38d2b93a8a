Imports System.Data
Imports System.Resources

' Reads the shipped shackle catalogue (QualaTia's My.Resources.Shackle_Data) as ClsShackleData and
' ClsShackle load it: DataSet.ReadXml, first table, one row per shackle. The lookups themselves
' (FindShackle, ShackleSelected) call ZalsaDex extensions whose module builds WPF values, so they
' do not run under Mono and have no test here.
Public Class ShackleTests

    Private Shared Function Catalogue() As DataTable
        Dim res As New ResourceManager("QualaTia.Resources", GetType(QualaTia.ClsShackleData).Assembly)
        Dim ds As New DataSet
        ds.ReadXml(New StringReader(res.GetString("Shackle_Data")))
        Return ds.Tables(0)
    End Function

    <Fact>
    Public Sub Catalogue_HoldsTheLugDefaultShackle()
        ' The lug default: 12 t bolt type anchor shackle, 1-1/4 in.
        Dim row = Catalogue().Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("Model")) = "G-2130/S-2130" AndAlso CDbl(r("capacity_tons")) = 12)
        Assert.Equal(2.03, CDbl(row("Jaw_Width")), 3)
        Assert.Equal(1.38, CDbl(row("pin_size")), 3)
        Assert.Equal(4.69, CDbl(row("Inside_Depth")), 3)
    End Sub

    <Fact>
    Public Sub Catalogue_CapacityTextMatchesTonsForTheLookup()
        ' FindShackle compares Val(capacity text without "Tons") with capacity_tons within 0.01, and
        ' the loaders cut the text at the first "T"; every row must survive both and be unique.
        Dim numeric = {"Jaw_Width", "Inside_Dia", "Inside_Depth", "shackle_dia", "boss_size", "fillet_rad", "pin_shoulder_dia",
                       "pin_shoulder", "pin_length", "pin_holesize", "pin_size", "pinhead_fillet", "clevis_pin_length", "capacity_tons"}
        Dim keys As New HashSet(Of String)
        For Each r As DataRow In Catalogue().Rows
            Dim cap = CStr(r("Capacity"))
            If cap.Contains("Ton") Then cap = cap.Split("T"c)(0)
            Assert.Equal(CDbl(r("capacity_tons")), Val(cap.Trim), 2)
            For Each c In numeric
                Assert.True(CDbl(r(c)) >= 0, c)
            Next
            Assert.True(keys.Add($"{Val(cap)}|{r("Model")}"), $"{cap} {r("Model")} repeats")
        Next
        Assert.Contains("12|G-2130/S-2130", keys)
        Assert.Contains("3.25|G-213/S-213", keys)
    End Sub

End Class
