Imports ZalsaDex.PublicUnits

''' <summary>
''' Wind standard for ASCE 7-22. As ASCE 7-16 (ultimate speeds, no importance factor, Ke), with the
''' edition's new exposure constants (Table 26.11-1: zg = 3280/2460/1935 ft for B/C/D), the
''' velocity pressure exposure coefficient Kz = 2.41·(z/zg)^(2/α) and a 3000-year wind map for Risk
''' Category IV.
''' </summary>
<Serializable> Public Class ClsWind_ASCE722 : Inherits ClsWind_ASCE716

    Public Sub New()
        MyBase.New()
        Title = "Standard: ASCE 7-22"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "ASCE 7-22 'Minimum Design Loads and Associated Criteria for Buildings and Other Structures'", "TitleUI") With {.Description = Title}
        ' The exposure list must hold the 7-22 constants before the Exposure setter selects in it.
        Exposures = New ExposureTypes("ASCE 7-22")
        Exposure = "C"
        EditionDefaults("ASCE 7-22")
    End Sub

    ''' <summary>
    ''' Kz = 2.41·(max(15, z + Base_Dist)/zg)^(2/α). Example: z = 33 ft, exposure C (α = 9.8, zg =
    ''' 2460) gives 2.41·(0.01341)^0.2041 ≈ 1.00.
    ''' </summary>
    Public Overrides Function Kz(Elev As Double) As Parameter
        Dim ConstantVal As Double = If(GlobalVars.UnitsGlobal = "METRIC", 4.6, 15)
        Return New Parameter(2.41 * ((Math.Max(15.0, Elev + GlobalVars.RefElevs.Base_Dist) / Zg()) ^ (2 / Alpha())), Html.Subscript("K", "z"), $"2.41•(Max({ConstantVal}, z)/{Zg()}){Html.Superscript($"2/{Alpha()}")} {Ref.Ch26.Kz.Brackets}", Unit.None.Places3)
    End Function

    Protected Overrides Function MeanRecurrence() As Double
        Return If(Category = "IV", 3000, MyBase.MeanRecurrence())
    End Function

End Class
