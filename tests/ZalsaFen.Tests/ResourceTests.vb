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
