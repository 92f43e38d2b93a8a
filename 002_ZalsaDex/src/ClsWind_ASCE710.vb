Imports ZalsaDex.PublicUnits

''' <summary>
''' Wind standard for ASCE 7-10. The method is that of ASCE 7-05 (ClsWind_ASCE705), with what the
''' edition changes: the mapped speed V is a strength-level (ultimate) speed chosen by Risk
''' Category, so there is no importance factor on wind (qz = 0.00256·Kz·Kzt·Kd·V²), and the load
''' combinations use 1.0W for strength design and 0.6W for ASD.
''' </summary>
<Serializable> Public Class ClsWind_ASCE710 : Inherits ClsWind_ASCE705

    Public Sub New()
        MyBase.New()
        Title = "Standard: ASCE 7-10"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "ASCE 7-10 'Minimum Design Loads for Buildings and Other Structures'", "TitleUI") With {.Description = Title}
        VUI = New UIEntry(Me, "V", PublicConst.UITypes.DoubleU, Unit.Velocity.Mph_mPers, "V", "Basic (ultimate) wind speed, 3 second gust at 33 ft [10 m], from the wind map of the structure's Risk Category", "VUI") With {.Description = "Basic Wind Speed"}
        ShapeFactorFigureReference = "29.5-1"
        EditionDefaults("ASCE 7-10")
    End Sub

    ''' <summary>
    ''' Identity of the edition. Ultimate speeds are about √1.6 times the ASD speeds of ASCE 7-05,
    ''' so the lower limit of V is raised to match.
    ''' </summary>
    Protected Sub EditionDefaults(EditionName As String)
        Header = $"{EditionName} Wind"
        Code_Wind = $"Code_Wind_{EditionName.Replace(" ", "").Replace("-", "")}"
        FileIOPrefix = EditionName.Replace(" ", "").Replace("-", "")
        Vmin = 90
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, VUI, ExposureUI, CategoryUI, Kd, Kzt, Disable_STS_Wind, Always_Use_Flex_Gf}
        End Get
    End Property

    ''' <summary>
    ''' The Risk Category selects the wind map, so the speed already carries the importance: I = 1.0.
    ''' </summary>
    Public Overrides Function ImportanceFactor() As Parameter
        Return New Parameter("I", $"Importance Factor (in the Risk Category {Category} wind speed)", 1.0, Unit.None.Places2, "ENGLISH")
    End Function

    ''' <summary>
    ''' qz = 0.00256·Kz·Kzt·Kd·Ke·V² (psf, V in mph). Ke is 1.0 in editions without the ground
    ''' elevation factor. Example: V = 115, Kz = Kzt = Kd = 1 gives 0.00256·13,225 = 33.9 psf.
    ''' </summary>
    Public Overrides Function Qz(Elev As Double) As Parameter
        Dim KeVal = Ke()
        Dim KeText = If(KeVal Is Nothing, "", $"•{KeVal}")
        Return New Parameter(Html.Subscript("q", "z"), $"{QzConstant()}•{Kz(H())}•{Kzt}•{Kd}{KeText}•{Vparam()}{Html.Superscript("", "2")} {Ref.Ch26.Qz.Brackets}", 0.00256 * Kz(Elev) * Kzt.Places3 * Kd.Places3 * If(KeVal Is Nothing, 1.0, KeVal.Value) * Vparam().Value ^ 2, Unit.WindPress.Psf_KPa, "ENGLISH")
    End Function

    ''' <summary>
    ''' Mean recurrence interval (years) of the Risk Category wind map.
    ''' </summary>
    Protected Overridable Function MeanRecurrence() As Double
        Select Case Category
            Case "I" : Return 300
            Case "II" : Return 700
            Case Else : Return 1700
        End Select
    End Function

    Public Overrides ReadOnly Property Basis As ClsWindConversion
        Get
            Return New ClsWindConversion(Edition(), V, 3.0, MeanRecurrence(), False)
        End Get
    End Property

    ''' <summary>
    ''' Wind is a strength-level load: 1.0W in the strength combinations (Sec 2.3.2) and 0.6W in the
    ''' ASD combinations (Sec 2.4.1). Serviceability (deflection) uses D+0.6W.
    ''' </summary>
    Public Overrides Sub StdWindCombinations(ByRef Combos As ClsLoadCombo_Collection, Stress_ASD As Boolean, SF As Single, IsGuyed As Boolean)
        Dim LoadFacs As ClsLoadFac_Collection
        If Stress_ASD Then
            Combos.Description.Add($"  Based upon {Edition()} For ASD Loads (Section 2.4)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddWind(0.6)
            Combos.AddGuyorSelf("D+0.6*W", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddLive(0.75)
            LoadFacs.AddWind(0.75 * 0.6)
            Combos.AddGuyorSelf("D+0.75*L+0.75*(0.6*W)", True, True, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.6)
            LoadFacs.AddWind(0.6)
            Combos.AddGuyorSelf("0.6*D+0.6*W", True, False, SF, LoadFacs, IsGuyed)
        Else
            Combos.Description.Add($"  Based upon {Edition()} for Strength Loads (Section 2.3)")
            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.2)
            LoadFacs.AddWind(0.5)
            Combos.AddGuyorSelf("1.2*D+0.5*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.2)
            LoadFacs.AddLive(1.0)
            LoadFacs.AddWind(1.0)
            Combos.AddGuyorSelf("1.2*D+1.0*L+1.0*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(0.9)
            LoadFacs.AddWind(1.0)
            Combos.AddGuyorSelf("0.9*D+1.0*W", True, False, SF, LoadFacs, IsGuyed)

            LoadFacs = New ClsLoadFac_Collection
            LoadFacs.AddDead(1.0)
            LoadFacs.AddWind(0.6)
            Combos.AddGuyorSelf("D+0.6*W", False, True, SF, LoadFacs, IsGuyed)
        End If
    End Sub

End Class
