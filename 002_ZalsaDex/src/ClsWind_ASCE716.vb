Imports ZalsaDex.PublicUnits

''' <summary>
''' Wind standard for ASCE 7-16. As ASCE 7-10 (ultimate speeds by Risk Category, no importance
''' factor, 1.0W / 0.6W combinations), plus the ground elevation factor Ke of Table 26.9-1 in the
''' velocity pressure: qz = 0.00256·Kz·Kzt·Kd·Ke·V².
''' </summary>
<Serializable> Public Class ClsWind_ASCE716 : Inherits ClsWind_ASCE710
    Implements IStackWindASCE

    Public Sub New()
        MyBase.New()
        Title = "Standard: ASCE 7-16"
        TitleUI = New UIEntry(Me, "Title", PublicConst.UITypes.Title, Unit.String, Title, "ASCE 7-16 'Minimum Design Loads and Associated Criteria for Buildings and Other Structures'", "TitleUI") With {.Description = Title}
        ShapeFactorFigureReference = "29.4-1"
        EditionDefaults("ASCE 7-16")
    End Sub

    ''' <summary>
    ''' Ground elevation above sea level. Zero gives Ke = 1.0, which the standard permits at any
    ''' elevation.
    ''' </summary>
    Public Property Zalt As Units.Length = New Units.Length(Me, Html.Subscript("z", "g"), "Ground Elevation above Sea Level", "Ground elevation of the site above sea level, used for the ground elevation factor Ke = e^(-0.0000362•zg).  Taking Ke = 1.0 (enter 0) is permitted and conservative.", PublicConst.Sign.UnSigned, "Zalt") With {.SetDefaultFeetMeters = True}

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return {TitleUI, VUI, ExposureUI, CategoryUI, Kd, Kzt, Zalt, Disable_STS_Wind, Always_Use_Flex_Gf}
        End Get
    End Property

    Protected Overrides Function Ke() As Parameter
        Return ASCE7Functions.Ke(Zalt)
    End Function

    Public Overrides Sub FileIO(prefix As String)
        MyBase.FileIO(prefix)
        Zalt.Feet.LineIO(prefix & FileIOPrefix & ".ZALT", 0.0)
    End Sub

    ''' <summary>
    ''' The copy keeps the ground elevation as well.
    ''' </summary>
    Public Shadows Function Clone() As ClsWind_ASCE705 Implements IStackWindASCE.Clone
        Dim NewW As ClsWind_ASCE716 = MyBase.Clone()
        NewW.Zalt = Zalt
        Return NewW
    End Function

End Class
