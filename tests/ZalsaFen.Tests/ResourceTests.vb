Imports System.Data
Imports System.Resources
Imports ZalsaDex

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

    ' The rows a job selects with LINQ before it interpolates (CC_Ch30Pt2Base, A716_CC_Ch30Pt2/Pt4).
    Private Shared Function Pick(dt As DataTable, match As Func(Of DataRow, Boolean)) As DataTable
        Return dt.AsEnumerable().Where(match).CopyToDataTable()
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
    Public Sub Ch28Pt1_GCpf_InterpolatesByRoofAngle()
        ' ASCE 7-10 Fig 28.4-1, case A zone 1: 0.40 at 5 deg, 0.53 at 20 deg -> 0.465 at 12.5 deg.
        Dim ds = GetDataSet(Xml("A710_Fig28_4_1"))
        Assert.Equal(0.465, ValretroFunctions.Interpolate(ds.Tables("LoadCaseA"), "RoofAngle", "Surf1", 12.5), 3)
        ' Case B zone 2E applies at every angle: -1.07.
        Assert.Equal(-1.07, ValretroFunctions.Interpolate(ds.Tables("LoadCaseB"), "RoofAngle", "Surf2E", 30), 3)
        ' ASCE 7-05 Fig 6-10 end-zone 1E at 90 deg is 0.68.
        Dim ds05 = GetDataSet(Xml("A705_Fig6_101"))
        Assert.Equal(0.68, ValretroFunctions.Interpolate(ds05.Tables("LoadCaseA"), "RoofAngle", "Surf1E", 90), 3)
    End Sub

    <Fact>
    Public Sub Ch28Pt2_Ps30_TablesFollowZoneOrderAndSpeedRows()
        ' One table per zone, one row per speed of the list each edition passes (ClsASCE7_xx.New).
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
    Public Sub Ch30Pt2_NetPressure_RowsBySlopeZoneAndSpeedColumns()
        ' ASCE 7-05 Fig 6-3, 90 mph, roof 0-7 deg, zone 1, 10 sq ft: +5.9 / -14.6 psf. The job reads
        ' the "Max-<V>"/"Min-<V>" columns (DoubleInterpolate, which needs WPF, blends the speeds).
        Dim dt = GetDataSet(Xml("A705_Fig6_3")).Tables("Calc_Press")
        Dim rows = New DataView(dt, "Slope_Min = '0' AND Zone = '1'", "", DataViewRowState.CurrentRows).ToTable()
        Assert.Equal(5.9, ValretroFunctions.Interpolate(rows, "Area", "Max-90", 10), 1)
        Assert.Equal(-14.6, ValretroFunctions.Interpolate(rows, "Area", "Min-90", 10), 1)
        ' Wall zone 4 at 10 sq ft: +14.6 / -15.8 psf.
        Dim walls = New DataView(dt, "Zone = '4'", "", DataViewRowState.CurrentRows).ToTable()
        Assert.Equal(14.6, ValretroFunctions.Interpolate(walls, "Area", "Max-90", 10), 1)
        Assert.Equal(-15.8, ValretroFunctions.Interpolate(walls, "Area", "Min-90", 10), 1)

        ' ASCE 7-10 Fig 30.5-1 has the same layout and the same pnet30 = qh (GCp - GCpi) at h = 30 ft,
        ' Exposure B (Kz 0.70): zone 1, 10 sq ft, GCp +0.3 / -1.0, GCpi 0.18, at 120 mph.
        Dim q120 = 0.00256 * 0.7 * 0.85 * 120 ^ 2
        Dim rows10 = New DataView(GetDataSet(Xml("A710_Fig30_5_1")).Tables("Calc_Press"), "Slope_Min = '0' AND Zone = '1'", "", DataViewRowState.CurrentRows).ToTable()
        Near(q120 * 0.48, ValretroFunctions.Interpolate(rows10, "Area", "Max-120", 10))
        Near(-q120 * 1.18, ValretroFunctions.Interpolate(rows10, "Area", "Min-120", 10))
    End Sub

    <Fact>
    Public Sub Ch30Pt2_A716_LoadCaseAndOverhangTables_ByRoofTypeSlopeZone()
        ' A716_CC_Ch30Pt2 selects RoofType/slope band/Zone, then interpolates on Area in the "V_<speed>"
        ' columns. ASCE 7-16 Fig 30.3-2A (roof <= 7 deg) at 10 sq ft: zone 1' -0.9, zone 3 -3.2, +0.3
        ' everywhere; zone 1 falls from -1.7 (10 sq ft) to -1.0 (500 sq ft) on log area.
        Dim q110 = 0.00256 * 0.7 * 0.85 * 110 ^ 2
        Dim flat = Function(t As DataTable, zone As String) Pick(t, Function(r) CStr(r("RoofType")) = "Gabled" AndAlso Val(r("Slope_Min")) = 0 AndAlso CStr(r("Zone")) = zone)
        Dim lc1 = GetDataSet(Xml("A716_Fig30_4_1_LC1")).Tables("Row")
        Dim lc2 = GetDataSet(Xml("A716_Fig30_4_1_LC2")).Tables("Row")
        Near(q110 * 0.48, ValretroFunctions.Interpolate(flat(lc1, "3"), "Area", "V_110", 10))
        Near(-q110 * 1.08, ValretroFunctions.Interpolate(flat(lc2, "1'"), "Area", "V_110", 10))
        Near(-q110 * 3.38, ValretroFunctions.Interpolate(flat(lc2, "3"), "Area", "V_110", 10))
        Dim gcp1At100 = -1.7 + 0.7 * Math.Log10(100 / 10) / Math.Log10(500 / 10)
        Near(q110 * (gcp1At100 - 0.18), ValretroFunctions.Interpolate(flat(lc2, "1"), "Area", "V_110", 100))
        ' Overhangs: Pnet30 reads "<zone>_OH" rows for every roof zone the LC tables hold; their values
        ' were not checked against the printed figure, only that each is at least as severe as the roof zone.
        Dim oh = GetDataSet(Xml("A716_Fig30_4_1_OH")).Tables("Row")
        For Each zone In {"1'", "1", "2", "3"}
            Dim ohValue = ValretroFunctions.Interpolate(flat(oh, zone & "_OH"), "Area", "V_110", 10)
            Assert.True(ohValue <= ValretroFunctions.Interpolate(flat(lc2, zone), "Area", "V_110", 10), zone)
        Next
    End Sub

    <Fact>
    Public Sub Ch30Pt4_NetPressure_RowsByRoofZoneAndHeight()
        ' A710_CC_Ch30Pt4 (slope < 10 deg: "MONOSLOPE/FLAT") and A716_CC_Ch30Pt4 (slope <= 7 deg: "Flat")
        ' pick Roof and the zone's first character, then interpolate on "ht" in the "V<speed>" columns.
        ' Exposure C, 10 sq ft, GCpi 0.18; flat roof zone 1 -1.4 / zone 3 -3.2, positive +0.3.
        For Each t In {("A710_Table30_7_2", "MONOSLOPE/FLAT"), ("A716_Table30_6_2", "Flat")}
            Dim lc1 = GetDataSet(Xml(t.Item1 & "LoadCase1")).Tables("Calc_Press")
            Dim lc2 = GetDataSet(Xml(t.Item1 & "LoadCase2")).Tables("Calc_Press")
            Dim zone = Function(dt As DataTable, z As String) Pick(dt, Function(r) CStr(r("Roof")) = t.Item2 AndAlso CStr(r("Zone")) = Left(z, 1))
            Dim q = Qz(30, 9.5, 900, 120)
            Near(q * 0.48, ValretroFunctions.Interpolate(zone(lc1, "1"), "ht", "V120", 30))
            Near(-q * 1.58, ValretroFunctions.Interpolate(zone(lc2, "1"), "ht", "V120", 30))
            Near(-q * 3.38, ValretroFunctions.Interpolate(zone(lc2, "3"), "ht", "V120", 30))
            ' A height between rows is a straight line between them (45 ft between 40 and 50 ft).
            Dim mid = (Qz(40, 9.5, 900, 120) + Qz(50, 9.5, 900, 120)) / 2 * -3.38
            Assert.InRange(ValretroFunctions.Interpolate(zone(lc2, "3"), "ht", "V120", 45), mid - 0.1, mid + 0.1)
        Next
    End Sub

    <Fact>
    Public Sub Ch30Pt7_BinWallGCp_ByAspectRatioAndAngle()
        ' ASCE 7-16 Fig 30.12-1: GCp(alpha) = kb C(alpha); at H/D 1, kb = 1 and C(0) = 0.85, C(90) = -1.40.
        ' Below -0.15, kb = 1 - 0.55 (C + 0.15) log10(H/D): H/D 2 at 90 deg gives -1.690.
        Dim dt = GetDataSet(Xml("A716_Fig30_12_11")).Tables("root")
        ' CC_Ch30Pt7Base.GCpa reads one "A_<angle>" column per entry of its Angles list.
        For Each angle In {0, 15, 30, 45, 60, 75, 90, 105, 120, 135, 150, 160, 180}
            Assert.True(dt.Columns.Contains($"A_{angle}"), $"A_{angle}")
        Next
        Assert.Equal(0.85, ValretroFunctions.Interpolate(dt, "HD_Ratio", "A_0", 1), 3)
        Assert.Equal(-1.4, ValretroFunctions.Interpolate(dt, "HD_Ratio", "A_90", 1), 3)
        Assert.Equal(-1.4 * (1 + 0.55 * 1.25 * Math.Log10(2)), ValretroFunctions.Interpolate(dt, "HD_Ratio", "A_90", 2), 3)
    End Sub

    <Fact>
    Public Sub Ch27Pt2_PositionalGrids_ReadAtTheJobsOffsets()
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
    End Sub

    <Fact>
    Public Sub Ch30_HeightExposureFactor_InterpolatesOnHeight()
        ' ASCE 7-16 Fig 30.4-1 adjustment factor: Exposure C at 30 ft is 1.40, Exposure B at 15 ft 0.82.
        Dim dt = GetDataSet(Xml("A716_Table30_6_2_Lambda")).Tables("Row")
        Assert.Equal(1.4, ValretroFunctions.Interpolate(dt, "h", "C", 30), 3)
        Assert.Equal(0.82, ValretroFunctions.Interpolate(dt, "h", "B", 10), 3)
        Assert.Equal(1.72, ValretroFunctions.Interpolate(dt, "h", "D", 37.5), 3)
    End Sub

End Class
