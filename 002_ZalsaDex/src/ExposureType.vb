Imports System.Windows.Media

''' <summary>
''' Holds the terrain constants for one exposure category. Subclasses fill the fields in their
''' constructors, and each property builds a new Parameter on every read.
''' </summary>
<Serializable>
Public Class ExposureType
    Implements IGridImageSelectionItem

    Public Property Name As String
    Public Property ToolTip As String
    Public Property GridSelectItem As GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem

    Protected _Alpha As Double 'α 3 sec gust speed exponent
    Protected _Zg As Double 'Zg top of boundary layer
    Protected _Atri As Double  'alpha with triangle above 
    Protected _Btri As Double  '3 sec gust speed factor from exposure category 26.9-4
    Protected _Amean As Double  'Exposure coeff equation 26.11-10
    Protected _Bmean As Double
    Protected _C As Double
    Protected _Zmin As Double
    Protected _Eps As Double
    Protected _L As Double

    Public ReadOnly Property Alpha As Parameter
        Get
            Return New Parameter(_Alpha,
                                 "α",
                                 "3-s Gust-speed exponent",
                                 PublicUnits.Unit.None.Places3
                                 )
        End Get
    End Property

    Public ReadOnly Property Zg As Parameter
        Get
            Return New Parameter(_Zg,
                                 $"Z{Html.Subscript("g")}",
                                 "Nominal Ht of Boundary Layer",
                                 PublicUnits.Unit.Length.Ft_m_3places
                                 )
        End Get
    End Property

    Public ReadOnly Property Atri As Parameter
        Get
            ' _Atri is kept at 1/_Alpha in every category below, so change both together.
            Return New Parameter(_Atri,
                                 "â",
                                 $"Reciprocal of {Alpha}",
                                 PublicUnits.Unit.None.Places3)
        End Get
    End Property

    Public ReadOnly Property Btri As Parameter
        Get
            Return New Parameter(_Btri,
                                 "b",
                                 "3 sec gust speed factor",
                                 PublicUnits.Unit.None.Places3
                                 )
        End Get
    End Property

    Public ReadOnly Property Amean As Parameter
        Get
            Return New Parameter(_Amean,
                                 $"α{Html.Subscript("m")}",
                                 "Mean hourly Wind-Speed Exponent",
                                 PublicUnits.Unit.None.Places3
                                 )
        End Get
    End Property

    Public ReadOnly Property Bmean As Parameter
        Get
            Return New Parameter(_Bmean,
                                 Html.Subscript("b", "m"),
                                 "Mean hourly Windspeed Exponent",
                                 PublicUnits.Unit.None.Places3
                                 )
        End Get
    End Property

    Public ReadOnly Property C As Parameter
        Get
            Return New Parameter(_C,
                                "c",
                                "Turbulence Intensity Factor",
                                PublicUnits.Unit.None.Places3
                                )
        End Get
    End Property

    Public ReadOnly Property Zmin As Parameter
        Get
            Return New Parameter(_Zmin,
                                $"Z{Html.Subscript("min")}",
                                "Exposure Constant",
                                PublicUnits.Unit.Length.Ft_m_3places
                                )
        End Get
    End Property

    Public ReadOnly Property Eps As Parameter
        Get
            Return New Parameter(_Eps,
                                 "ε",
                                 "Integral Length Scale Exponent",
                                 PublicUnits.Unit.None.Places4
                                 )
        End Get
    End Property

    Public ReadOnly Property Llwr As Parameter
        Get
            Return New Parameter(_L,
                                 "ℓ",
                                 "Integral Length Scale Factor",
                                 PublicUnits.Unit.Length.Ft_m_3places
                                 )
        End Get
    End Property
End Class

<Serializable>
Public Class ExposureTypeB
    Inherits ExposureType
    ''' <summary>
    ''' This constructor leaves every constant at zero and leaves Name, ToolTip and GridSelectItem
    ''' unset, so Alpha through Llwr return zeros.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(StandardType As String)
        Name = "B"
        ToolTip = $"Surface Roughness - Urban And suburban areas, wooded areas, Or other terrain with numerous closely spaced obstructions have the size of a single family dwelling Or larger.{Environment.NewLine}Mean roof height ≤ 30 ft [9.1 m]: Surface Roughness B prevails upwind ≥ 1500 ft [457 m] {Environment.NewLine} {Environment.NewLine} Mean roof height >  30 ft [9.1 m]: Surface Roughness B prevails upwind ≥ 2600 ft [792 m] or 20x the height of the building, whichever is greater."

        ' This is built after ToolTip is assigned, so the grid item gets the finished text; a
        ' later change to ToolTip does not reach it. The image must exist as a resource at this
        ' path.
        GridSelectItem = New GridSelectImageSettings With {.Text = "B (Urban)", .ToolTip = ToolTip, .ImageSource = "pack://application:,,,/ZalsaDex;component/Code/Wind/Exposures/ExpB.png"}

        ' Matching is on exact text. Only "ASCE 7-22" and "FBC 2023" get the newer constants; any
        ' other value, including Nothing, gets the older set.
        Select Case StandardType
            Case "ASCE 7-22", "FBC 2023"
                ' For B, only _Alpha, _Zg, _Atri, _Amean and _Bmean differ between the two sets.
                ' _Btri, _C, _Zmin, _Eps and _L are the same in both.
                _Alpha = 7.5 'α
                _Zg = 3280 'Zg
                _Atri = 0.13333333333333333  'alpha with triangle above 
                _Btri = 0.84  '3 sec gust speed factor from exposure category 26.9-4
                _Amean = 0.2222222222222222  'Exposure coeff equation 26.11-10 
                _Bmean = 0.47 'Exposure coeff equation 26.11-10
                _C = 0.3 'Turbulence Intensity Factor
                _Zmin = 30 'Exposure Constant 
                _Eps = 1 / 3 'Integral Length Scale Exponent 
                _L = 320 'Integral Length Scale Factor
            Case Else
                _Alpha = 7 'α
                _Zg = 1200 'Zg
                _Atri = 1.0 / 7.0 'alpha with triangle above 
                _Btri = 0.84  '3 sec gust speed factor from exposure category 26.9-4
                _Amean = 0.25 'Exposure coeff equation 26.11-10 
                _Bmean = 0.45 'Exposure coeff equation 26.11-10
                _C = 0.3 'Turbulence Intensity Factor
                _Zmin = 30 'Exposure Constant 
                _Eps = 1 / 3 'Integral Length Scale Exponent
                _L = 320 'Integral Length Scale Factor
        End Select
    End Sub
End Class

<Serializable>
Public Class ExposureTypeC
    Inherits ExposureType

    ''' <summary>
    ''' This leaves every constant at zero and Name and ToolTip unset.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(StandardType As String)
        Name = "C"
        ToolTip = MultiLine({"Surface Roughness - Open terrain with scattered obstructions having heights generally < 30 ft [9.1 m].  The category includes flat open country and grasslands. Apply for all cases where Exposure B or D does not apply."})
        GridSelectItem = New GridSelectImageSettings With {.Text = "C (Open Country)", .ToolTip = ToolTip, .ImageSource = "pack://application:,,,/ZalsaDex;component/Code/Wind/Exposures/ExpC.png"}

        ' Uses the same exact-text match as Exposure B.
        Select Case StandardType
            Case "ASCE 7-22", "FBC 2023"
                ' For C, only _Alpha, _Zg, _Atri, _Amean and _Bmean change between the sets.
                _Alpha = 9.8
                _Zg = 2460
                _Atri = 1.0 / 9.8
                _Btri = 1.0
                _Amean = 0.15625
                _Bmean = 0.66
                _C = 0.2
                _Zmin = 15
                _Eps = 0.2
                _L = 500
            Case Else
                _Alpha = 9.5 ''α
                _Zg = 900 'Zg
                _Atri = 1 / 9.5 'alpha with triangle above 
                _Btri = 1 '3 sec gust speed factor from exposure category 26.9-4
                _Amean = 0.15384615384615385 'Exposure coeff equation 26.11-10 
                _Bmean = 0.65 'Exposure coeff equation 26.11-10
                _C = 0.2 'Turbulence Intensity Factor
                _Zmin = 15 'Exposure Constant 
                _Eps = 1 / 5 'Integral Length Scale Exponent 
                _L = 500 'Integral Length Scale Factor '(ft) (m) 
        End Select
    End Sub
End Class

<Serializable>
Public Class ExposureTypeD
    Inherits ExposureType

    ''' <summary>
    ''' This leaves every constant at zero and Name and ToolTip unset.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal StandardType As String)
        Name = "D"
        ToolTip = MultiLine({$"Surface Roughness - Flat, unobstructed areas and water surfaces.  This category includes smooth mud flats, salt flats and unbroken ice.{Environment.NewLine} {Environment.NewLine}Surface Roughness D prevails in upwind direction for 5,000 ft [1524 m] or 20x Building height, whichever is greater. {Environment.NewLine}{Environment.NewLine}Also applies where the ground surface roughness immediately upwind of the site is B or C, and the site is within a distance of 600 ft [183 m] or 20x building height, whichever is greater, from an Exposure D condition as defined in the previous statement (i.e. > 5000 ft or 20x Building Height)."})
        GridSelectItem = New GridSelectImageSettings With {.Text = "D (Open Water)", .ToolTip = ToolTip, .ImageSource = "pack://application:,,,/ZalsaDex;component/Code/Wind/Exposures/ExpD.png"}

        ' Uses the same exact-text match as Exposure B.
        Select Case StandardType
            Case "ASCE 7-22", "FBC 2023"
                ' For D, _Alpha stays 11.5 in both sets, while _Zg, _Btri, _Amean and _Bmean
                ' change.
                _Alpha = 11.5 '' α
                _Zg = 1935 'Zg
                _Atri = 1 / 11.5 'alpha with triangle above 
                _Btri = 1.09 '3 sec gust speed factor from exposure category 26.9-4
                _Amean = 0.125 'Exposure coeff equation 26.11-10 
                _Bmean = 0.78 'Exposure coeff equation 26.11-10
                _C = 0.15 'Turbulence Intensity Factor
                _Zmin = 7 'Exposure Constant 
                _Eps = 0.125 'Integral Length Scale Exponent 
                _L = 650 'Integral Length Scale Factor ''(ft)(m)
            Case Else
                _Alpha = 11.5 '' α
                _Zg = 700 'Zg
                _Atri = 1 / 11.5 'alpha with triangle above 
                _Btri = 1.07 '3 sec gust speed factor from exposure category 26.9-4
                _Amean = 1 / 9 'Exposure coeff equation 26.11-10 
                _Bmean = 0.8 'Exposure coeff equation 26.11-10
                _C = 0.15 'Turbulence Intensity Factor
                _Zmin = 7 'Exposure Constant 
                _Eps = 0.125 'Integral Length Scale Exponent
                _L = 650 'Integral Length Scale Factor ''(ft)(m)
        End Select
    End Sub
End Class
