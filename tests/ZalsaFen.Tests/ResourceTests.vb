' Reads the shipped ASCE 7 tables from ZalsaFen's own resources the way the jobs do
' (XMLResources.GetDataSet is DataSet.ReadXml behind a WPF error box, so it is read directly here),
' and checks interpolated values against the published figures.
Public Class ResourceTests

    Private Shared ReadOnly Res As New ResourceManager("ZalsaFen.Resources", GetType(ZalsaFen.ClsMWFRSCh28Pt2).Assembly)

    Private Shared Function Xml(name As String) As String
        Return Res.GetString(name)
    End Function

    Private Shared Function GetDataSet(xmlResource As String) As DataSet
        Dim ds As New DataSet
        Using reader As New IO.StringReader(xmlResource)
            ds.ReadXml(reader)
        End Using
        Return ds
    End Function

    ' Velocity pressure (psf) with Kd 0.85 and Kz from the edition's power law (15 ft floor), to
    ' check the shipped table against the equation it tabulates: qz = 0.00256 Kz Kd V^2.
    Private Shared Function Qz(z As Double, alpha As Double, zg As Double, v As Double) As Double
        Return 0.00256 * 2.01 * Math.Pow(Math.Max(z, 15) / zg, 2 / alpha) * 0.85 * v * v
    End Function

    ' Tabulated pressures are rounded to 0.1 psf.
    Private Shared Sub Near(expected As Double, actual As Double)
        Assert.InRange(actual, expected - 0.06, expected + 0.06)
    End Sub

    <Fact>
    Public Sub Interpolate_DoublePair_BlendsHeightAndSpeed()
        ' ClsMWFRSCh27Pt2 blends the wall table's height and speed with Interpolate_DoublePair:
        ' h 17.5 between the 20 and 15 ft rows, V 112.5 between the 110 and 115 columns (Exposure B, L/B 1).
        Dim b = GetDataSet(Xml("A710_Table_27_6_1B")).Tables(0)
        Dim blended = ValretroFunctions.Interpolate_DoublePair(110, 112.5, 115, 20, 17.5, 15, CDbl(b.Rows(33)(2)), CDbl(b.Rows(33)(5)), CDbl(b.Rows(35)(2)), CDbl(b.Rows(35)(5)))
        Near((Qz(17.5, 7, 1200, 112.5) * 0.85 * 1.3), blended)
    End Sub

    <Fact>
    Public Sub CCAndMWFRSTables_InterpolateToThePublishedFigures()
        ' Each job selects its rows (DataView or LINQ on the table's key columns) and interpolates
        ' them with ValretroFunctions.Interpolate on one key column. Cases: resource, table, row
        ' selection, key column, value column, key value, expected value, tolerance.
        Dim q110 = 0.00256 * 0.7 * 0.85 * 110 ^ 2
        Dim q120 = 0.00256 * 0.7 * 0.85 * 120 ^ 2
        Dim qC30 = Qz(30, 9.5, 900, 120)
        Dim qC45 = (Qz(40, 9.5, 900, 120) + Qz(50, 9.5, 900, 120)) / 2
        Dim gcp1At100 = -1.7 + 0.7 * Math.Log10(100 / 10) / Math.Log10(500 / 10)
        Dim a716Flat = "RoofType = 'Gabled' AND Convert(Slope_Min, 'System.Double') = 0 AND Zone = "
        Dim cases = {
            ("A710_Fig28_4_1", "LoadCaseA", "", "RoofAngle", "Surf1", 12.5, 0.465, 0.001),          ' 7-10 Fig 28.4-1 zone 1: 0.40 at 5°, 0.53 at 20°
            ("A710_Fig28_4_1", "LoadCaseB", "", "RoofAngle", "Surf2E", 30.0, -1.07, 0.001),
            ("A705_Fig6_101", "LoadCaseA", "", "RoofAngle", "Surf1E", 90.0, 0.68, 0.001),
            ("A705_Fig6_3", "Calc_Press", "Slope_Min = '0' AND Zone = '1'", "Area", "Max-90", 10.0, 5.9, 0.06),  ' 7-05 Fig 6-3, 90 mph
            ("A705_Fig6_3", "Calc_Press", "Slope_Min = '0' AND Zone = '1'", "Area", "Min-90", 10.0, -14.6, 0.06),
            ("A705_Fig6_3", "Calc_Press", "Zone = '4'", "Area", "Max-90", 10.0, 14.6, 0.06),
            ("A705_Fig6_3", "Calc_Press", "Zone = '4'", "Area", "Min-90", 10.0, -15.8, 0.06),
            ("A710_Fig30_5_1", "Calc_Press", "Slope_Min = '0' AND Zone = '1'", "Area", "Max-120", 10.0, q120 * 0.48, 0.06),   ' qh (GCp - GCpi), Exposure B h 30 ft
            ("A710_Fig30_5_1", "Calc_Press", "Slope_Min = '0' AND Zone = '1'", "Area", "Min-120", 10.0, -q120 * 1.18, 0.06),
            ("A716_Fig30_4_1_LC1", "Row", a716Flat & "'3'", "Area", "V_110", 10.0, q110 * 0.48, 0.06),               ' 7-16 Fig 30.3-2A, roof ≤ 7°
            ("A716_Fig30_4_1_LC2", "Row", a716Flat & "'1'''", "Area", "V_110", 10.0, -q110 * 1.08, 0.06),
            ("A716_Fig30_4_1_LC2", "Row", a716Flat & "'3'", "Area", "V_110", 10.0, -q110 * 3.38, 0.06),
            ("A716_Fig30_4_1_LC2", "Row", a716Flat & "'1'", "Area", "V_110", 100.0, q110 * (gcp1At100 - 0.18), 0.06),  ' log-area GCp
            ("A710_Table30_7_2LoadCase1", "Calc_Press", "Roof = 'MONOSLOPE/FLAT' AND Zone = '1'", "ht", "V120", 30.0, qC30 * 0.48, 0.06),  ' Exposure C
            ("A710_Table30_7_2LoadCase2", "Calc_Press", "Roof = 'MONOSLOPE/FLAT' AND Zone = '3'", "ht", "V120", 30.0, -qC30 * 3.38, 0.06),
            ("A716_Table30_6_2LoadCase2", "Calc_Press", "Roof = 'Flat' AND Zone = '1'", "ht", "V120", 30.0, -qC30 * 1.58, 0.06),
            ("A716_Table30_6_2LoadCase2", "Calc_Press", "Roof = 'Flat' AND Zone = '3'", "ht", "V120", 45.0, -qC45 * 3.38, 0.1),  ' between the 40 and 50 ft rows
            ("A716_Fig30_12_11", "root", "", "HD_Ratio", "A_0", 1.0, 0.85, 0.001),                   ' 7-16 Fig 30.12-1 bin walls
            ("A716_Fig30_12_11", "root", "", "HD_Ratio", "A_90", 2.0, -1.4 * (1 + 0.55 * 1.25 * Math.Log10(2)), 0.001),
            ("A716_Table30_6_2_Lambda", "Row", "", "h", "C", 30.0, 1.4, 0.001),                     ' 7-16 Fig 30.4-1 height factor
            ("A716_Table30_6_2_Lambda", "Row", "", "h", "B", 10.0, 0.82, 0.001),                    ' below the first row: 15 ft value
            ("A716_Table30_6_2_Lambda", "Row", "", "h", "D", 37.5, 1.72, 0.001)}
        For Each c In cases
            Dim dt = GetDataSet(Xml(c.Item1)).Tables(c.Item2)
            Dim rows = New DataView(dt, c.Item3, "", DataViewRowState.CurrentRows).ToTable()
            Dim actual = ValretroFunctions.Interpolate(rows, c.Item4, c.Item5, c.Item6)
            Assert.True(Math.Abs(actual - c.Item7) <= c.Item8, $"{c.Item1} {c.Item3} {c.Item5} at {c.Item6}: {actual}, expected {c.Item7}")
        Next
        ' CC_Ch30Pt7Base.GCpa reads one "A_<angle>" column per entry of its Angles list.
        Dim bin = GetDataSet(Xml("A716_Fig30_12_11")).Tables("root")
        For Each angle In {0, 15, 30, 45, 60, 75, 90, 105, 120, 135, 150, 160, 180}
            Assert.True(bin.Columns.Contains($"A_{angle}"), $"A_{angle}")
        Next
    End Sub

    <Fact>
    Public Sub SteepDome_WindwardCpStaysAt08()
        ' Rise f/D = 0.6 is past the 0.5 cutoff of the dome figure, where Cp is 0.8; h/D = 2 reads
        ' the round-dome curve alone.
        Assert.Equal(0.8F, New ZalsaFen.ClsMWFRSDomed(6, 10, 20).Cp_Windward())
    End Sub

End Class
