Option Strict Off

Imports Res = ZalsaDex.My.Resources.Resources

''' <summary>
''' The catalogue and code-list resources, one test per reader the library reads them with. The
''' classes that read them hold WPF-bound entries or name WPF windows, so none runs under Mono;
''' each test reads the tables the classes name the way their reader does.
''' </summary>
Public Class ResourceTests

    Private Shared Function Load(xml As String, tableName As String, Optional dropdownColumn As String = Nothing) As XMLReadMultipleFiles
        Dim data As New XMLReadMultipleFiles
        data.AddDatatables(xml, tableName, dropdownColumn, 0)
        Return data
    End Function

    ''' <summary>
    ''' ClsCodes, Module_Flanges, ClsBolt, ClsCable and ClsFloor load their tables into
    ''' XMLReadMultipleFiles in their shared constructors and look rows up through it; the classes
    ''' hold WPF-bound entries, so the reader is run on the same resources with the table names and
    ''' columns they pass.
    ''' </summary>
    <Fact>
    Public Sub XMLReadMultipleFiles_FindsTheRowsTheClassesLookUp()
        ' ClsCodes: the display name each group starts with maps to its code; an unknown code
        ' falls back to the setter's default (Code_Stress: "STS16").
        For Each c In {("Stress", Res.Stress, "AISC 360-16", "AISC36016"), ("Wind", Res.Wind, "NONE", "Code_Wind_None"),
                       ("Vortex", Res.Vortex, "NONE", "Code_Vortex_None"), ("Fatigue", Res.Fatigue, "NONE", "Code_Fatigue_None"),
                       ("Seismic", Res.Seismic, "NONE", "Code_Seismic_None")}
            Assert.Equal(c.Item4, Load(c.Item2, c.Item1, "Short_Description").GetField(c.Item1, "Short_Description", c.Item3, Nothing, "Codes"))
        Next
        Dim stress = Load(Res.Stress, "Stress", "Short_Description")
        Assert.Equal(stress.GetField("Stress", "Codes", "STS16", Nothing, "Short_Description"),
                     stress.GetField("Stress", "Codes", "NoSuchCode", "STS16", "Short_Description"))
        ' The standard ClsCodes.New selects fills the wind code from a row the wind table holds.
        Dim windCode = Load(Res.Standard, "Standard", "Short_Description").GetField("Standard", "StandardCode", "Code_Std_STS21", Nothing, "Wind_Loads")
        Assert.NotNull(Load(Res.Wind, "Wind").GetRow("Wind", "Codes", windCode))

        ' Module_Flanges: NPS 12 Class 150 has OD 19; the size dropdown holds the half-inch size.
        Dim flanges = Load(Res.ANSI_B16_5_150, "ANSI B16.5 150# Flange", "NominalPipeSize")
        Assert.Equal(19.0, Val(flanges.GetField("ANSI B16.5 150# Flange", "NominalPipeSize", 12.0, Nothing, "Do")))
        Assert.Contains(0.5, flanges.DropDown_List(Of Double)("ANSI B16.5 150# Flange"))

        ' ClsBolt.GetProperties picks the closest diameter among the rows of the pitch type.
        Dim coarse = Load(Res.Bolts, "Bolts").Filter_DataTable("Bolts", "PitchType", "COARSE").Rows.Cast(Of DataRow).ToList
        Assert.NotEmpty(coarse)
        Assert.All(coarse, Sub(r) Assert.Equal("COARSE", r("PitchType").ToString.ToUpper))
        Assert.Contains(coarse, Function(r) Val(r("Dia")) = 1 AndAlso Val(r("Pitch")) = 0.125)

        ' ClsCable keys each row of its table by these columns.
        Dim cables = Load(Res.Cables, "Cables").DataSet_Data.Tables("Cables")
        Assert.True(cables.Rows.Count > 0)
        For Each col In {"Type", "Classification", "Core", "Grade", "Galvanize_Spec", "Units", "Diameter"}
            Assert.True(cables.Columns.Contains(col), col)
        Next

        ' ClsFloor needs ID and Thk as the first two columns, then the three head weights.
        Dim heads = Load(Res.HeadWeight, "Floor").DataSet_Data.Tables("Floor")
        Assert.Equal({"ID", "Thk"}, {heads.Columns(0).ColumnName, heads.Columns(1).ColumnName})
        Assert.True(heads.Columns.Contains("Elliptical") AndAlso heads.Columns.Contains("FandD") AndAlso heads.Columns.Contains("Hemispherical"))
    End Sub

    ''' <summary>
    ''' Module_AISC_Shapes.LoadStructure and StrucShapeSimple index their catalogues with
    ''' Datatable_BuildIndex on the first column (their shape objects are WPF-bound).
    ''' </summary>
    <Fact>
    Public Sub Datatable_BuildIndex_KeysTheShapeCatalogues()
        Dim index = Function(xml As String)
                        Dim ds As New DataSet
                        ds.ReadXml(New StringReader(xml))
                        Return ValretroFunctions.Datatable_BuildIndex(ds.Tables(0), 0)
                    End Function
        ' Sizes QualaTia's lug configurations start with; AiscShapes looks them up upper-case.
        Assert.Equal(5.99, CDbl(index(Res.AISC_Ibeam)("W6X15")("D")), 2)
        Assert.True(index(Res.AISC_Channel).ContainsKey("C8X11.5"))
        ' StrucShapeSimple keys its rows Country_Shape_Size.
        Dim simple = index(Res.StrucShape_Simple)
        Assert.Equal("American", simple("American_IBEAM_W6X15")("Country").ToString)
        Assert.True(simple.ContainsKey("American_TUBE RECT_HSS6X4X1/4"))
    End Sub

End Class
