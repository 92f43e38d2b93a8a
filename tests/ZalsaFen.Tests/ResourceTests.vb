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
    Public Sub MWFRSConversion_KeepsEachBasisInTheSameColumnAcrossStandards()
        ' ClsASCE7's shared constructor reads the table this way; ConvertMWFRS relies on column order.
        Dim x As New XMLReadMultipleFiles()
        x.AddDatatables(Xml("MWFRSConversion"), "Methods", Nothing, 0)
        Assert.Equal("Analytical Low-Rise", x.GetField("Methods", "Standard", "ASCE 7-05", Nothing, "EnvelopeLowRise"))
        Assert.Equal("Ch 28 Pt 1", x.GetField("Methods", "Standard", "ASCE 7-16", Nothing, "EnvelopeLowRise"))
        Dim dt = x.DataSet_Data.Tables("Methods")
        Dim keys = dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        Assert.Equal(keys.Count, keys.Distinct().Count())
        Assert.Contains("FBC 2023", keys)
    End Sub

    <Fact>
    Public Sub PositionalGrids_ReadAtTheJobsOffsets()
        ' Walls (ClsMWFRSCh27Pt2.NetWindPressureOnWall_Table27_6_1): data from row 5 (B, D) or 4 (C);
        ' h <= 15 ft is M_Offset 30; V 110 with L/B 1 is column 1 + 0 + 1; case 0 (ph) is the first row.
        ' Net windward + leeward: qh G (0.8 + 0.5), G 0.85; Kz of Exposure B, C, D (alpha, zg).
        For Each t In {("B", 5, 7.0, 1200.0), ("C", 4, 9.5, 900.0), ("D", 5, 11.5, 700.0)}
            Dim dt = GetDataSet(Xml("A710_Table_27_6_1" & t.Item1)).Tables(0)
            Dim row = t.Item2 + 30
            Assert.Equal("15 ph", CStr(dt.Rows(row)(0)))
            Assert.Equal("110", CStr(dt.Rows(1)(2)))
            Assert.Equal("1", CStr(dt.Rows(2)(2)))
            Near(Qz(15, t.Item3, t.Item4, 110) * 0.85 * 1.3, CDbl(dt.Rows(row)(2)))
        Next
        ' The job blends height and speed with Interpolate_DoublePair: h 17.5, V 112.5, Exposure B, L/B 1.
        Dim b = GetDataSet(Xml("A710_Table_27_6_1B")).Tables(0)
        Dim blended = ValretroFunctions.Interpolate_DoublePair(110, 112.5, 115, 20, 17.5, 15, CDbl(b.Rows(33)(2)), CDbl(b.Rows(33)(5)), CDbl(b.Rows(35)(2)), CDbl(b.Rows(35)(5)))
        Near((Qz(17.5, 7, 1200, 112.5) * 0.85 * 1.3), blended)

        ' Roof (NetWindPressureOnRoof_Table27_6_2): data from row 6, 14 rows per height (h <= 15 ft is
        ' +210), slope <= 9.46 deg is +0, load case 1 first; zone 1 at V 110 is column 1. Exposure C,
        ' flat roof zone 1: qh G (-0.9), the other case qh G (-0.18). Both editions use this layout.
        For Each name In {"A710_Table_27_6_2", "A716_Table_27_5_2"}
            Dim dt = GetDataSet(Xml(name)).Tables(0)
            Assert.Equal("15 ft 9.46 deg LC1", CStr(dt.Rows(216)(0)))
            Assert.Equal("110", CStr(dt.Rows(1)(1)))
            Assert.Equal("1", CStr(dt.Rows(2)(1)))
            Dim qh = Qz(15, 9.5, 900, 110) * 0.85
            Near(qh * -0.9, Val(dt.Rows(216)(1)))
            Near(qh * -0.18, Val(dt.Rows(217)(1)))
        Next

        ' Simplified Ps30 (ClsMWFRSCh28Pt2.Calc_Ps30): one table per zone, row j for the j-th speed of
        ' the list each edition passes (ClsASCE7_xx.New), one column per slope band.
        Dim s10 = GetDataSet(Xml("A710_Fig28_6_11"))
        Assert.Equal(10, s10.Tables.Count)
        Assert.All(s10.Tables.Cast(Of DataTable), Sub(t) Assert.Equal(9, t.Rows.Count))
        ' ASCE 7-10 Fig 28.6-1, 110 mph, 0-5 deg: zone A 19.2 psf, zone C 12.7 psf.
        Assert.Equal(19.2, CDbl(s10.Tables(0).Rows(0)(0)), 1)
        Assert.Equal(12.7, CDbl(s10.Tables(2).Rows(0)(0)), 1)
        ' ASCE 7-16 and 7-22 share Fig 28.5-1: 17 speed rows, 85 to 200 mph (row 13 is 170 mph).
        Dim s16 = GetDataSet(Xml("A716_Fig28_5_1"))
        Assert.All(s16.Tables.Cast(Of DataTable), Sub(t) Assert.Equal(17, t.Rows.Count))
        Assert.Equal(45.8, CDbl(s16.Tables(0).Rows(13)(0)), 1)
        ' 115 mph is row 6 in 7-16 and row 1 in 7-10, with the same published zone A figure, 21.0 psf.
        Assert.Equal(21.0, CDbl(s16.Tables(0).Rows(6)(0)), 1)
        Assert.Equal(21.0, CDbl(s10.Tables(0).Rows(1)(0)), 1)
        ' ASCE 7-05 Fig 6-2, 90 mph: zone A 12.8 (0-5 deg), 14.5 (10 deg), 14.4 (30-45 deg).
        Dim s05 = GetDataSet(Xml("A705_Fig6_21"))
        Assert.Equal(12.8, CDbl(s05.Tables(0).Rows(1)(0)), 1)
        Assert.Equal(14.5, CDbl(s05.Tables(0).Rows(1)(1)), 1)
        Assert.Equal(14.4, CDbl(s05.Tables(0).Rows(1)(6)), 1)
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

End Class
