' Holds the ASCE 7 wind-load calculations shared by the concrete standards that inherit this base
' class: the current wind speed, exposure, risk category and structure selection, the Chapter 26
' factors (Kd, Ke, Kz, Kzt, G, GCpi), velocity pressures and the routines that assemble report
' output. Most calculations read shared state through the global ASCE object (Settings, Standard,
' Building) and through Structures.CurrentItem, so they return whatever the current selection
' implies at the moment of the call. Output generation runs each generator once for wind, then
' asks AreTornadoLoadsRequired and, if it answers True, sets UseTornadoLoads and runs the same
' generators again. While UseTornadoLoads is True, the qz, Kd and GCpi routines hand off to
' tornado hooks (QzT, KdT, GCpiTd, GCpiTu) that this class leaves returning Nothing. G and
' ExposureConstantOutput switch Exposure to "C" for tornado runs and put the saved value back
' before returning.
Imports ZalsaDex
Imports ZalsaDex.AnalysisMethods
Imports ZalsaDex.CollectionExtensions
Imports ZalsaDex.Extensions
Imports ZalsaDex.General
Imports ZalsaDex.GlobalVars
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Ref
Imports ZalsaDex.Units
Imports ZalsaDex.WPFNotificationsBase
Imports System.Math
Imports System.Windows
Imports System.Windows.Media

#Region "Base Class"
''' <summary>
''' Abstract base for one ASCE 7 edition. A derived class must supply Generate_Output_CC,
''' Generate_Output_CC_Other and CalcTransverseFrame, and overrides the Overridable hooks (Calc_I,
''' Kztor, KdT, GCpiTd, GCpiTu, AreTornadoLoadsRequired and others) whose base versions return 0,
''' Nothing or an empty collection. All selection state that the formulas read lives on this
''' instance or in the global ASCE settings.
''' </summary>
<Serializable()>
Public MustInherit Class ASCE7StandardsBase
    Inherits WPFNotificationsBase
    Implements IWindStandard 'see Other/ASCE 7-02 Interface.vb
    Implements ZalsaDex.IGridImageSelectionItem
    'This CSM contains methods/properties that are common between ASCE 7-05/10 and 7-93/95/98.
    Public Sub New()
        ' The "None" method is added first so every standard can report no MWFRS analysis.
        ' Generate_Output_MWFRS_Ch29 returns Nothing when this entry is the one selected.
        MethodsMWFRS.Add(New ClsMethod With {.Name = "None", .ToolTip = "No analysis of the Main Wind Force Resisting System (MWFRS) will be performed", .MethodCriteriaCol = New ClsMethodCriteriaCollection})
        ' Exposures is created in the constructor rather than through the property setters,
        ' because the Exposure getter and every exposure-dependent function dereference
        ' Exposures.CurrentItem and would fail before it exists.
        AllBuildingTypes = {"Enclosed", "Open", "Partially Enclosed", "L Shaped"}
        'No point in using validation before property initialization.  So, don't use _V=___.
        Exposures = New ExposureTypes("ASCE 7-05") 'uses ASCE7-05 since it contains all of the exposures necessary.
    End Sub

    'abstract methods:
    Public MustOverride Function Generate_Output_CC_Other() As ClsOutput_Collection 'Used for any calculated C&C loads, other than analytical components and claddings
    Public MustOverride Function Generate_Output_CC() As ClsOutput_Collection
    Public MustOverride Function CalcTransverseFrame(Wind_Direction As String) As ClsOutput_Collection Implements IWindStandard.CalcTransverseFrame

    Protected Property TTip As String


#Region " Basic Wind Parameters"

    ''' <summary>
    ''' Backing field for V. It starts at 80 until the user or FileIO sets it, and FileIO's default
    ''' when the key is missing is 150.
    ''' </summary>
    Private _V As Double = 80
    Public Property V As Double Implements IWindStandard.V
        Get
            Return _V
        End Get
        Set(ByVal Value As Double)

            ' Under the "Demo" license level any value of 80 or more is stored as 80, unless the
            ' testing flag turns run-time restrictions off. For example, setting 115 stores 80.
            If Not Testing.DisableRunTimeMessagesForTesting AndAlso SecurityLibrary.LicenseLevel = "Demo" AndAlso Value >= 80 Then
                Value = 80
            End If

            _V = Value
            ' Each accepted speed change refreshes the standards through the global ASCE object,
            ' except while DisableValidation is set. The null-conditional skips the refresh before
            ' ASCE exists.
            If Not DisableValidation Then MainMenuGlobal.ASCE?.Standards.UpdateStandards()
        End Set
    End Property
    Private Function Vparam() As Parameter
        Return New Parameter("V", "Design Wind Speed", V, Unit.Velocity.Mph_mPers)
    End Function


    ''' <summary>
    ''' Collection of exposure rows whose CurrentItem supplies Alpha, Zg and the other exposure
    ''' constants below. The Exposure string property only reads and selects within it.
    ''' </summary>
    Public Property Exposures As ExposureTypes Implements IWindStandard.Exposures 'initial value set in new
    Public Property Exposure As String Implements IWindStandard.Exposure
        Get
            ' This getter has a side effect: under a "Demo" license it reselects "B" before it
            ' returns, so the value read is always "B" in that mode.
            If SecurityLibrary.LicenseLevel = "Demo" Then Exposures.UpdateSelectedItem("B")
            Return Exposures.CurrentItem.Name
        End Get
        Set(ByVal Value As String)
            ' The setter only acts when the value differs from the current selection, so assigning
            ' the same letter does not trigger UpdateStandards.
            If Exposures.CurrentItem.Name <> Value Then
                ' A name that is not in Exposures falls back to "C". Demo mode then overrides any
                ' value with "B" before the selection is made.
                If Not Value.In(Exposures.Select(Function(x) x.Name)) Then Value = "C"
                If SecurityLibrary.LicenseLevel = "Demo" Then Value = "B"
                Exposures.UpdateSelectedItem(Value)
                MainMenuGlobal.ASCE?.Standards.UpdateStandards()
            End If
        End Set
    End Property


    Public Property AllBuildingTypes As IEnumerable(Of String) Implements IWindStandard.AllBuildingTypes 'initial value set in new

    ''' <summary>
    ''' Risk categories, for which Category is the string view of the current selection.
    ''' </summary>
    Public Property Categories As New RiskTypes Implements IWindStandard.Categories

#Disable Warning IDE1006 ' Naming Styles: this is used in another dll that has many errors to fix before it can be converted.
    Public Property Category As String Implements IWindStandard.Category
#Enable Warning IDE1006 ' Naming Styles
        Get
            ' As with Exposure, the getter reselects "IV" under a Demo license before reading.
            If SecurityLibrary.LicenseLevel = "Demo" Then Categories.UpdateSelectedItem("IV")
            Return Categories.CurrentItem.Name
        End Get
        Set(ByVal Value As String)
            If SecurityLibrary.LicenseLevel = "Demo" Then Value = "IV"
            ' Unlike Exposure, the setter does not check whether the value changed, so it
            ' reselects and, unless DisableValidation is set, refreshes the standards on every
            ' assignment.
            Categories.UpdateSelectedItem(Value)
            If Not DisableValidation Then MainMenuGlobal.ASCE?.Standards.UpdateStandards()
        End Set
    End Property

#End Region

#Region "Exposure Dependent Values"

    ''' <summary>
    ''' Each exposure-dependent function below returns the constant from Exposures.CurrentItem at
    ''' call time. While G or ExposureConstantOutput has temporarily set Exposure to "C" for tornado
    ''' loads, they return the Exposure C constants. They are Overridable so an edition can supply
    ''' its own table.
    ''' </summary>
    Public Overridable Function Alpha() As Parameter Implements IWindStandard.Alpha
        Return Exposures.CurrentItem.Alpha
    End Function
    Public Overridable Function Zg() As Parameter Implements IWindStandard.Zg
        Return Exposures.CurrentItem.Zg
    End Function
    Public Overridable Function Atri() As Parameter Implements IWindStandard.Atri
        Return Exposures.CurrentItem.Atri
    End Function
    Public Overridable Function Btri() As Parameter Implements IWindStandard.Btri
        Return Exposures.CurrentItem.Btri
    End Function
    Public Overridable Function Amean() As Parameter Implements IWindStandard.Amean
        Return Exposures.CurrentItem.Amean
    End Function
    Public Overridable Function Bmean() As Parameter Implements IWindStandard.Bmean
        Return Exposures.CurrentItem.Bmean
    End Function
    Public Overridable Function C() As Parameter Implements IWindStandard.C
        Return Exposures.CurrentItem.C
    End Function
    Public Overridable Function Zmin() As Parameter Implements IWindStandard.Zmin
        Return Exposures.CurrentItem.Zmin
    End Function
    Public Overridable Function Eps() As Parameter Implements IWindStandard.Eps
        Return Exposures.CurrentItem.Eps
    End Function
    Public Overridable Function L() As Parameter Implements IWindStandard.L  'this is Cap L for the transverse roughness length "l" (lc)
        Return Exposures.CurrentItem.Llwr
    End Function

#End Region

#Region " Ch 26 Parameters and Other Shared Functions"

#Region "26.6 Kd Wind Directionality Factor"

    ''' <summary>
    ''' Directionality factor Kd. A manual override in the settings wins. Otherwise the value comes
    ''' from the current structure name, with 1.0 for any name not listed. IsCC and Zone are only
    ''' forwarded to KdT for tornado loads.
    ''' </summary>
    Public Function Kd(Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter Implements IWindStandard.Kd
        Dim KdVal As Double
        If ASCE.Settings.Kdover Then
            KdVal = ASCE.Settings.Kdman
        Else
            Select Case [Structure].Name
                Case "Building"
                    ' Buildings get 0.85 except domed roofs, which get 1.0. The "Arched" test
                    ' yields the same 0.85 as the default.
                    KdVal = If(Building.RoofType = "Arched", 0.85, If(Building.RoofType = "Domed", 1, 0.85))
                Case "Chimney"
                    ' For a chimney, each shape in the collection adds one candidate Kd. Round
                    ' shapes and octagons get 0.95 only when the standard name is "ASCE 7-05" or
                    ' "ASCE 7-10", and 1.0 otherwise.
                    Dim chimney = DirectCast(Structures.CurrentItem, ClsChimney_Collection)
                    Dim kDValues As New List(Of Double)
                    For Each shape In chimney.Shapes
                        Select Case shape
                            Case "Round Moderately Smooth", "Round Rough", "Round Very Rough", "Octagonal"
                                kDValues.Add(If(ASCE.StandardName = "ASCE 7-05" Or ASCE.StandardName = "ASCE 7-10", 0.95, 1.0))
                            Case "Hexagonal"
                                kDValues.Add(0.95)
                            Case "Square Wind on Diagonal", "Square Wind Normal to Face"
                                kDValues.Add(0.9)
                            Case Else
                                kDValues.Add(1.0)
                        End Select
                        ' The maximum is retaken after every shape, so the result is the largest
                        ' Kd of all shapes. For example, square (0.9) plus hexagonal (0.95) gives
                        ' 0.95. With no shapes the loop never runs and KdVal keeps its default of
                        ' 0.
                        KdVal = kDValues.Max
                    Next
                Case "Open Sign", "Single Plane Open Frame", "Solid Sign", "Freestanding Wall", "Trussed Tower", "Canopy", "Rooftop Equipment", "Solar Panels on Roof", "Rigid Tile"
                    KdVal = 0.85
                Case Else 'all others
                    KdVal = 1.0
            End Select
        End If

        Dim ReturnParam As Parameter

        ' Under tornado loads the computed or manual Kd goes through KdT. Because the base KdT
        ' returns Nothing, a derived standard must override it for Kd to return a value in that
        ' mode.
        If UseTornadoLoads Then
            ReturnParam = KdT(KdVal, IsCC, Zone)
        Else
            If ASCE.Settings.Kdover Then
                ReturnParam = New Parameter(KdVal, Html.Subscript("K", "d"), "Directionality (Manual)", Unit.None.Places2)
            Else
                ReturnParam = New Parameter(KdVal, Html.Subscript("K", "d"), $"Directionality Factor {Ref.Ch26.Kd.Subscript}", Unit.None.Places2)
            End If
        End If

        Return ReturnParam 'This has been validated against all the ASCE7 examples.

    End Function

    ''' <summary>
    ''' Ground elevation factor Ke. The altitude from the settings is wrapped as a Length in feet,
    ''' and ASCE7Functions.Ke computes the factor from it.
    ''' </summary>
    Protected Overridable Function Ke() As Parameter
        Dim Zalt As New Length(Me, Html.Subscript("Z", "alt"), "Altitude Above Sea Level") With {.SetDefaultValue = Length.From.Feet(ASCE.Settings.AltAboveSea), .SetDefaultFeetMeters = True}
        Return ASCE7Functions.Ke(Zalt)
    End Function
    ''' <summary>
    ''' The interface member routes through the Overridable Ke, so an override in a derived standard
    ''' also reaches callers that use IWindStandard.
    ''' </summary>
    Private Function KeIWindStd() As Parameter Implements IWindStandard.Ke
        Return Ke()
    End Function

#End Region

#Region "26.8 Kz and Kt"


    Protected Property Ch29UseKH As Boolean
    ''' <summary>
    ''' Read by MWFRSOutputOther, which passes it to InputEchoCh26 as the IsCh28 flag. That flag in
    ''' turn becomes the specialExposureBCriteria argument of Kz.
    ''' </summary>
    Protected Property Ch29specialExposureBCriteria As Boolean
    ''' <summary>
    ''' Velocity pressure exposure coefficient: 2.01•(z/Zg)^(2/Alpha), using the current exposure's
    ''' Zg and Alpha. useKh measures to the top of the structure. A positive Z_AboveBldgBottom
    ''' measures from the bottom of the building or base instead. The function returns early with
    ''' 0.7 under the special Exposure B rule.
    ''' </summary>
    Public Overridable Function Kz(Optional useKh As Boolean = False, Optional specialExposureBCriteria As Boolean = False, Optional Z_AboveBldgBottom As Double = 0, Optional OverrideRefKzTable As String = "") As Parameter Implements IWindStandard.Kz
        'note there are used locally in the Kz function but are used else where i.e. Exposure().

        Dim KzSymbol = If(useKh, Html.Subscript("h", "grade"), Html.Subscript("z", "grade"))
        Dim KzSubSymbol = Html.Subscript("K", Left(KzSymbol, 1))
        Dim h As Double
        Dim ElevTypeStr As String
        Dim hEntry As Parameter

        Select Case [Structure].Name
            Case "Building"
                ' For a building, useKh takes the top height above grade. Otherwise a positive
                ' Z_AboveBldgBottom is offset by the building bottom height, and zero falls back
                ' to the full height above grade.
                h = If(useKh, Building.HtAboveGrade.Feet, If(Z_AboveBldgBottom > 0, Z_AboveBldgBottom + Building.HtBldgBottom, HtAboveGrade.Feet))  'assumes use to top of building (Ch 27 app.)
            Case Else
                ' For other structures a positive Z is offset by RefElevs.Base_Dist. With no Z the
                ' structure's own height above grade is used.
                h = If(Z_AboveBldgBottom > 0, Z_AboveBldgBottom + RefElevs.Base_Dist, [Structure].HtAboveGrade.Feet) 'assumes use to top of building (Ch 27 app.)
        End Select

        ElevTypeStr = If(useKh, "Top of Structure", "Elevation 'z' on Structure")
        hEntry = New Parameter(KzSymbol, $"Elevation from Grade to {ElevTypeStr}", h, Unit.Length.Ft_m_3places)
        Dim Kzout As New ClsOutput_Collection
        Kzout.Add(hEntry)
        Dim CodeSpeicificChTable = If(IsBlank(OverrideRefKzTable), CStr(Ref.Kz10.Ch27), OverrideRefKzTable)

        ' The special Exposure B rule applies only when the caller asks for it, the current
        ' exposure is "B" and h is below 30. It returns a flat 0.7 with no OutputPre, so the
        ' height entry is not echoed in that case.
        If specialExposureBCriteria AndAlso Exposure = "B" AndAlso h < 30 Then
            Return New Parameter(0.7, KzSubSymbol, $"Exp B & z<30 ft [9.1 m]{Html.Subscript(CodeSpeicificChTable)}", Unit.None.Places3)
        Else
            Dim PowerVal = $"2/{Alpha()}"

            ' Heights below 15 are evaluated at 15 in the formula. The unit text u only changes
            ' the displayed equation (4.6 in metric). For example, h = 8 gives the same Kz as h =
            ' 15.
            If h < 15 Then
                Dim u = If(UnitsGlobal = "METRIC", 4.6, 15)
                Return New Parameter(2.01 * (15 / Zg().Value) ^ (2 / Alpha().Value), KzSubSymbol, $"2.01•({u}/{Zg()}){Html.Superscript(PowerVal)} {Html.Subscript(CodeSpeicificChTable)}", Unit.None.Places3) With {.OutputPre = Kzout}
            Else
                ' Worked example with illustrative constants Zg = 900 and Alpha = 9.5: h = 30
                ' gives 2.01•(30/900)^(2/9.5) = 2.01•0.489 ≈ 0.98. The height entry travels along
                ' as OutputPre.
                Return New Parameter(2.01 * (h / Zg().Value) ^ (2 / Alpha().Value), KzSubSymbol, $"2.01•({KzSymbol}/{Zg()}){Html.Superscript(PowerVal)} {Html.Subscript(CodeSpeicificChTable)}", Unit.None.Places3) With {.OutputPre = Kzout}
            End If
        End If

    End Function

    ''' <summary>
    ''' Every topographic helper below reads the shared ClsTopographic in the global settings, so
    ''' their results change as soon as the user edits the hill inputs.
    ''' </summary>
    Private ReadOnly Property Topographic As ClsTopographic
        Get
            Return ASCE.Settings.Topographic
        End Get
    End Property

    ''' <summary>
    ''' K1 multiplier lookup by hill type and exposure letter. Exposures other than B, C and D, and
    ''' an unlisted hill type, give 0. That 0 makes K1, and so the topographic term, vanish.
    ''' </summary>
    Private Function K1Value() As Double Implements IWindStandard.K1Value
        Try
            If Topographic.HillType = "2-D RIDGE" Then
                If Exposure = "B" Then
                    Return 1.3
                ElseIf Exposure = "C" Then
                    Return 1.45
                ElseIf Exposure = "D" Then
                    Return 1.55
                Else
                    Return 0
                End If
            ElseIf Topographic.HillType = "3-D Axisymetrical Hill" Then
                If Exposure = "B" Then
                    Return 0.95
                ElseIf Exposure = "C" Then
                    Return 1.05
                ElseIf Exposure = "D" Then
                    Return 1.15
                Else
                    Return 0
                End If
            ElseIf Topographic.HillType = "2-D ESCARPMENT" Then
                If Exposure = "B" Then
                    Return 0.75
                ElseIf Exposure = "C" Then
                    Return 0.85
                ElseIf Exposure = "D" Then
                    Return 0.95
                Else
                    Return 0
                End If
            Else 'No Obstruction
                Return 0
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' empirical height factor as "u" according to Figure 26.2 "u = 1.5 for ridges or axisymmetrical hills* where the speed-up effect is to be considered for two dimensional ridges; u = 4 for escarpments*.
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks>per figure 26.8-1</remarks>
    Private Function U() As Double Implements IWindStandard.U
        ' Height attenuation factor u used by K2: 1.5 for ridges and hills and for escarpments
        ' when the structure is upwind, 4 for escarpments downwind, and 0 when there is no
        ' feature.
        Select Case Topographic.HillType
            Case "2-D RIDGE", "3-D Axisymetrical Hill"
                Return 1.5
            Case "2-D ESCARPMENT"
                Return If(Topographic.StrucLoc = "Upwind", 1.5, 4)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    '''   exponent that really changes each case but does not have a name we just do a lookup according to ASCE Fig 26.05-1
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks>per figure 26.8-1</remarks>
    Private Function Gama() As Double Implements IWindStandard.Gama 'According to Figure 26.2
        ' Decay exponent used by K3: 3 for a 2-D ridge, 4 for a 3-D hill, 2.5 for an escarpment,
        ' and 0 otherwise.
        Try
            If Topographic.HillType = "2-D RIDGE" Then
                Return 3
            ElseIf Topographic.HillType = "3-D Axisymetrical Hill" Then
                Return 4
            ElseIf Topographic.HillType = "2-D ESCARPMENT" Then
                Return 2.5
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Zeff = z + D  (i.e.: NOTE:  D was NOT called Base_Dist in ASCE 7-05.  But has been renamed this way.)
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks></remarks>
    Private Function Zeff(z_struc As Double) As Double
        ' Effective height is the structure elevation plus Topographic.Base_Dist. A downwind
        ' escarpment also adds its height H. For example, z = 20, Base_Dist = 5 and H = 40
        ' downwind give 65.
        Try
            Dim Val As Double = z_struc + Topographic.Base_Dist
            If Topographic.HillType = "2-D ESCARPMENT" And Topographic.StrucLoc = "Downwind" Then
                Val = Val + Topographic.H
            End If
            Return Val
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' fraction orographic param
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks></remarks>
    Private Function H_Lh() As Double
        Try
            ' H/Lh is capped at 0.5, and a zero hill height also returns 0.5. For example, H = 80
            ' with Lh = 100 gives 0.8, which is reported as 0.5.
            If Topographic.H.IsZero Then Return 0.5
            If Topographic.H / Topographic.Lh > 0.5 Then Return 0.5 Else Return Topographic.H / Topographic.Lh
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Distance from crest to dimension downwind where speed-up effect diminished as "x/Lh" def into single parameter
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks></remarks>
    Private Function XLh() As Double
        ' Reported x/Lh. Once H/Lh exceeds 0.5 the divisor becomes 2H instead of Lh, matching the
        ' cap applied in H_Lh. A zero H returns 0.
        Try
            If Topographic.H.IsZero Then Return 0
            If Topographic.H / Topographic.Lh > 0.5 Then Return Topographic.X / (2 * Topographic.H) Else Return Topographic.X / Topographic.Lh
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' height above local ground surface along upwind slop or escarpment to the level of "Z_struc" divided by orographic height
    ''' </summary>
    ''' <returns>numeric value</returns>
    ''' <remarks></remarks>
    Private Function ZLh(z As Double) As Double
        Try
            ' Uses the same divisor switch as XLh. A zero H returns 2, which keeps K3 =
            ' Exp(-Gama•2) finite rather than dividing by zero.
            If Topographic.H.IsZero Then Return 2
            If Topographic.H / Topographic.Lh > 0.5 Then Return z / (2 * Topographic.H) Else Return z / Topographic.Lh
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' K1 = K1Value•H_Lh. A hill type that is empty (VB treats Nothing and "" as equal for
    ''' strings), "No Obstruction" or "NONE" gives 0. For example, a 2-D ridge in Exposure C with
    ''' H/Lh = 0.4 gives 1.45•0.4 = 0.58.
    ''' </summary>
    Private Function K1() As Double Implements IWindStandard.K1
        If Not (Topographic.HillType = Nothing Or Topographic.HillType = "No Obstruction" Or Topographic.HillType = "NONE") Then
            Return K1Value() * H_Lh()
        End If
        Return 0
    End Function

    Private Function K2() As Double Implements IWindStandard.K2
        ' K2 = max(0, 1 − |X|/(u•denominator)), where the denominator is Lh, or 2H once H/Lh >
        ' 0.5. For example, a ridge with H = 40, Lh = 100 and X = 50 gives 1 − 50/(1.5•100) ≈
        ' 0.667. Distances beyond u•Lh clamp to 0.
        Dim denom = If(Topographic.H / Topographic.Lh > 0.5, 2 * Topographic.H, Topographic.Lh) 'Lh or 2*H
        If Topographic.HillType <> Nothing AndAlso Not Topographic.HillType.In("No Obstruction", "NONE") Then
            Return Max(0, 1 - Math.Abs(Topographic.X) / (U() * denom))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' K3 = Exp(−Gama•z/Lh), using the same divisor switch as ZLh. Callers pass Zeff, not the raw
    ''' elevation. For example, Gama 3 with z/Lh = 0.2 gives exp(−0.6) ≈ 0.549.
    ''' </summary>
    Private Function K3(z As Double) As Double Implements IWindStandard.K3
        If Topographic.HillType <> Nothing AndAlso Not Topographic.HillType.In("No Obstruction", "NONE") Then
            Return Max(0, Exp(-Gama() * ZLh(z)))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Topographic factor at a structure elevation. The order of checks is tornado (fixed 1.0),
    ''' then manual entry, then "No Obstruction" (1.0), then the computed (1 + K1•K2•K3)². A hill
    ''' type of "NONE" or empty reaches the formula but still yields 1.0, because K1 returns 0 for
    ''' it.
    ''' </summary>
    Public Function Kzt(z_struc As Double) As Parameter Implements IWindStandard.Kzt
        Try
            If UseTornadoLoads Then Return New Parameter(1.0, Html.Subscript("K", "zt"), "Tornado Topographic Factor", Unit.None.Places2)

            Dim Zeff = Me.Zeff(z_struc)

            Dim SubVal = Html.Subscript("K", "zt")
            Dim TopoFactor As New Parameter

            If Topographic.Manual_Kzt Then
                TopoFactor = New Parameter(Topographic.KztValue, SubVal, "Topographic Factor manually Entered", Unit.None.Places3)
            ElseIf Topographic.HillType.IsEqual("No Obstruction") Then
                TopoFactor = New Parameter(1.0, SubVal, "No Topographic Feature", Unit.None.Places3)
            Else
                ' Worked example with the numbers above: K1 0.58, K2 0.667 and K3 0.549 give a
                ' product of 0.212, so Kzt = 1.212² ≈ 1.47. K3 is evaluated at Zeff, so raising
                ' the base distance lowers K3 and Kzt.
                TopoFactor = New Parameter((1.0 + (K1() * K2() * K3(Zeff))) ^ 2, SubVal, $"Topographic: (1+{Html.Subscript("K", "1")}•{Html.Subscript("K", "2")}•{Html.Subscript("K", "3")}){Html.Superscript("^2")} {Ref.Ch26.Kzt.Equation.Subscript}", Unit.None.Places3)
                ' The intermediate factors are stored on the parameter's dictionary so later
                ' tornado calculations can read K1, K2, K3, K1value and H_Lh without recomputing
                ' them.
                TopoFactor.AddDictionaryValue(K1, "K1") 'for Ch30 tornado
                TopoFactor.AddDictionaryValue(K2, "K2")
                TopoFactor.AddDictionaryValue(K3(Zeff), "K3")

                TopoFactor.AddDictionaryValue(K1Value, "K1value")
                TopoFactor.AddDictionaryValue(H_Lh, "H_Lh")
            End If

            Return TopoFactor
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the topographic section of the report. With no feature it prints Kzt(0). With manual
    ''' entry it prints the entered value. Otherwise it prints the hill inputs and one table row per
    ''' elevation in ASCE.Elev_List.
    ''' </summary>
    Public Function TopographicCalculations() As ClsOutput_Collection Implements IWindStandard.TopographicCalculations
        Dim Elevs As List(Of Double) = ASCE.Elev_List
        Dim Output As New ClsOutput_Collection
        Dim Str As String = "Topographic Factor"
        Output.AddBlank()
        Output.AddHdr(0, Str, Str & " per " & Ref.Ch26.Kzt.Fig, "", "NEUTRAL", HorizontalAlignment.Left, Colors.Blue, 12, HTMLFontStyle.Bold)

        ' The "no feature" branch tests the Topographic flag, while Kzt itself tests HillType.
        ' Both lead to the same 1.0 only when those two settings agree.
        If Not Topographic.Topographic Then
            Output.Add("Topo", "Topographic Feature", "None")
            Output.Add(Kzt(0))
            Output.AddBlank()
        ElseIf Topographic.Manual_Kzt Then
            Output.Add("Topo", "Topographic Feature", "Manual")
            Output.Add("Kzt", " Kzt Value", Topographic.KztValue, "ENGLISH", Unit.None.Places3)
            Output.AddBlank()
        Else
            Output.Add("Topo", "Topographic Feature", Topographic.HillType)

            Dim sStrucLoc As String
            ' Any location text containing "upwind" or "downwind", in any case, is shown in its
            ' canonical form. Other text is echoed unchanged.
            If Topographic.StrucLoc.Trim.ToLower.Contains("upwind") Then
                sStrucLoc = "Upwind"
            ElseIf Topographic.StrucLoc.Trim.ToLower.Contains("downwind") Then
                sStrucLoc = "Downwind"
            Else
                sStrucLoc = Topographic.StrucLoc
            End If
            Output.Add("StrucLoc", "Structure Location relative to Topographic Feature", sStrucLoc)

            Output.Add("Lh", "Distance from Center of Hill to Center of Slope", Topographic.Lh, "ENGLISH", Unit.Elevation.Places3)
            Output.Add("H", "Height of Hill", Topographic.H, "ENGLISH", Unit.Elevation.Places3)
            Output.Add("X", "Distance from Center of Hill to Structure", Topographic.X, "ENGLISH", Unit.Elevation.Places3)

            Output.AddBlank()
            Dim ElevCol As New List(Of Object)
            Dim ZeffCol As New List(Of Object)
            Dim HTdivLhCol As New List(Of Object)
            Dim xDivLhCol As New List(Of Object)
            Dim zDivLhCol As New List(Of Object)
            Dim K1Col As New List(Of Object)
            Dim K2Col As New List(Of Object)
            Dim K3Col As New List(Of Object)
            Dim KztCol As New List(Of Object)
            ' H/Lh, x/Lh, K1 and K2 do not depend on elevation, so they repeat on every row. Only
            ' Zeff, z/Lh, K3 and Kzt vary. An empty elevation list yields a table with no rows.
            For i = 0 To Elevs.Count - 1
                Dim elev = Elevs(i)
                ElevCol.Add(elev)
                ZeffCol.Add(Zeff(elev))
                HTdivLhCol.Add(H_Lh)
                xDivLhCol.Add(XLh)
                zDivLhCol.Add(ZLh(Zeff(elev)))
                K1Col.Add(K1)
                K2Col.Add(K2)
                K3Col.Add(K3(Zeff(elev)))
                KztCol.Add(Kzt(elev).Value)
            Next

            Dim tbl As New Reports.Add.ClsTableData(Me, 1, "Topographic Parameters")
            tbl.Cols.AddCol("Elev", "", Unit.Length.Ft_m_3places, 0, , ElevCol)
            tbl.Cols.AddCol("Zeff", "", Unit.Length.Ft_m_3places, 0, , ZeffCol)
            tbl.Cols.AddCol("H/Lh", "", Unit.None.Places3, 2, , HTdivLhCol)
            tbl.Cols.AddCol("x/Lh", "", Unit.None.Places3, 2, , xDivLhCol)
            tbl.Cols.AddCol("z/Lh", "", Unit.None.Places3, 2, , zDivLhCol)
            tbl.Cols.AddCol("K1", "", Unit.None.Places3, 2, , K1Col)
            tbl.Cols.AddCol("K2", "", Unit.None.Places3, 2, , K2Col)
            tbl.Cols.AddCol("K3", "", Unit.None.Places3, 2, , K3Col)
            tbl.Cols.AddCol("Kzt", "", Unit.None.Places3, 2, , KztCol)

            tbl.Notes.AddLine("Zeff - Effective elevation above ground")
            If Topographic.HillType = "2-D ESCARPMENT" Then
                tbl.Notes.AddLine($"Zeff takes into account the height of the Escarpment 'H'= {Unit.Length.Ft_m_3places.SendStrToForm(Topographic.H)}")
            End If
            If Topographic.Base_Dist > 0 Then
                tbl.Notes.AddLine($"Zeff takes into account the Distance that Base is above Grade = {Unit.Length.Ft_m_3places.SendStrToForm(Topographic.Base_Dist)}")
            End If
            If Topographic.Manual_Kzt Then
                tbl.Notes.AddLine($"{Kzt(0)} was manually entered to be {Unit.None.Places3.SendStrToForm(Topographic.KztValue)}")
            Else
                tbl.Notes.AddLine($"K1  = Lookup from {Ref.Ch26.Kzt.Fig}")
                tbl.Notes.AddLine($"K2  = (1 - Abs(X) / (u • Lh))  {Ref.Ch26.Kzt.Fig}")
                tbl.Notes.AddLine($"K3  = Exp(-Gama • Zeff / Lh)  {Ref.Ch26.Kzt.Fig}")
                tbl.Notes.AddLine($"{Kzt(0)} = (1 + K1 • K2 • K3){Html.Superscript("2")}  {Ref.Ch26.Kzt.Fig}")
            End If

            Output.Add(tbl.Output()) 'i.e.: the Htdiv2 may not be 0.5 at all elevations.  If the user enters any value 0<Htdiv2<0.5 then all elevations below 2*Ht should use this value.
        End If
        Return Output
    End Function

#End Region

#Region "26.9 Gust Effect Factor G and Related Functions"

    ''' <summary>
    ''' Natural frequency parameter read from the settings. It feeds the resonant terms of G and the
    ''' f &lt; 1 test in IsFlexible.
    ''' </summary>
    Private Function F() As Parameter
        Return New Parameter("f", "Natural Frequency", ASCE.Settings.NF, Unit.Dynamic.Hz)
    End Function

    ''' <summary>
    ''' Gust effect factor. It computes the rigid value G1, the rigid complete value G2 and the
    ''' flexible value G3, and lets ASCE7Functions.G choose among them from IsFlexible and the
    ''' tornado flag. The report trail is attached as OutputPre, and the three candidates are stored
    ''' in the result's dictionary.
    ''' </summary>
    Public Function G(Optional Wind_Direction As String = "", Optional TOClevel As Integer = 1) As Parameter Implements IWindStandard.G
        Dim SaveExposure = Exposure
        ' Tornado gust factors use Exposure C, so the current exposure is saved and replaced here
        ' and restored just before returning. Every exposure-dependent call (Izm, Lzm, Vzm, Zm)
        ' must stay between these two points.
        If UseTornadoLoads Then Exposure = "C"

        Dim SimplifiedRigidExplanation As String
        Dim FlexibleExplanation As String

        Dim Output As New ClsOutput_Collection
        ' B and L depend on the wind direction text passed in. An empty direction is still passed
        ' through to the structure's width functions.
        Dim ElevationType = If(ASCE.Standard.Structures.CurrentItem.Name = "Building", "Building Width", "Avg Structure")
        Dim BParameter As New Parameter([Structure].B_WidthNormToWind(Wind_Direction), "B", ElevationType & " Width Normal to Wind Direction", Unit.Length.Ft_m_3places)
        Dim LParameter As New Parameter([Structure].L_WidthParToWind(Wind_Direction), "L", ElevationType & " Length of Structure Parallel to Wind Direction", Unit.Length.Ft_m_3places)

        If Wind_Direction = "" Then
            Output.AddHdr(TOClevel, $"Gust Factor for {ASCE.Standard.WindLoadType()}", $"Gust Factor Calculation for {ASCE.Standard.WindLoadType()}:", "", "NEUTRAL", , , 12, HTMLFontStyle.Bold)
        Else
            Output.AddHdr(TOClevel, $"Gust Factor for {ASCE.Standard.WindLoadType()} {Brackets(Wind_Direction)}", $"Gust Factor Calculation for {ASCE.Standard.WindLoadType()}: {Brackets(Wind_Direction)}", "", "NEUTRAL", , , 12, HTMLFontStyle.Bold)
        End If

        ' The flexible chain runs N1 → Rn, then Nh/Rh, Nb/Rb and Nl/Rl, which combine with damping
        ' Beta into R and then into G3. It is computed even for rigid structures, because G3 is
        ' always stored in the dictionary.
        Dim G1 = ASCE7Functions.G1

        Dim QParam = Q(BParameter)

        Dim cxk = F()
        Dim IzmParam = Izm()
        Dim LzmParam = Lzm()
        Dim VzmParam = Vzm()
        Dim G2 = ASCE7Functions.G2(IzmParam, QParam)
        Dim N1 = ASCE7Functions.N1(cxk, LzmParam, VzmParam)
        Dim Rn = ASCE7Functions.Rn(N1)
        Dim Nh = ASCE7Functions.Nh(cxk, H(), VzmParam)
        Dim Rh = ASCE7Functions.Rh(Nh)
        Dim Nb = ASCE7Functions.Nb(cxk, BParameter, Vzm())
        Dim Rb = ASCE7Functions.Rb(Nb)
        Dim Nl = ASCE7Functions.Nl(cxk, LParameter, Vzm())
        Dim Rl = ASCE7Functions.Rl(Nl)
        Dim Rr = ASCE7Functions.R(Beta, Rn, Rh, Rb, Rl)
        Dim Gr = ASCE7Functions.Gr(F(), N1)
        Dim Gq = ASCE7Functions.Gq
        Dim Gv = ASCE7Functions.Gv

        Dim G3 = ASCE7Functions.G3(Izm(), QParam, Gq, Gr, Rr, Gv)

        Dim GReturnVal = ASCE7Functions.G(G1, G2, G3, IsFlexible(), UseTornadoLoads)

        ' The report lists either the flexible terms or the two rigid methods. Which result the
        ' analysis actually uses is still decided by ASCE7Functions.G, and the AlwaysFlexible
        ' setting only changes what is printed here.
        If IsFlexible() OrElse ASCE.Settings.AlwaysFlexible Then
            Output.AddLine("Gust factor (Flexible Or Dynamically sensitive Structure):", , , 12, HTMLFontStyle.Normal)
            Output.Add(BParameter, LParameter, Zm(), IzmParam, LzmParam, VzmParam, N1, Rn, Nh, Rh, Nb, Rb, Nl, Rl, Rr, Gr, Gq, Gv)
        Else
            SimplifiedRigidExplanation = "*Gust Factor Category I Rigid Structures - Simplified Method*"
            Output.AddLine(SimplifiedRigidExplanation, Colors.Maroon, , 12, HTMLFontStyle.Italic)
            Output.Add(G1)
            FlexibleExplanation = "*Gust Factor Category II Rigid Structures - Complete Analysis*"
            Output.AddLine(FlexibleExplanation, Colors.Maroon, , 12, HTMLFontStyle.Italic)
            Output.Add(Zm(), IzmParam, LzmParam, BParameter, QParam, G2)
            Output.AddLine("*Gust Factor Used in Analysis*", Colors.Maroon, , 12, HTMLFontStyle.Italic)
        End If

        ' A user override replaces the value, but the computed chain above still appears in the
        ' output. The dictionary "G" entry below records the overridden value.
        If ASCE.Settings.Gover Then
            GReturnVal.Value = ASCE.Settings.Gman.Places4
            Output.AddBlank()
            Output.Add("G", $"User has elected to override the calculated G value", GReturnVal.Value, "ENGLISH", Unit.None.Places3)
        End If

        GReturnVal.AddDictionaryValue(GReturnVal.Value, "G")
        GReturnVal.AddDictionaryValue(G1.Value, "G1")
        GReturnVal.AddDictionaryValue(G2.Value, "G2")
        GReturnVal.AddDictionaryValue(G3.Value, "G3")

        GReturnVal.OutputPre = Output

        Exposure = SaveExposure

        Return GReturnVal
    End Function

    ''' <summary>
    ''' Background response Q for a given width B, using the mean height h and the turbulence length
    ''' scale Lzm.
    ''' </summary>
    Private Function Q(B As Parameter) As Parameter Implements IWindStandard.Q
        Return ASCE7Functions.Q(B, H(), Lzm)
    End Function

    ''' <summary>
    ''' Equivalent height Zm from the exposure's Zmin and the mean height h. Izm, Lzm and Vzm all
    ''' evaluate at this height.
    ''' </summary>
    Private Function Zm() As Parameter
        Return ASCE7Functions.Zm(Zmin(), H)
    End Function

    Private Function Lzm() As Parameter
        Return ASCE7Functions.Lzm(L, Zm, Eps)
    End Function

    Private ReadOnly Property Constant33 As Double
        Get
            Return If(UnitsGlobal = "METRIC", 10, 33)
        End Get
    End Property

    ''' <summary>
    ''' Turbulence intensity at Zm from the exposure's C constant.
    ''' </summary>
    Private Function Izm() As Parameter
        Return ASCE7Functions.Izm(C(), Zm)
    End Function

    ''' <summary>
    ''' per Eqn 26.9-10
    ''' </summary>
    ''' <returns>param with velocity value in output window</returns>
    ''' <remarks></remarks>
    Private Function Vzm() As Parameter
        ' Mean hourly speed at Zm from the exposure's Amean and Bmean and the basic speed V.
        Return ASCE7Functions.Vzm(Amean, Bmean, Zm, New Parameter("V", "", V, Unit.Velocity.Mph_mPers))
    End Function

    ''' <summary>
    ''' Always False for tornado loads. Otherwise True when AlwaysFlexible is set, or when the
    ''' dynamic type is "Flexible" and the natural frequency is below 1. Because AndAlso binds
    ''' tighter than OrElse, the frequency test applies only to the "Flexible" case.
    ''' </summary>
    Public Function IsFlexible() As Boolean
        Return If((Not UseTornadoLoads),
                MainMenuGlobal.ASCE?.Settings.AlwaysFlexible OrElse
                ASCE.Settings.DynType = "Flexible" AndAlso F() < 1,
                False)
    End Function

#End Region

#Region "Internal Pressure Positive & Negative"

    ''' <summary>
    ''' Selects the positive or negative internal pressure coefficient. RemoveSignPrefix strips "+"
    ''' and "-" from the symbol text only, so the numeric value keeps its sign. For example, the
    ''' negative case still returns −0.18 for an enclosed building.
    ''' </summary>
    Public Function GCpi(UseNegative As Boolean, Optional RemoveSignPrefix As Boolean = False) As Parameter Implements IWindStandard.GCpi
        Dim ReturnVal As Parameter
        If UseNegative Then
            ReturnVal = GCPi_Neg()
        Else
            ReturnVal = GCPi_Pos()
        End If
        If RemoveSignPrefix Then
            ReturnVal.Parameter = ReturnVal.Parameter.Replace("+", "")
            ReturnVal.Parameter = ReturnVal.Parameter.Replace("-", "")
        End If
        Return ReturnVal
    End Function

    Public Function GCPi_General(Optional IsParapet As Boolean = False) As Parameter
        Try
            ' Report version of GCpi shown with a ± sign. Its magnitude comes from the positive
            ' coefficient, or from GCpiTd under tornado loads.
            Dim GCpiParam = If(UseTornadoLoads, GCpiTd(IsParapet), GCPi_Pos(IsParapet))
            Return New Parameter(GCpiParam.Value, Html.Subscript("GC", "pi"), $"{ChrW(&HB1)} Internal Press Coef {Ref.Ch26.GCPi.Subscript}", Unit.None.Places2, , ChrW(&HB1)) 'this item is a base class.  The user selects one, either positive or negative.  Hence the GCpi in this class is assumed to be positive and negative depending upon the design.
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function GCPiMan() As Double
        Return ASCE.Standard.Building.CurrentRoofType.GCPiMan
    End Function

    Public Function GCPi_Pos(Optional IsParapet As Boolean = False) As Parameter
        ' Under tornado loads the positive coefficient comes from GCpiTu, which the base class
        ' leaves returning Nothing.
        If UseTornadoLoads Then Return GCpiTu(IsParapet)

        Try

            ' A manual override on the current roof type bypasses the building-type table, and the
            ' parapet flag is ignored in that case.
            If ASCE.Standard.Building.CurrentRoofType.GCPiOverride Then
                Return New Parameter(ASCE.Standard.Building.CurrentRoofType.GCPiMan, Html.Subscript("GC", "pi+"), "+Internal Coef (Manual)", Unit.None.Places3)
            End If

            Dim Output As New ClsOutput_Collection
            Dim GCpi As Double
            ' Parapets take 0 internal pressure coefficient regardless of building type.
            If IsParapet Then
                GCpi = 0
            Else
                Select Case Building.BuildingType 'assumptions made are these values are taken from max and minimum values on the internal pressure coefficient curves--for all but partially enclosed
                    Case "Enclosed", "Partially Open", "L Shaped"
                        GCpi = If(Building.BuildingType = "L Shaped", 0.18, 0.18)
                    Case "Partially Enclosed" 'NOTE:  This is fixes page B-1 in 2005 hand calcs.  i.e.: It uses rho*g*hi*0.55 for partially enclosed buildings.
                        ' Partially enclosed buildings scale 0.55 by the building's Ri, whose work
                        ' lines go into Output and then OutputPre. For example, Ri = 0.8 gives
                        ' 0.44.
                        Dim Ri = Building.RiFunction(Output)
                        GCpi = 0.55 * Ri
                    Case "Open"
                        GCpi = 0
                    Case Else
                        GCpi = 0
                End Select
            End If

            Dim Param As New Parameter(GCpi, Html.Subscript("GC", "pi+"), $"+Internal Coef {Ref.Ch26.GCPi.Subscript}", Unit.None.Places2, , "+")
            Param.OutputPre = Output
            Return Param
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function GCPi_Neg(Optional IsParapet As Boolean = False) As Parameter
        ' Mirror of GCPi_Pos with negated values. The tornado branch goes to GCpiTd, and the
        ' manual override is returned as −GCPiMan.
        If UseTornadoLoads Then Return GCpiTd(IsParapet)

        Try
            Dim GCpi As Double
            Dim Output As New ClsOutput_Collection

            If ASCE.Standard.Building.CurrentRoofType.GCPiOverride Then
                Return New Parameter(-ASCE.Standard.Building.CurrentRoofType.GCPiMan, Html.Subscript("GC", "pi-"), "-Internal Coef (Manual)", Unit.None.Places3)
            End If

            If IsParapet Then
                GCpi = 0
            Else
                Select Case Building.BuildingType 'assumptions made are these values are taken from max and minimum values on the internal pressure coefficient curves--for all but partially enclosed
                    Case "Enclosed", "Partially Open", "L Shaped"
                        GCpi = If(Building.BuildingType = "L Shaped", -0.18, -0.18)
                    Case "Partially Enclosed" 'NOTE:  This is fixes page B-1 in 2005 hand calcs.  i.e.: It uses rho*g*hi*0.55 for partially enclosed buildings.
                        Dim Ri = Building.RiFunction(Output)
                        GCpi = -0.55 * Ri
                    Case "Open"
                        GCpi = 0
                    Case Else
                        GCpi = 0
                End Select
            End If

            Dim GCpiEntry As New Parameter(GCpi, Html.Subscript("GC", "pi-"), $"-Internal Coef {Ref.Ch26.GCPi.Subscript}", Unit.None.Places2) With {.OutputPre = Output}
            Return GCpiEntry
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#End Region

#Region " Load Factors"

    ''' <summary>
    ''' Load factor value. LoadFactor is Overridable, so a derived edition can change the ASD and
    ''' strength values that every pressure is multiplied by.
    ''' </summary>
    Public Function LF() As Double Implements IWindStandard.LF
        Return LoadFactor.Value
    End Function

    Public Function LF_Output() As ClsOutput_Collection Implements IWindStandard.LF_Output
        Return LoadFactor.Output
    End Function

    Public Function LoadFac_String() As String Implements IWindStandard.LoadFac_String
        ' The format drops unneeded trailing digits. For example, 0.6 prints as "0.6" and 1 prints
        ' as "1.0".
        Return $"All wind pressures include a Load Factor (LF) of {LF():0.0##}"
    End Function

    ''' <summary>
    ''' ASD gives 0.6. Any other WindBasis setting is treated as strength design with 1.0.
    ''' </summary>
    Protected Overridable Function LoadFactor() As Parameter
        If ASCE.Settings.WindBasis = "ASD" Then
            Return New Parameter(0.6, "LF", "ASD Load Factor", Unit.None.Places2)
        Else
            Return New Parameter(1.0, "LF", "STRENGTH Load Factor", Unit.None.Places2)
        End If
    End Function

    Public Function LFNote() As Parameter Implements IWindStandard.LFNote
        Return New Parameter("LF", $"Pressures Include {LoadFactor.Description}={LoadFactor.Value}")
    End Function

#End Region

#Region " Wind Speed Dependent Values"

#Region "General"

    ''' <summary>
    ''' Prefix for CheckOut keys, so the tornado pass stores its values under separate names instead
    ''' of overwriting the wind values.
    ''' </summary>
    Public Function Tornado() As String Implements IWindStandard.Tornado
        If ASCE.Standard.UseTornadoLoads Then Return "Tornado|" Else Return ""
    End Function

    ''' <summary>
    ''' Builds the Chapter 26 input block (z or h, Kz/Kh, Kzt, Kd, GCpi, LF, Ke, qz) and hands the
    ''' same entries back through ParameterCol. Callers such as Generate_Output_MWFRS_Ch27Pt1 append
    ''' more entries to that list before printing.
    ''' </summary>
    Public Function InputEchoCh26(IsCh28 As Boolean, Optional Z_elev As Double = 0, Optional OverrideRefKzTable As String = "", Optional IncludeCheckOut As Boolean = False, Optional IsCC As Boolean = False, Optional IsParapet As Boolean = False, Optional ByRef ParameterCol As Entries = Nothing) As ClsOutput_Collection Implements IWindStandard.InputEchoCh26

        'Description: Include in the programs as a separate parameter according Ch26 to the outputs and check out tables
        Dim output As New ClsOutput_Collection
        ' A zero Z_elev means the building height is used as z.
        Dim Z As New Length(Me, "z", "Elevation under consideration") With {.SetDefaultValue = Length.From.Feet(If(Z_elev.IsZero(), Building.Ht(), Z_elev)), .SetDefaultFeetMeters = True}
        ' Kh (top height) is used when no elevation is given, or when the elevation matches the
        ' standard's height within 0.01 by IsNotEqual's test. For example, Z_elev = 30 on a 30 ft
        ' structure gives useKh = True.
        Dim useKh As Boolean = If(Z_elev > 0, Not Z_elev.IsNotEqual(ASCE.Standard.Ht(), 0.01), True)
        Dim z2 = Z.Feet
        ' IsCh28 is passed as the special Exposure B flag of Kz, so Chapter 28 and Chapter 29
        ' calls can trigger the flat 0.7.
        Dim Kh = Kz(useKh, IsCh28, z2, OverrideRefKzTable)
        Dim Zvar = If(useKh, ASCE.Standard.H(), Z)
        Dim UseGcpi = If(ASCE.Structure.Name.In("Building"), True, False)

        ' Ke is echoed only for standards other than "ASCE 7-05" and "ASCE 7-10". GCpi is echoed
        ' only when the structure is a building.
        Dim UseKdbyCode = If(ASCE.StandardName.In("ASCE 7-05", "ASCE 7-10"), False, True)
        Dim Qz = Me.Qz(useKh, CDbl(Z), IsCh28)

        ParameterCol = New Entries From {Zvar, Kh, Kzt(z2), Kd(IsCC), If(UseGcpi, GCPi_General(IsParapet), Nothing), LoadFactor(), If(UseKdbyCode, Ke(), Nothing), Qz}

        output.AddEntries2Col(ParameterCol)
        ' When checkout is requested, the values are stored under Tornado-prefixed keys. Kd and
        ' GCPi are stored as the C&C Kd and the positive GCpi, whatever flags were passed.
        If IncludeCheckOut Then
            CheckOut.Add($"{Tornado()}Kh", Kh)
            CheckOut.Add($"{Tornado()}Kzt", Kzt(CDbl(Z)))
            CheckOut.Add($"{Tornado()}Kd", Kd(True).Value)
            CheckOut.Add($"{Tornado()}GCPi", GCPi_Pos())
            CheckOut.Add($"{Tornado()}LoadFac", LF)
            CheckOut.Add($"{Tornado()}qh", Qz) 'This sends the parameter to the check-out.
            CheckOut.Add($"{Tornado()}Ke", Ke) 'This sends the parameter to the check-out.
        End If
        Return output
    End Function

    ''' <summary>
    ''' Top-level report. It resets the Chapter 30 Part 1 holder and the 3D wind elements and
    ''' reactions, echoes settings, speed, structure inputs and exposure constants, then appends the
    ''' current structure's load output. The final "Finished" checkout entry marks completion.
    ''' </summary>
    Public Overridable Function Generate_Output() As ClsOutput_Collection Implements IWindStandard.Generate_Output
        CC716.A716Ch30Pt1 = New A716_CC_Ch30Pt1

        Model3D.WindElems.Clear()
        Model3D.ReacSummary.Clear()
        Dim Output As New ClsOutput_Collection From {ASCE.Settings.InputEcho, VeffOutput(), Structures.CurrentItem.InputEcho}
        Output.AddBlank()
        Output.Add(ExposureConstantOutput())

        Output.Add(Structures.GenerateLoadOutput())

        CheckOut.Add("Finished", True)
        Return Output.With()
    End Function

    ''' <summary>
    ''' Prints the exposure constants. Under tornado loads it reports Exposure C by switching the
    ''' exposure temporarily, and the saved value is restored only in that case.
    ''' </summary>
    Public Function ExposureConstantOutput() As ClsOutput_Collection Implements IWindStandard.ExposureConstantOutput
        Dim TxtTornado = If(UseTornadoLoads, "for Tornado", "")

        Dim SaveExposure = Exposure
        If UseTornadoLoads Then Exposure = "C"
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, $"Exposure Constants {TxtTornado}", $"Exposure Constants {TxtTornado} {Ref.Ch26.ExpConst.Brackets}:", "", "NEUTRAL", , , 12, HTMLFontStyle.Bold)
        Output.AddEntries2Col(Alpha, Zg)
        Output.AddEntries2Col(Atri, Btri)
        Output.AddEntries2Col(Amean, Bmean)
        Output.AddEntries2Col(C(), Eps())
        Output.AddBlank()
        If UseTornadoLoads Then Exposure = SaveExposure

        Return Output.With()
    End Function

#End Region

#Region "Generate Output Specific Types"

    ''' <summary>
    ''' Wind pass first, then, if the base or derived AreTornadoLoadsRequired asks for it, a second
    ''' tornado pass over the same generators. UseTornadoLoads stays True after return.
    ''' Generate_Output_Building resets it before its own wind pass.
    ''' </summary>
    Public Overridable Function Generate_Output_Bin() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection From {Generate_Output_MWFRS_Ch29, Generate_Output_CC_Other} ' makes the giant bins easier to deal with
        'Modified to no longer use MWFRSCh29Pt1Col since bins employ Cf not Cp as with the rest of ch 29 pt 1
        If AreTornadoLoadsRequired(Output.With()) Then
            UseTornadoLoads = True
            ' When the design exposure is not C, the exposure constants are reprinted so the
            ' report shows the Exposure C values the tornado gust factor uses.
            If Not Exposure = "C" Then
                Output.AddLine("Tornado Loads require Gust Factor calculations to based upon Exposure C:")
                Output.Add(ExposureConstantOutput())
            End If

            Output.Add(Generate_Output_MWFRS_Ch29)
            Output.Add(Generate_Output_CC_Other())
        End If

        Return Output.With()
    End Function

    ''' <summary>
    ''' Same two-pass pattern as Generate_Output_Bin, limited to the Chapter 29 MWFRS output.
    ''' </summary>
    Public Overridable Function Generate_Output_OtherMWFRS() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection From {Generate_Output_MWFRS_Ch29}
        If AreTornadoLoadsRequired(Output.With()) Then
            UseTornadoLoads = True
            If Not Exposure = "C" Then
                Output.AddLine("Tornado Loads require Gust Factor calculations to based upon Exposure C:")
                Output.Add(ExposureConstantOutput())
            End If

            Output.Add(Generate_Output_MWFRS_Ch29)
        End If
        Return Output.With()
    End Function

    ''' <summary>
    ''' Same two-pass pattern for canopies, driven by CCAnalysis.BuildTables.
    ''' </summary>
    Public Overridable Function Generate_Output_Canopy() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection From {CCAnalysis.BuildTables}
        If AreTornadoLoadsRequired(Output.With()) Then
            UseTornadoLoads = True
            If Not Exposure = "C" Then
                Output.AddLine("Tornado Loads require Gust Factor calculations to based upon Exposure C:")
                Output.Add(ExposureConstantOutput()) 'This is to make the user aware that a different G factor will be used for the tornado loads.
            End If

            Output.Add(CCAnalysis.BuildTables)
        End If

        Return Output.With()
    End Function

    ''' <summary>
    ''' Building report: overhangs first, then MWFRS and, unless the C&amp;C type is "None",
    ''' C&amp;C. Then a tornado pass when required.
    ''' </summary>
    Public Overridable Function Generate_Output_Building() As ClsOutput_Collection
        'this is not a structure-base function
        Dim Output As New ClsOutput_Collection
        If Building.Overhangs IsNot Nothing Then Output.Add(Building.Overhangs.Generate_Output())

        'MWFRS Calcs
        UseTornadoLoads = False
        ' UseTornadoLoads is forced False just before this call, so the first pass is always plain
        ' wind even if an earlier report left the flag set.
        Output.Add(Generate_Output_MWFRS())

        'C&C Calcs
        If ASCE.CCSettings.CCType <> "None" Then Output.Add(Generate_Output_CC())

        'Tornado calcs
        If AreTornadoLoadsRequired(Output.With()) Then
            UseTornadoLoads = True

            ' Reactions from the wind pass are cleared so the tornado pass's reaction summary does
            ' not mix with them.
            Model3D.ReacSummary.Clear()
            If Not Exposure = "C" Then
                Output.AddLine("Tornado Loads require Gust Factor calculations to based upon Exposure C:")
                Output.Add(ExposureConstantOutput())
            End If

            'MWFRS
            Output.Add(Generate_Output_MWFRS())

            'CC
            If ASCE.CCSettings.CCType <> "None" Then Output.Add(Generate_Output_CC())

        End If

        Return Output.With()

    End Function

    ''' <summary>
    ''' Roof pavers only need C&amp;C output.
    ''' </summary>
    Public Overridable Function Generate_Output_RoofPavers() As ClsOutput_Collection
        Return New ClsOutput_Collection From {Generate_Output_CC}
    End Function

#End Region

#End Region

#Region " Gust Factor Variables"

    ''' <summary>
    ''' Aerodynamic damping added to the structural damping in Beta.
    ''' </summary>
    Private Property DampAero As Double

#End Region

#Region " Ch 26 Behraviour (Name/Descriptor Docs)"
    Public Property CodeNameDigits As String Implements IWindStandard.CodeNameDigits
    ''' <summary>
    ''' Printed centred under the MWFRS section headers by the Generate_Output_MWFRS routines.
    ''' </summary>
    Public Property ASCE7StateDescription As String Implements IWindStandard.ASCE7StateDescription
    Public Property CodeNameShort As String Implements IWindStandard.CodeNameShort
    Public Property CodeNameLong As String Implements IWindStandard.CodeNameLong
    Public Property CodeDesc As String Implements IWindStandard.CodeDesc
#End Region

#Region "Structure Properties"
    Public Property GridSelectItem As GridSelectImageSettings Implements IGridImageSelectionItem.GridSelectItem

    'StructureList and Structure Property
    Public Property Structures As StructureList Implements IWindStandard.Structures 'property defined in each class
    ''' <summary>
    ''' The selected structure. All structure-dependent calculations in this class read it through
    ''' Structures.CurrentItem.
    ''' </summary>
    Public ReadOnly Property [Structure] As IStructure Implements IWindStandard.Structure
        Get
            Return Structures.CurrentItem
        End Get
    End Property

    ''' <summary>
    ''' Finds the first structure whose exact runtime type is ClsRoofPavers when "Roof Pavers" is
    ''' selected, and ClsBuilding otherwise. First throws if no such entry exists. The setter
    ''' replaces that same entry in place.
    ''' </summary>
    Public Property Building As ClsBuilding Implements IWindStandard.Building
        Get
            If ASCE?.Standard?.Structure.Name = "Roof Pavers" Then
                Return DirectCast(Structures.First(Function(X) X.GetType Is GetType(ClsRoofPavers)), ClsBuilding)
            Else
                Return DirectCast(Structures.First(Function(X) X.GetType Is GetType(ClsBuilding)), ClsBuilding)
            End If
        End Get
        Set(ByVal Value As ClsBuilding)
            If ASCE?.Standard?.Structure.Name = "Roof Pavers" Then
                Structures(Structures.IndexOf(Structures.First(Function(X) X.GetType Is GetType(ClsRoofPavers)))) = Value
            Else
                Structures(Structures.IndexOf(Structures.First(Function(X) X.GetType Is GetType(ClsBuilding)))) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The building at the current C&amp;C location when CCLocations provides one, otherwise the
    ''' main Building.
    ''' </summary>
    Public ReadOnly Property ActiveBuilding As ClsBuilding Implements IWindStandard.ActiveBuilding
        Get
            Return If(CC.CCLocations?.GetBuilding(ASCE.CCSettings.CCLocation), Building)
        End Get
    End Property

    Public Property CCSettings As New ClsCCSettings Implements IWindStandard.CCSettings


    ''' <summary>
    ''' True only for standards other than 7-05 and 7-10, when the roof slope is under 7 degrees and
    ''' the least horizontal dimension exceeds 300.
    ''' </summary>
    Protected Function UseExceptionFora() As Boolean
        Return (ASCE.StandardName.NotIn("ASCE 7-05", "ASCE 7-10") AndAlso (Building.Slope_Deg < 7 And Building.Least_Hor_Dim > 300))
    End Function
    ''' <summary>
    ''' Edge-zone dimension a: a1 = min(0.1B, 0.4h), then a2 = max(a1, 0.04B, 3). For example, B =
    ''' 100 and h = 30 give a1 = 10 and a = 10. The result is an Entries list whose "a" entry
    ''' callers read by name.
    ''' </summary>
    Public Function Calc_a(Optional ByVal HtOverride As Double = 0) As Entries Implements IWindStandard.Calc_a
        Dim CalcMethod As New Entries
        Dim B As Length = Building.B
        Dim a1 As New Parameter(Html.Subscript("a", "1"), $"Min(0.1•{B}, 0.4•{H()})", {0.4 * H(), B.Feet * 0.1}.Min, Unit.Length.Ft_m_3places)
        CalcMethod.Add(a1)
        Dim a2 As New Parameter(Html.Subscript("a", "2"), $"Max({a1}, 0.04•{B}, 3 ft [0.9 m])", {a1.Value, 0.04 * B.Feet, 3.0}.Max, Unit.Length.Ft_m_3places)
        Dim slp = Building.Slope
        ' Under the exception, a is capped at 0.8 times the building height. For example, B = 400
        ' and h = 15 give a1 = 6, a2 = max(6, 16, 3) = 16, and a = min(16, 12) = 12.
        If UseExceptionFora() Then
            a2.OutputPre.AddLine("Special exception per " & Ref.Ch30.Part1.LowRiseWallException)
            CalcMethod.Add(a2)
            CalcMethod.Add(New Parameter("a", $"Since {slp}<7° & {B}>300 ft [90 m]: Min({a2}, 0.8•{H()})", Math.Min(a2.Value, 0.8 * Building.Ht()), Unit.Length.Ft_m_3places))
        Else
            CalcMethod.Add(New Parameter("a", $"Max({a1}, 0.04•{B}, 3 ft [0.9 m])", a2.Value, Unit.Length.Ft_m_3places))
        End If

        Return CalcMethod
    End Function

#End Region

#Region " Object References"
    ''' <summary>
    ''' Shared sinks: Model3D collects wind elements and reactions and is cleared at the start of
    ''' each output run. CheckOut collects keyed result values across the whole run.
    ''' </summary>
    Public Property Model3D As New ClsModel3D Implements IWindStandard.Model3D
    Public Property CheckOut As New ClsCheckOutput_Collection Implements IWindStandard.CheckOut
    Public Property CCAnalysis As ICCAnalysis Implements IWindStandard.CCAnalysis
#End Region

#Region " Dependent Properties"
    ''' <summary>
    ''' Height of the selected structure. A caller-supplied Output collection receives that
    ''' structure's height work lines.
    ''' </summary>
    Public Function Ht(Optional ByRef Output As ClsOutput_Collection = Nothing) As Double Implements IWindStandard.Ht
        Return Structures.CurrentItem.Ht(Output)
    End Function
    ''' <summary>
    ''' Mean height h as a report parameter. The height output is sent to a throwaway collection.
    ''' </summary>
    Public Function H() As Parameter Implements IWindStandard.H
        Dim OutputDummy As ClsOutput_Collection = Nothing
        Return New Parameter(Ht(OutputDummy), "h", "Mean structure height", Unit.Length.Ft_m_3places)
    End Function
    Public Function HtAboveGrade() As Units.Length Implements IWindStandard.HtAboveGrade
        Return Structures.CurrentItem.HtAboveGrade
    End Function
#End Region

#Region "ASCE7 Main Settings"
    Private _SimpleDiaphragm As Boolean
    ''' <summary>
    ''' Each assignment refreshes the standards. Unlike V, this setter does not check
    ''' DisableValidation and calls ASCE without a null check.
    ''' </summary>
    Public Property SimpleDiaphragm As Boolean Implements IWindStandard.SimpleDiaphragm
        Get
            Return _SimpleDiaphragm
        End Get
        Set(ByVal Value As Boolean)
            _SimpleDiaphragm = Value
            ASCE.Standards.UpdateStandards()
        End Set
    End Property
#End Region

#Region "Methods and Basis"
    Public Property MethodsMWFRS As New ClsMethodCollection Implements IWindStandard.MethodsMWFRS

    Private _MethodMWFRSDefault As ClsMethod
    ''' <summary>
    ''' Setting the default also makes it the selected method in MethodsMWFRS.
    ''' </summary>
    Public Property MethodMWFRSDefault As ClsMethod
        Get
            Return _MethodMWFRSDefault
        End Get
        Set(ByVal Value As ClsMethod)
            _MethodMWFRSDefault = Value
            MethodsMWFRS.SelectedItem = Value
        End Set
    End Property

    ''' <summary>
    ''' String view of the selected MWFRS method. Generate_Output_MWFRS dispatches on these names.
    ''' Setting it selects the method by name and refreshes the main window.
    ''' </summary>
    Public Property MWFRSType As String Implements IWindStandard.MWFRSType
        Get
            Return MethodsMWFRS.GetMethodSelectedName
        End Get
        Set(ByVal Value As String)
            MethodsMWFRS.SelectMethod(Value)
            MainMenuGlobal.MainWindowUpdate()
        End Set
    End Property

    Public Overridable Property MWFRSBasis As MWFRSBases Implements IWindStandard.MWFRSBasis
#End Region

#Region " NON-BASE FUNCTIONS AND SUBS"

    ''' <summary>
    ''' Total damping β = structural damping + DampAero. A structural damping within 0.00001 of zero
    ''' is written back into the settings as 0.002 before use, so reading Beta can change the
    ''' settings.
    ''' </summary>
    Private ReadOnly Property Beta As Parameter
        Get
            If IsMatch(ASCE.Settings.DampStruc.Places4.Value, 0, 0.00001) Then
                ASCE.Settings.DampStruc.Places4.Value = 0.002
            End If
            Return New Parameter(ASCE.Settings.DampStruc.Places4.Value + DampAero, "β", $"{ASCE.Settings.DampStruc} + {Html.Subscript("β", "a")}", Unit.None.Places4)
        End Get
    End Property

#End Region

#Region "File IO"

    ''' <summary>
    ''' Each LineIO call pairs a file key with a property and the default used when the key is
    ''' absent, for example "EXPOSURE" with "C" and "Vt" with 0.
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String) Implements IWindStandard.FileIO
        'Base Class
        ValretroFileIO.LineIO("V", V, 150.0)
        ValretroFileIO.LineIO("EXPOSURE", Exposure, "C")
        ValretroFileIO.LineIO("CATEGORY", Category, "III")
        ValretroFileIO.LineIO("MWFRSType", MWFRSType, "None")
        ValretroFileIO.LineIO("CCType", CCAnalysis.CCType, "None")

        ValretroFileIO.LineIO("Vt", VT, 0.0)
    End Sub

#End Region

#Region " MISC"

    ''' <summary>
    ''' Torsional load cases are hidden for one-storey buildings 30 or less high, and for buildings
    ''' of up to two storeys that are light-frame or have flexible diaphragms. All other buildings
    ''' show them.
    ''' </summary>
    Public Function Show_Torsional_Cases() As Boolean Implements IWindStandard.Show_Torsional_Cases
        With ASCE.Settings
            If .Num_Stories = 1 AndAlso Ht() <= 30 Then 'New Condition to eliminate buildings w Ht <=30 from possessing torsional cases
                Return False 'New Condition to eliminate buildings w Ht <=30 from possessing torsional cases
            ElseIf .Num_Stories <= 2 AndAlso .Light_Frame.Value Then
                Return False
            ElseIf .Num_Stories <= 2 AndAlso .Flexible_Diaphragm.Value Then
                Return False
            Else
                Return True
            End If
        End With
    End Function

#End Region

#Region " MWFRS Common Functions and Base Class Functions"

#Region " Common Function for MWFRS"

    ''' <summary>
    ''' Echoes the selected MWFRS method. Storey count, light-frame and flexible-diaphragm inputs
    ''' are added only for the Chapter 28 method names, because only those read them.
    ''' </summary>
    Public Function InputEchoMWFRS() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection From {{"MWFRS", "MWFRS Method Selected", MWFRSType, "ENGLISH", Unit.String}}

        If MWFRSType.In("Ch 28", "Ch 28 Pt 1") Then
            Output.Add("Stories", "Number of Stories", ASCE.Settings.Num_Stories, "ENGLISH", Unit.Integer)
            Output.Add(ASCE.Settings.Light_Frame)
            Output.Add(ASCE.Settings.Flexible_Diaphragm)
        End If

        Return Output.With()
    End Function

#End Region

#Region " Virtual Properties"

    Public Overridable Property MWFRSCh27Pt1Col As IMWFRSCh27Pt1Col Implements IWindStandard.MWFRSCh27Pt1Col

    Public Overridable Property MWFRSCh28Pt1 As ClsMWFRSCh28Pt1 Implements IWindStandard.MWFRSCh28Pt1

    Public Property MWFRSCh28Pt2 As ClsMWFRSCh28Pt2 Implements IWindStandard.MWFRSCh28Pt2

    Public Property MWFRSSolidSign As IMWFRSSolidSign

#End Region

#Region " Virtual Functions for Generating and Formatting MWFRS output"

    ''' <summary>
    ''' Dispatches on MWFRSType. Several legacy names map to the same chapter routine, for example
    ''' "Analytical" to Chapter 27 Part 1. Open buildings under Chapter 27 go to the open-building
    ''' routine. Any other name, including "None", returns an empty collection after clearing the
    ''' wind elements.
    ''' </summary>
    Public Overridable Function Generate_Output_MWFRS() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection
        Model3D.WindElems.Clear()
        Select Case MWFRSType
            Case "Ch 27 Pt 1", "Analytical", "Ch 27"
                If Building.BuildingType = "Open" Then
                    Output.Add(Generate_Output_MWFRS_Open())
                Else
                    Output.Add(Generate_Output_MWFRS_Ch27Pt1(ASCE.Elev_List))
                End If
            Case "Ch 27 Pt 2"
                Output.Add(Generate_Output_MWFRS_Ch27Pt2())
            Case "Ch 28 Pt 1", "Analytical Low-Rise", "Ch 28"
                Output.Add(Generate_Output_MWFRS_Ch28Pt1())
            Case "Ch 28 Pt 2", "Simplified"
                Output.Add(Generate_Output_MWFRS_Ch28Pt2())
            Case Else

        End Select
        Return Output
    End Function

    ''' <summary>
    ''' Chapter 27 Part 1 output: header and optional roof map, the Chapter 26 input block extended
    ''' with internal pressures, parapet qp and roof area, then the panel pressures from
    ''' MWFRSCh27Pt1Col.
    ''' </summary>
    Public Function Generate_Output_MWFRS_Ch27Pt1(Elev_List As List(Of Double)) As ClsOutput_Collection
        Dim RoofArea = Building.Panels.Roof_Area
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, $"MWFRS {ASCE.Standard.WindLoadType} per " & Ref.Ch27.Pt1.Ref, $"Main Wind Force Resisting System (MWFRS) {ASCE.Standard.WindLoadType} Calculations per " & Ref.Ch27.Pt1.Ref, "", "NEUTRAL", HorizontalAlignment.Center, Colors.Blue, 12, HTMLFontStyle.Bold)
        Output.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center, 12, HTMLFontStyle.Normal)
        Output.AddBlank()
        If ShowGraphics Then Output.AddBlank() : Generate_OutputImage_Ch27Pt1(Output)

        ' The roof type's Chapter 27 Part 1 collection is created here, before
        ' MWFRSCh27Pt1Col.Generate_Output is called below.
        Building.CurrentRoofType.CreateMWFRSCh27Pt1Col()

        CheckOut.Add($"{Tornado()}RoofArea", RoofArea.SquareFeet.Value)

        Dim Ch26Output As New Entries
        ' Ch26Output is filled through the ByRef ParameterCol argument, and the returned
        ' collection is discarded. This lets the internal pressures, qp and roof area join the
        ' same two-column block.
        InputEchoCh26(False, 0, Ref.Kz10.Ch27, True, False, False, Ch26Output)
        Ch26Output.AddRange(New IEntry() {Qi_neg(), Qi_pos(), If(Building.Parapet.IsParapet, Qp(False), Nothing), RoofArea})
        Output.AddEntries2Col(Ch26Output)

        Output.AddBlank()
        If Building.BuildingType <> "Open" Then
            Dim Panels = Building.Panels
            Output.Add(MWFRSCh27Pt1Col.Generate_Output(Panels, Model3D))
        End If

        Return Output
    End Function

    ''' <summary>
    ''' Chooses the roof-map image from the building type, then the roof type. Custom roof units
    ''' switch gabled, monoslope and flat roofs to their "_Custom" images.
    ''' </summary>
    Private Sub Generate_OutputImage_Ch27Pt1(Output As ClsOutput_Collection)
        Select Case Building.BuildingType
            Case "L Shaped"
                Output.AddImage("RoofMap_LShaped", 450)
            Case Else
                Select Case Building.RoofType
                    Case "Gabled", "MultiGabled"
                        'For gambrel w/ dormer roof
                        If ASCE.Building.CurrentRoofType.IsCustomRoofUnits Then
                            Output.AddImage("RoofMap_Gabled_Custom", 450)
                        Else
                            Output.AddImage("RoofMap_Gabled", 450)
                        End If
                    Case "Hipped"
                        Output.AddImage("RoofMap_Hipped", 450)
                    Case "Monoslope", "Sawtooth"
                        'For gambrel w/ dormer roof
                        If ASCE.Building.CurrentRoofType.IsCustomRoofUnits Then
                            Output.AddImage("RoofMap_Monoslope_Custom", 450)
                        Else
                            Output.AddImage("RoofMap_Monoslope", 450)
                        End If
                    Case "Flat", "Stepped"
                        'For gambrel w/ dormer roof
                        If ASCE.Building.CurrentRoofType.IsCustomRoofUnits Then
                            Output.AddImage("RoofMap_Flat_Custom", 450)
                        Else
                            Output.AddImage("RoofMap_Flat", 450)
                        End If
                    Case "Mansard"
                        Output.AddImage("RoofMap_Mansard", 450)
                    Case "Arched"
                        Output.AddImage("RoofMap_Arched", 450)
                    Case Else
                        Output.AddImage("zFig6Picture1_2", 450) 'Not an error but this image is not correct.  The real rules are yet to be written.
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Open-building MWFRS: the gust factor for the 0 degree direction, the input block, then one
    ''' of the three open-roof routines chosen by the roof type name. Other roof names add nothing
    ''' after the input block.
    ''' </summary>
    Public Function Generate_Output_MWFRS_Open() As ClsOutput_Collection
        Dim OutputCol As New ClsOutput_Collection From {G("Wind Dir 0 Deg", 1).Output}
        OutputCol.AddBlank()
        Dim Reference = Ref.Ch27.Pt1.Ref
        OutputCol.AddHdr(0, $"MWFRS {ASCE.Standard.WindLoadType} Calculations per " & Reference, $"Main Wind Force Resisting System (MWFRS) {ASCE.Standard.WindLoadType} Calculations per " & Reference & ":", "", "NEUTRAL", HorizontalAlignment.Center, , 12, HTMLFontStyle.Bold)
        OutputCol.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center, 12, HTMLFontStyle.Normal)
        OutputCol.Add(InputEchoCh26(False, 0, Ref.Kz10.Ch27, True))
        OutputCol.AddBlank()

        ' Slopes above 45 degrees show a warning box and return Nothing, so callers receive no
        ' collection for this case.
        If Building.CurrentRoofType.As(Of IRoofTypeOpen).Slope > 45 Then
            Dim column As RefEntry = Building.CurrentRoofType.CurrentMWFRSRef
            ValretroBox.Show("Per Fig " & column & " the maximum slope which can be considered is 45 degrees. Please note complete Analysis would not be performed.", "Warning", , MessageBoxImage.Warning)
            Return Nothing ' exit the sub
        End If

        Dim ColumnsDefine = Building.CurrentRoofType.RoofTypeName

        Select Case ColumnsDefine
            Case "Open Monoslope"
                OutputCol.Add(Generate_Output_MWFRS_OpenMonoslope(Model3D))
            Case "Pitched"
                OutputCol.Add(Generate_Output_MWFRS_OpenPitched(Model3D))
            Case "Troughed"
                OutputCol.Add(Generate_Output_MWFRS_OpenTroughed(Model3D))
        End Select

        Return OutputCol
    End Function

    ''' <summary>
    ''' Evaluates the same open monoslope roof for three directions (0, 90 and 180 degrees). The
    ''' Model3D parameter shadows the class property, so elements go to whatever model the caller
    ''' passes.
    ''' </summary>
    Public Overridable Function Generate_Output_MWFRS_OpenMonoslope(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim clsMWFRSOpenCollectionClsMWFRSOpenMonoslope As New ClsMWFRSOpenCollection(Of ClsMWFRSOpenMonoslope)
        clsMWFRSOpenCollectionClsMWFRSOpenMonoslope.Add(ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 0 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenMonoslope.Add(ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 90 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenMonoslope.Add(ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 180 Deg")
        Return clsMWFRSOpenCollectionClsMWFRSOpenMonoslope.Generate_Output(Model3D)
    End Function
    Public Overridable Function Generate_Output_MWFRS_OpenPitched(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim clsMWFRSOpenCollectionClsMWFRSOpenPitched As New ClsMWFRSOpenCollection(Of ClsMWFRSOpenPitched)
        clsMWFRSOpenCollectionClsMWFRSOpenPitched.Add(ASCE.Standard.Building.OpenPitched, "Wind Dir 0 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenPitched.Add(ASCE.Standard.Building.OpenPitched, "Wind Dir 90 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenPitched.Add(ASCE.Standard.Building.OpenPitched, "Wind Dir 180 Deg")
        Return clsMWFRSOpenCollectionClsMWFRSOpenPitched.Generate_Output(Model3D)
    End Function
    Public Overridable Function Generate_Output_MWFRS_OpenTroughed(ByRef Model3D As ClsModel3D) As ClsOutput_Collection
        Dim clsMWFRSOpenCollectionClsMWFRSOpenTroughed As New ClsMWFRSOpenCollection(Of ClsMWFRSOpenTroughed)

        clsMWFRSOpenCollectionClsMWFRSOpenTroughed.Add(ASCE.Standard.Building.OpenTroughed, "Wind Dir 0 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenTroughed.Add(ASCE.Standard.Building.OpenTroughed, "Wind Dir 90 Deg")
        clsMWFRSOpenCollectionClsMWFRSOpenTroughed.Add(ASCE.Standard.Building.OpenTroughed, "Wind Dir 180 Deg")
        Return clsMWFRSOpenCollectionClsMWFRSOpenTroughed.Generate_Output(Model3D)

    End Function

    ''' <summary>
    ''' Chapter 27 Part 2: G normal to the ridge, the input block and slope, then directional cases.
    ''' Only "Enclosed" buildings get cases: normal to ridge, normal to eave for monoslope roofs,
    ''' and parallel to ridge. Open and L shaped buildings leave the collection empty.
    ''' </summary>
    Public Overridable Function Generate_Output_MWFRS_Ch27Pt2() As ClsOutput_Collection

        Dim Output As New ClsOutput_Collection
        Output.AddBlank()
        Output.Add(G("Normal to Ridge", 1).Output)
        Output.AddBlank()
        Output.AddHdr(0, "MWFRS Calculations per Ch 27 Pt 2", "Main Wind Force Resisting System (MWFRS) Calculations per Ch 27 Part 2:", "", "NEUTRAL", HorizontalAlignment.Center, , 12, HTMLFontStyle.Bold)
        Output.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center, 12, HTMLFontStyle.Normal)
        Output.AddBlank()
        Output.Add(InputEchoCh26(False, 0, Ref.Kz10.Ch27, True))
        Output.Add("Theta", "Slope of Roof", Building.Slope_Deg, "ENGLISH", Unit.Angular.Degrees.Places2)

        CheckOut.Add("Slope of Roof", Building.Slope_Deg)

        Dim MWFRSCh27Pt2Col As New ClsMWFRSCh27Pt2Col
        Select Case Building.BuildingType
            Case "Enclosed"
                MWFRSCh27Pt2Col.Add("MWFRS Wind Normal to Ridge", "Normal to Ridge", Building.Ht)
                If Building.RoofType = "Monoslope" Then
                    MWFRSCh27Pt2Col.Add("MWFRS Wind Normal to Eave", "Normal to Eave", Building.Ht)
                End If
                MWFRSCh27Pt2Col.Add("MWFRS Wind Parallel to Ridge", "Parallel to Ridge", Building.Ht)
            Case "Open", "L Shaped"
        End Select
        Output.Add(LoadFactor.Output)
        CheckOut.Add("LF", LF)
        Output.AddBlank()
        If Building.BuildingType <> "Open" Then
            Output.Add(MWFRSCh27Pt2Col.Generate_Output(Building.Panels, Model3D))
        End If
        Return Output
    End Function

    ''' <summary>
    ''' Chapter 28 Part 1: the input block (Chapter 28 rules, so the special Exposure B criterion is
    ''' in play), qh, optional parapet qp, edge dimension a and 2a, then the low-rise pressures from
    ''' MWFRSCh28Pt1.
    ''' </summary>
    Public Function Generate_Output_MWFRS_Ch28Pt1() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim Reference = Ref.Ch28.Pt1.Ref
        Output.AddHdr(0, "MWFRS Calculations per " & Reference, "Main Wind Force Resisting System (MWFRS) Calculations per " & Reference, "", "NEUTRAL", HorizontalAlignment.Center, , 12, HTMLFontStyle.Bold)
        Output.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center, 12, HTMLFontStyle.Normal)
        Output.AddBlank()

        Output.Add(InputEchoCh26(True, 0, Ref.Kz10.Ch28, True))

        Output.Add("Slope", "Slope of Roof", Building.Slope_Deg, "ENGLISH", Unit.Angular.Degrees.Places2)
        Output.Add(Qh(True))
        If Building.Parapet.IsParapet Then Output.Add(Qp(False))
        ' Calc_a is evaluated twice, once for the "a" value and once for its output. Both calls
        ' read the same building state, so they agree.
        Dim a = Calc_a().Value("a")
        Output.Add(Calc_a().Output)
        Output.Add("2a", "2 x a dimension used for E zones", 2 * a, "ENGLISH", Unit.Length.Ft_m_3places) 'pg C-12-1

        CheckOut.Add("Slope of Roof", Building.Slope_Deg)
        Output.AddBlank()
        Output.Add(MWFRSCh28Pt1.Generate_Output(Model3D))
        Output.AddBlank()
        Return Output.With()
    End Function

    ''' <summary>
    ''' Chapter 28 Part 2 simplified method: Kzt at the structure height, slope, LF, the Lambda
    ''' adjustment factor, a and 2a, then the MWFRSCh28Pt2 output.
    ''' </summary>
    Public Function Generate_Output_MWFRS_Ch28Pt2() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Dim Reference = Ref.Ch28.Pt2.Ref
        Output.AddHdr(0, "MWFRS Calculations per " & Reference, "Main Wind Force Resisting System (MWFRS) Calculations per " & Reference, "", "NEUTRAL", HorizontalAlignment.Center, , 12, HTMLFontStyle.Bold)
        Output.AddLine(ASCE.Standard.ASCE7StateDescription, , HorizontalAlignment.Center, 12, HTMLFontStyle.Normal)
        Output.AddImage(Ref.Ch28.Pt2.Image, 600)

        Output.Add(Kzt(Ht()))
        Output.Add("Slope", "Roof Slope", Building.Slope_Deg, "ENGLISH", Unit.Angular.Degrees.Places2)
        Output.Add(LoadFactor.Output)
        ' Passing Output makes the structure append its height work lines to this report.
        Dim h = Ht(Output)
        Dim ConstantA = "Adjustment factor for Ht and Exposure per " & Ref.Ch28.Pt2.Figure
        Output.Add("Lambda", ConstantA, MWFRSCh28Pt2.Lambda_AdjFactor, "ENGLISH", Unit.None.Places3)
        Dim a = Calc_a().Value("a") 'this may have also be called 2*a in certain eqns in ASCE hand calcs. pg C-12-1
        Output.Add(Calc_a().Output)
        Output.Add("2*a", "Parameter used for Zones", 2 * a, "ENGLISH", Unit.Length.Ft_m_3places)
        Output.AddBlank()
        CheckOut.Add("Kzt", Kzt(Ht))
        CheckOut.Add("LF", LF)
        CheckOut.Add("Roof Slope", Building.Slope_Deg)
        CheckOut.Add("Lambda", MWFRSCh28Pt2.Lambda_AdjFactor)
        CheckOut.Add("I", Calc_I())
        ' This method gives no parapet pressures, so a parapet only produces a red advisory in the
        ' report.
        If Building.Parapet.IsParapet Then
            Output.AddLine("A Parapet was specified, but " & Reference & " provides no guidance on MWFRS pressures on", Colors.Red)
            Output.AddLine("a parapet.  Recommend changing to one of the other MWFRS methods to evaluate the Parapet.", Colors.Red)
            Output.AddBlank()
        End If
        Output.Add(MWFRSCh28Pt2.Generate_Output(Model3D))
        Return Output
    End Function

    ''' <summary>
    ''' Chapter 29 "other structures" entry point. It returns Nothing rather than an empty
    ''' collection when no MWFRS method is selected.
    ''' </summary>
    Public Function Generate_Output_MWFRS_Ch29() As ClsOutput_Collection

        If MWFRSType = "None" Then
            Return Nothing
        End If

        Dim output As New ClsOutput_Collection From {MWFRSOutputOther()}
        Return output

    End Function

    ''' <summary>
    ''' Common Chapter 29 layout: header, the input block at the structure height, G, then a
    ''' structure-specific calculation chosen by the current structure name. Unlisted names end
    ''' after G.
    ''' </summary>
    Private Function MWFRSOutputOther() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        If Structures.CurrentItem.Name Is "Solar Panels on Roof" Then
            Output.Add(Building.InputEcho())
            Output.AddBlank()
            Output.Add(G("").Output) 'this fix was because the G for 29.4-5 was not showing up on the roof top panels while running tornado.
            Output.AddBlank()
        End If
        Dim Reference = Ref.Ch29.Other.Ref
        Output.AddHdr(0, $"MWFRS {ASCE.Standard.WindLoadType} Other per " & Reference, $"Main Wind Force Resisting System (MWFRS)  {ASCE.Standard.WindLoadType} Calculations for {Structures.CurrentItem.Name} per {Reference}", "", "NEUTRAL", HorizontalAlignment.Center, , 12, HTMLFontStyle.Bold)
        Output.AddBlank()
        Dim Elevation = Ht()
        ' Ch29specialExposureBCriteria is passed as the IsCh28 flag, so it decides whether the
        ' flat 0.7 Exposure B Kz applies.
        Output.Add(InputEchoCh26(Ch29specialExposureBCriteria, Elevation, Ref.Kz10.Ch29, True))
        Output.AddBlank()
        Output.Add(G("").Output)
        Output.AddBlank()

        CheckOut.Add($"{ASCE.Standard.Tornado()}h", Elevation)

        Select Case Structures.CurrentItem.Name
            Case "Solid Sign", "Freestanding Wall"
                Output.Add(MWFRSSolidSignOutput())
            Case "Chimney"
                Dim chimney = DirectCast(Structures.CurrentItem, ClsChimney_Collection)
                Output.Add(chimney.Calculations)
            Case "Rooftop Equipment"
                Dim mWFRSRoofEquip As New ClsMWFRSRoofEquip(DirectCast(Structures.CurrentItem, ClsRoofEquip))
                Output.Add(mWFRSRoofEquip.Generate_Output)
            Case "Open Sign"
                Dim openSign As New ClsMWFRSOpenSign(DirectCast(Structures.CurrentItem, ClsOpenSign))
                Output.Add(openSign.Generate_Output)
            Case "Single Plane Open Frame"
                Dim openSign As New ClsMWFRSOpenSign(DirectCast(Structures.CurrentItem, ClsOpenSign))
                Output.Add(openSign.Generate_Output)
            Case "Trussed Tower"
                Dim tower As New ClsMWFRSTower(DirectCast(Structures.CurrentItem, ClsTower_Collection))
                Output.Add(tower.Generate_Output)
            Case "Bin", "Tank", "Silo"
                Output.Add(MWFRSBin())
            Case "Solar Panels on Roof"
                Output.Add(MWFRSSolarRoof())
            Case "Solar Panels on Ground"
                Output.Add(MWFRSSolarGround())
        End Select

        Return Output.With()
    End Function

    ''' <summary>
    ''' Structure-specific Chapter 29 calculations are Overridable so each edition can substitute
    ''' its own class. The solar versions return empty collections here.
    ''' </summary>
    Protected Overridable Function MWFRSBin() As ClsOutput_Collection
        Dim Bin716 As New A716_MWFRS_Bin(DirectCast(Structures.CurrentItem, ClsBin))
        Return Bin716.Generate_Output()
    End Function

    Protected Overridable Function MWFRSSolidSignOutput() As ClsOutput_Collection
        Dim SolidSign As ClsMWFRSSolidSignBase = MWFRSSolidSign
        SolidSign.SetAll(DirectCast(Structures.CurrentItem, ClsSolidSign))
        Return SolidSign.Generate_Output
    End Function

    Protected Overridable Function MWFRSSolarRoof() As ClsOutput_Collection
        Return New ClsOutput_Collection
    End Function

    Protected Overridable Function MWFRSSolarGround() As ClsOutput_Collection
        Return New ClsOutput_Collection
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Velocity pressure constant. At sea level it is 0.00256. With an altitude it is
    ''' 0.5•(AirDens/32.2)•(5280/3600)², using 32.2 ft/s² and the mph to ft/s conversion. For
    ''' example, AirDens 0.0765 gives 0.5•0.002376•2.151 ≈ 0.00256.
    ''' </summary>
    Public Function Calc_Const() As Parameter Implements IWindStandard.Calc_Const
        Dim AirDens = ASCE.Settings.AirDens()
        Dim Const05 = If(ASCE.Settings.AltAboveSea > 0, 0.5 * (AirDens / 32.2) * ((5280 / 3600) ^ 2), 0.00256)
        Dim Output As New ClsOutput_Collection
        If ASCE.Settings.AltAboveSea > 0 Then
            Output.Add("AirDens", "Alt above sea level entered, Air density per Table C27.3-2", AirDens, "ENGLISH", Unit.Density.Pcf_kcm_4places)
            If UnitsGlobal = "ENGLISH" Then
                Return New Parameter(Const05, "Const", $"Velocity Press Const: 0.5•[AirDens/32.2]•{Html.Subscript("[5280/3600]", "2")}", Unit.None.Places5) With {.OutputPre = Output}
            Else
                Return New Parameter(Const05, "Const", "Const used for velocity pressure: 0.5*[AirDens]", Unit.None.Places4) With {.OutputPre = Output}
            End If
        Else
            Return New Parameter(Const05, "Const", "Constant based upon sea level", Unit.None.Places4)
        End If
    End Function

    Public Overridable Sub Calc_IOutput(Output As ClsOutput_Collection)

    End Sub


    ''' <summary>
    ''' Importance factor hook. The base returns 0, and it is a multiplier in qz, so Qz and Qz1 give
    ''' 0 unless a derived standard overrides Calc_I.
    ''' </summary>
    Public Overridable Function Calc_I(Optional Output As ClsOutput_Collection = Nothing) As Double Implements IWindStandard.Calc_I
        Return 0
    End Function

    Protected Overridable Function VeffOutput() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Return Output
    End Function
    ''' <summary>
    ''' ASD speeds are scaled by √0.6. For example, V = 115 gives about 89.1. Strength basis returns
    ''' V unchanged.
    ''' </summary>
    Public Overridable Function Veff() As Double
        Return If(ASCE.Settings.WindBasis = "ASD", V * Sqrt(3 / 5), V)
    End Function


#Region " Velocity Pressures"

    ''' <summary>
    ''' qh is qz at the mean height: useQh is True and the elevation is 0.
    ''' </summary>
    Public Function Qh(Optional IsCh28 As Boolean = False) As Parameter Implements IWindStandard.Qh
        Return Qz(True, 0, IsCh28)
    End Function

    Public Function Qh1(Optional IsCh28 As Boolean = False) As Parameter Implements IWindStandard.Qh1
        Return Qz1(True, 0, IsCh28)
    End Function

    ''' <summary>
    ''' Parapet velocity pressure evaluated at the parapet height and labelled q with subscript p.
    ''' </summary>
    Public Function Qp(IsCh28 As Boolean) As Parameter Implements IWindStandard.Qp
        Return Qz(False, Building.HtParapet, IsCh28, Html.Subscript("q", "p"))
    End Function

    ''' <summary>
    ''' Velocity pressure qz = Const•Kz•Kzt•Kd•I•V²•LF. Under tornado loads QzT is used instead. The
    ''' label becomes qh when useQh is set or the elevation is zero. Heightv is the elevation when
    ''' it is positive and not overridden by useQh, and the structure height otherwise.
    ''' </summary>
    Public Overridable Function Qz(Optional useQh As Boolean = False, Optional elev As Double = 0, Optional specialExposureBCriteria As Boolean = False, Optional qzvar As String = "") As Parameter Implements IWindStandard.Qz
        If ASCE?.Standard.UseTornadoLoads Then Return QzT(useQh, elev, qzvar)

        Dim z = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")
        Dim qzuse = If(IsBlank(qzvar), Html.Subscript("q", z), qzvar) 'qh used for all subt values for Cc and Cp
        Dim Heightv = If(Not useQh AndAlso elev > 0, elev, Ht)

        Dim KzPar = Kz(False, specialExposureBCriteria, Heightv, If(useQh, Html.Subscript("K", "h"), Html.Subscript("K", "z")))
        ' Worked example: Const 0.00256, Kz 0.85, Kzt 1, Kd 0.85, I 1, V 115 and LF 1 give
        ' 0.00256•0.7225•13225 ≈ 24.5 psf. Kd is always the C&C form (IsCC True) here.
        Dim qzval = Calc_Const() * KzPar * Kzt(Heightv) * Kd(True) * Calc_I() * (V ^ 2) * LF()
        ' In metric the displayed constant is rescaled by 0.613/0.00256, so the sea-level value
        ' prints as 0.613. The computed value itself stays in psf.
        Dim Equation = $"{If(UnitsGlobal = "ENGLISH", Unit.None.Places5.SendStrToForm(Calc_Const.Value, False, False), Unit.None.Places3.SendStrToForm(Calc_Const.Value * 0.613 / 0.00256, False, False))}•{KzPar}•{Kzt(0)}•{Kd()}•V{Html.Superscript("2")}•I•LF{Ref.Ch26.Qz.Subscript}"
        Return New Parameter(qzval, qzuse, Equation, Unit.WindPress.Psf_KPa)

    End Function

    ''' <summary>
    ''' Same product as Qz but returned as a WindPress with a psf default, so callers can convert
    ''' units. It has no tornado branch.
    ''' </summary>
    Public Overridable Function Qz1(useQh As Boolean, elev As Double, specialExposureBCriteria As Boolean, Optional qzvar As String = "") As WindPress Implements IWindStandard.Qz1
        'returns a unit so that it can be converted to any other unit 'see Sub BuildCPPQzTable below.
        Dim z = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")
        Dim qzuse As String = If(IsBlank(qzvar), Html.Subscript("q", z), qzvar) 'qh used for all subt values for Cc and Cp
        Dim Heightv = If(Not useQh AndAlso elev > 0, elev, Ht)
        Dim KzPar = Kz(False, specialExposureBCriteria, Heightv, If(useQh, Html.Subscript("K", "h"), Html.Subscript("K", "z")))
        Dim qzval = Calc_Const() * KzPar * Kzt(Heightv) * Kd(True) * Calc_I() * (V ^ 2) * LF()
        Dim Equation = $"{Unit.None.Places5.SendStrToForm(Calc_Const.Value, False, False)}•{KzPar}•{Kzt(0)}•{Kd()}•V{Html.Superscript("2")}•I•LF {Ref.Ch26.Qz.Subscript}"
        Return New WindPress(Me, qzuse, Equation) With {.SetDefaultValue = WindPress.From.Psf(qzval)}
    End Function

    'Tornado Subs have no dependence upon exposure or County.  Not called directly, always takes a 1D (not 3D) velocity profile
    Public Overridable Function QzT(useQhT As Boolean, elev As Double, Optional qzvar As String = "") As Parameter Implements IWindStandard.QzT
        ' Tornado velocity pressure: Const•Kztor•Ke•VT²•LF. It uses neither exposure nor Kd, and
        ' it relies on a derived Kztor, because the base returns Nothing.
        Dim z = If(useQhT Or IsMatch(elev, 0, 0.01), "hT", "zT")

        Dim qzuse = If(IsBlank(qzvar), Html.Subscript("q", z), qzvar) 'qh used for all subt values for Cc and Cp

        Dim Heightv = If(Not useQhT AndAlso elev > 0, elev, Ht)
        Dim KztorPar = Kztor(useQhT, Heightv)
        Dim qzval = Calc_Const() * KztorPar * Ke() * (VT ^ 2) * LF()

        Dim Equation = $"{Unit.None.Places5.SendStrToForm(Calc_Const.Value, False, False)}•{KztorPar}•{Ke()}•{VtParam}{Html.Superscript("2")}*LF {Ref.Ch32.QzT.Subscript}"
        Return New Parameter(qzval, qzuse, Equation, Unit.WindPress.Psf_KPa)
    End Function

#Region " Internal Velocity Pressures"

    ''' <summary>
    ''' Positive internal velocity pressure. Enclosed, L shaped and partially open buildings use qh.
    ''' Partially enclosed buildings use qz at the highest opening when Z_internal is positive, and
    ''' qz at the structure height otherwise. Any other type returns 0 with blank labels.
    ''' </summary>
    Public Overridable Function Qi_pos() As Parameter Implements IWindStandard.Qi_pos
        Try
            Dim qi As Double
            Dim qiuse = Html.Subscript("q", "ip")
            Dim GCpisub = Html.Subscript("GC", "pi")
            Dim qhsub = Html.Subscript("q", "h")
            Select Case Building.BuildingType
                Case "Enclosed", "L Shaped", "Partially Open"
                    qi = CDbl(Qh(False))
                    Return New Parameter(qi, qiuse, $"For +{GCpisub} use {qhsub}", Unit.WindPress.Psf_KPa)
                Case "Partially Enclosed"
                    'We calculate per 27.4-3
                    Dim zisub = Html.Subscript("z", "i")
                    Dim Output As ClsOutput_Collection
                    If ASCE.Settings.Z_internal > 0 Then
                        qi = CDbl(Qz(False, ASCE.Settings.Z_internal, False))
                        Output = New ClsOutput_Collection From {{zisub, "Level of highest opening in building", ASCE.Settings.Z_internal, "ENGLISH", Unit.Elevation.Flex3}}
                        Dim EquationStr = $"Positive Internal Pressure: ({Html.Subscript("q", "z")} at {zisub})•LF"
                        Return New Parameter(qi, qiuse, EquationStr, Unit.WindPress.Psf_KPa) With {.OutputPre = Output}
                    Else
                        qi = CDbl(Qz(False, Ht(), False))
                        Dim EquationStr = $"Positive Internal Pressure: {Html.Subscript("q", "h")}"
                        Return New Parameter(qi, qiuse, EquationStr, Unit.WindPress.Psf_KPa)
                    End If

                Case Else 'i.e.: open, 
                    Return New Parameter(0, "", "", Unit.WindPress.Psf_KPa)
            End Select
        Catch ex As Exception
            Throw
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Negative internal pressure always uses qh for the enclosed family, partially enclosed
    ''' included, and 0 for any other type.
    ''' </summary>
    Public Overridable Function Qi_neg() As Parameter Implements IWindStandard.Qi_neg
        Select Case Building.BuildingType
            Case "Enclosed", "L Shaped", "Partially Enclosed", "Partially Open"
                Return New Parameter(Qh(False).Value, Html.Subscript("q", "in"), "Negative Internal Pressure: " & Html.Subscript("q", "h"), Unit.WindPress.Psf_KPa)
            Case Else 'i.e.: open,
                Return New Parameter(0, Html.Subscript("q", "in"), "Negative Internal Pressure: 0", Unit.WindPress.Psf_KPa)
        End Select
    End Function


    ''' <summary>
    ''' WindPress form of the internal pressure that follows the same rules as Qi_pos. The symbol
    ''' ends in "n" or "p" from UseNegativeGCpi, while the value is the same for both.
    ''' </summary>
    Public Overridable ReadOnly Property qi(IsWindwardWall As Boolean, UseNegativeGCpi As Boolean) As WindPress Implements IWindStandard.qi
        Get
            Try
                Dim qiVal As Double
                Dim qiuse = Html.Subscript("q", $"i{If(UseNegativeGCpi, "n", "p")}")
                Dim GCpisub = Html.Subscript("GC", "pi")
                Dim qhsub = Html.Subscript("q", "h")
                Select Case Building.BuildingType
                    Case "Enclosed", "L Shaped", "Partially Open"
                        qiVal = CDbl(Qh(False))
                        Return New WindPress(Me, qiuse, $"Use {qhsub}", "") With {.SetDefaultPsfKPa = True, .SetDefaultValue = WindPress.From.Psf(qiVal)}
                    Case "Partially Enclosed"
                        'We calculate per 27.4-3
                        Dim zisub = Html.Subscript("z", "i")
                        Dim Output As ClsOutput_Collection
                        If ASCE.Settings.Z_internal > 0 Then
                            qiVal = CDbl(Qz(False, ASCE.Settings.Z_internal, False))
                            Output = New ClsOutput_Collection From {{zisub, "Level of highest opening in building", ASCE.Settings.Z_internal, "ENGLISH", Unit.Elevation.Flex3}}
                            Dim qzipartallydesc = Html.Subscript("q", zisub)
                            Return New WindPress(Me, qiuse, $"Use {qzipartallydesc}", "") With {.OutputPre = Output, .SetDefaultPsfKPa = True, .SetDefaultValue = WindPress.From.Psf(qiVal)}
                        Else
                            qiVal = CDbl(Qz(False, Ht(), False))
                            Return New WindPress(Me, qiuse, $"Use {qhsub}", "") With {.SetDefaultPsfKPa = True, .SetDefaultValue = WindPress.From.Psf(qiVal)}
                        End If

                    Case Else 'i.e.: open, 
                        Return New WindPress(Me, "", "", "") With {.SetDefaultPsfKPa = True, .SetDefaultValue = WindPress.From.Psf(0)}
                End Select
            Catch ex As Exception
                Throw
            End Try

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Default minimum pressures are 8 for roofs and 16 for walls, times LF. For example, ASD gives
    ''' 4.8 and 9.6. A user-specified Pmin is returned as entered, without LF.
    ''' </summary>
    Public Overridable Function MinimumPressure(Optional IsRoof As Boolean = False) As Double Implements IWindStandard.MinimumPressure
        If Not ASCE.Settings.OverridePmin Then
            Return If(IsRoof, 8, 16) * LF()
        Else
            Return CDbl(ASCE.Settings.Pmin.Psf)
        End If
    End Function

    Public Function MinimumPressMWFRS_String(isRoof As Boolean) As String
        Dim Press = Unit.WindPress.Psf_KPa.SendStrToForm(MinimumPressure(isRoof))
        If ASCE.Settings.OverridePmin Then
            Return "• Minimum Pressure Specified by User shall be no less than " & Press & " (Incl LF) applied to Walls"
        Else
            Return "• Minimum Pressure: " & Ref.Ch26.MinPress & " no less than " & Press & " (Incl LF) applied to Walls"
        End If
    End Function


    Private Function MinimumPressMWFRS(IsRoof As Boolean) As Parameter Implements IWindStandard.MinimumPressMWFRS
        Dim Press = Unit.WindPress.Psf_KPa.SendStrToForm(MinimumPressure(IsRoof))
        Dim RoofWall = If(IsRoof, "Roof", "Wall")
        If ASCE.Settings.OverridePmin Then
            Return New Parameter("User Specified", $"MWFRS Min {RoofWall} Pressure = {Press}", MinimumPressure(IsRoof), Unit.WindPress.Psf_Pa)
        Else
            Return New Parameter(Ref.Ch26.MinPress, $"MWFRS Min {RoofWall} Pressure = {Press}", MinimumPressure(IsRoof), Unit.WindPress.Psf_Pa)
        End If
    End Function
    Private Function MinimumPressCC() As Parameter Implements IWindStandard.MinimumPressCC
        Dim Press = Unit.WindPress.Psf_KPa.SendStrToForm(MinimumPressure(False))
        If ASCE.Settings.OverridePmin Then
            Return New Parameter("User Specified", $"C&C Min Pressure = {Press}", MinimumPressure(False), Unit.WindPress.Psf_Pa)
        Else
            Return New Parameter(Ref.Ch30.MinPress, $"C&C Min Pressure = {Press}", MinimumPressure(False), Unit.WindPress.Psf_Pa)
        End If
    End Function

    ''' <summary>
    ''' Sign convention note for reports: positive acts toward the surface and negative acts away
    ''' from it.
    ''' </summary>
    Public Function PressureSignConvention() As IEnumerable(Of Parameter) Implements IWindStandard.PressureSignConvention
        Return {New Parameter("+Press", "Pressure Acting Toward Surface"), New Parameter("-Press", "Pressure Acting Away from Surface")}
    End Function

    ''' <summary>
    ''' MWFRS design pressure p = qh•G•Cp − qi•GCpi. GCpi keeps its sign, so with qh 20, G 0.85, Cp
    ''' 0.8, qi 20 and GCpi −0.18, p = 13.6 + 3.6 = 17.2. Overrides replace the GCpi value or the
    ''' whole G parameter.
    ''' </summary>
    Public Overridable Function Proof(PStr As String, Cp As Parameter, NegativeGCPi As Boolean, OverrideGCpi As Object, OverrideG As Parameter) As Parameter Implements IWindStandard.Proof
        Dim QhParam = Qh(False)
        Dim qi = If(NegativeGCPi, Qi_neg(), Qi_pos())
        Dim GcpiParam = ASCE.Standard.GCpi(NegativeGCPi, True)
        If OverrideGCpi IsNot Nothing Then GcpiParam.Value = ZalsaDex.Extensions.ConvertToDouble(OverrideGCpi)
        Dim GParam = If(OverrideG Is Nothing, G(), OverrideG)

        Dim Param = QhParam * GParam * Cp - qi * GcpiParam

        Return New Parameter(Param,
                             PStr,
                             $"{QhParam}•{GParam}•{Cp}-{qi}•{GcpiParam} {Ref.Ch27.Pt1.Equation.Subscript}",
                             Unit.WindPress.Psf_KPa)

    End Function

    ''' <summary>
    ''' per 30.6-1 
    ''' </summary>
    ''' <param name="GCp"></param>
    ''' <param name="NegativeGCpi"></param>
    ''' <returns></returns>
    ''' <remarks>This is located in Base Functions because both Ch6 and Ch30 require the same calcs.</remarks>
    Public Overridable Function PressureCCBin(GCp As Parameter, NegativeGCpi As Boolean, Optional OverrideGCPI As Object = Nothing, Optional Zone As String = "") As Parameter 'NOTE:  NEW 11-18-2013 to get answers to match 2005
        'This function is very similar to that in Chimney.vb (used for all MWFRS items).
        'p = qh(GCp-GCpi) per 6.5-15 '
        Dim qh = Qz(True, 0, False)
        ' C&C pressure p = qh•(GCp − GCpi). For example, qh 20, GCp −1.0 and GCpi +0.18 give
        ' −23.6. An override replaces only the GCpi value. The symbol becomes pT under tornado
        ' loads.
        Dim GCpi = Me.GCpi(NegativeGCpi, True)
        If OverrideGCPI IsNot Nothing Then GCpi.Value = Convert.ToDouble(OverrideGCPI)

        Dim EqSub = If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.CCBin.Equation, Ref.Ch30.Bin.Equation)
        Dim ParamDesc = If(ASCE.Standard.UseTornadoLoads, Html.Subscript("p", "T"), "p")
        Return New Parameter(qh * (GCp - GCpi), ParamDesc, $"{qh}•[{GCp}-{GCpi}]  {EqSub.Subscript}", Unit.WindPress.Psf_KPa) 'note this is used for ASCE 7-02,-05,-10, whereas  the CCAnalysis function is not used for ASCE 7-93,-95,-98. 
    End Function

#End Region
#Region "Forces & Pressures"

    ''' <summary>
    ''' Force F = qz•G•Cf•Af•column count, with qz at the given elevation and G from the standard
    ''' with no wind direction. Empty Cfstr or Afstr labels drop the separator, and the description
    ''' then reads "Pressure" instead of "Force".
    ''' </summary>
    Protected Overridable Function ForceOther(Elev As Double, Cf As Double, Af As Double, IsSolidSign As Boolean, Optional Fstr As String = "F", Optional Cfstr As String = Nothing, Optional Afstr As String = Nothing, Optional ColumnQty As Parameter = Nothing) As Parameter
        'This function is very similar to that in SolidSign.vb (used for all MWFRS items).
        'qz is based on 26.5 per sub on CalcElems
        'F (MWFRS) = qz1•G•Cf•1

        Dim CfstrI = If(Cfstr, Html.Subscript("C", "f"))
        Dim cfPpt = If(IsBlank(CfstrI) Or IsBlank(Afstr), "", "•")
        Dim AfstrI = If(Afstr Is Nothing, Html.Subscript("A", If(IsSolidSign, "s", "f")), Afstr)
        Dim ReferencType = If(IsSolidSign, Ref.Ch29.SolidSign.Equation, Ref.Ch29.Other.Equation)
        Dim qzParam = Qz(False, Elev, False)
        Dim ColumnMult = If(ColumnQty Is Nothing, "", "•")
        ' With no column quantity a unit multiplier of 1 is used and shown as an empty symbol.
        Dim ColumnSym = If(ColumnQty, New Parameter(1, "", "", Unit.Integer))

        Return New Parameter(qzParam * ASCE.Standard.G().Value * Cf * Af * ColumnSym, Fstr, $"Wind {If(IsBlank(Afstr), "Pressure", "Force")}: {qzParam}•G•{CfstrI}{cfPpt}{AfstrI}{ColumnMult}{ColumnSym}  {ReferencType.Subscript}", Unit.Force.Lb_N)
    End Function

    Private Function ForceOther_Interface(Elev As Double, Cf As Double, Af As Double, Optional IsSolidSign As Boolean = False, Optional Fstr As String = "F", Optional Cfstr As String = Nothing, Optional Afstr As String = Nothing, Optional ColumnQty As Parameter = Nothing) As Parameter Implements IWindStandard.ForceOther
        Return ForceOther(Elev, Cf, Af, IsSolidSign, Fstr, Cfstr, Afstr, ColumnQty)
    End Function

    ''' <summary>
    ''' Rooftop equipment force qh•GCr•A. IsUplift picks the vertical or lateral symbols and the
    ''' Chapter 29 or, for tornado loads, Chapter 32 equation reference.
    ''' </summary>
    Protected Overridable Function ForceRoofTopEquip(GCr As Double, A As Double, IsUplift As Boolean, Optional Fstr As String = Nothing, Optional GCrstr As String = Nothing, Optional Afstr As String = Nothing) As Parameter
        'This function is very similar to that in RoofTopEquip.vb & also is similar to ElemSub.CalcMWFRSRoofTopEquipUplift (used for all MWFRS items).
        'This code currently matches the PDF version of the hand calcs.

        Dim FSub = If(Fstr Is Nothing, Html.Subscript("F", If(IsUplift, "h", "v")), Fstr)
        Dim gcrSub = If(GCrstr Is Nothing, Html.Subscript("GC", "r"), GCrstr)
        Dim aSub = If(Afstr Is Nothing, Html.Subscript("A", If(IsUplift, "s", "f")), Afstr)
        Dim IsUpliftStr = If(IsUplift, "Uplift Force", "Lateral Force")
        Dim ReferenceType = If(IsUplift, If(MainMenuGlobal.ASCE.Standard.UseTornadoLoads, Ref.Ch32.RoofTopEquip.UpliftEqn, Ref.Ch29.RoofTopEquip.UpliftEqn), If(MainMenuGlobal.ASCE.Standard.UseTornadoLoads, Ref.Ch32.RoofTopEquip.LateralEqn, Ref.Ch29.RoofTopEquip.LateralEqn))
        Dim QhParam = Qh(False)
        Return New Parameter(QhParam * GCr * A, FSub, $"{IsUpliftStr}: {QhParam}•({gcrSub})•{aSub}  {ReferenceType.Subscript}", Unit.Force.Lb_N)
    End Function

    Private Function ForceRoofTopEquip_Interface(GCr As Double, A As Double, IsUplift As Boolean, Optional Fstr As String = Nothing, Optional GCrstr As String = Nothing, Optional Afstr As String = Nothing) As Parameter Implements IWindStandard.ForceRoofTopEquip
        Return ForceRoofTopEquip(GCr, A, IsUplift, Fstr, GCrstr, Afstr)
    End Function

    ''' <summary>
    ''' Solar panel pressure ±qh•GC for slopes of 0 to 7 degrees, otherwise ±qh•GC•γe•γa. Ge and Ga
    ''' default to 0, so the sloped branch returns 0 unless both are passed.
    ''' </summary>
    Protected Overridable Function PressSolar(UsePosqh As Boolean, GC As Double, IsSlope0to7 As Boolean, Optional Ge As Double = 0, Optional Ga As Double = 0, Optional Pstr As String = Nothing, Optional GCstr As String = Nothing, Optional Gestr As String = Nothing, Optional Gastr As String = Nothing) As Parameter
        'Based upon pg C-23-11 in the 2002 hand calcs

        Dim Psub = If(Pstr Is Nothing, "P", Pstr)
        Dim GCsub = If(GCstr Is Nothing, Html.Subscript("GC", If(IsSlope0to7, "rn", "p")), GCstr)
        Dim Gesub = If(Gestr Is Nothing, Html.Subscript("γ", "e"), Gestr)
        Dim GAsub = If(Gastr Is Nothing, Html.Subscript("γ", "a"), Gastr)
        Dim RefStr = If(IsSlope0to7, Ref.Ch29.Solar.Slope0to7Eqn, Ref.Ch29.Solar.Equation)

        Dim MultFac = If(UsePosqh, 1, -1)
        Dim MultFacStr = If(UsePosqh, "", "-")
        Dim QhParam = Qh(False)

        If IsSlope0to7 Then
            Return New Parameter(MultFac * QhParam * GC, Psub, $"Wind Pressure: {MultFacStr}{QhParam}•({GCsub})  {RefStr.Subscript}", Unit.Force.Lb_N)
        Else
            Return New Parameter(MultFac * Qh(False) * GC * Ge * Ga, Psub, $"Wind Pressure: {MultFacStr}{QhParam}•({GCsub})•{Gesub}•{GAsub}  {RefStr.Subscript}", Unit.Force.Lb_N)
        End If
    End Function

    Private Function PressSolar_Interface(UsePosqh As Boolean, GC As Double, IsSlope0to7 As Boolean, Optional Ge As Double = 0, Optional Ga As Double = 0, Optional Pstr As String = Nothing, Optional GCstr As String = Nothing, Optional Gestr As String = Nothing, Optional Gastr As String = Nothing) As Parameter Implements IWindStandard.PressSolar
        Return PressSolar(UsePosqh, GC, IsSlope0to7, Ge, Ga, Pstr, GCstr, Gestr, Gastr)
    End Function

    ''' <summary>
    ''' Parapet MWFRS pressure qp•GCp, with GCp 1.5 windward and −1.0 leeward. For example, qp 25
    ''' psf gives 37.5 and −25.
    ''' </summary>
    Protected Overridable Function PressParapetMWFRS(qp As WindPress, IsLeeward As Boolean, Optional ByVal PpParameter As String = Nothing) As WindPress
        Dim P = If(IsBlank(PpParameter), Html.Subscript("P", "p"), PpParameter)
        Dim ParapetRef = Ref.Ch27.Pt1.ParapetEqn
        Dim Place = If(IsLeeward, "Leeward", "Windward")
        Dim PlaceIn = Left(Place, 1).ToLower
        Dim GCp As New Dimensionless(Me, Html.Subscript("GC", $"pn{PlaceIn}"), $"Combined Net {Place} Pressure Coefficient") With {.SetDefaultValue = Dimensionless.From.Places3(If(IsLeeward, -1, 1.5))}
        Dim GCpOut As New ClsOutput_Collection From {GCp}
        Return New WindPress(Me, P, $"Parapet {Place} Pressure: {qp}•{GCp}  {ParapetRef.Subscript}") With {.SetDefaultValue = WindPress.From.Psf(qp.Psf * GCp.Places3), .OutputPre = GCpOut}
    End Function
    Private Function PressParapetMWFRS_Interface(qp As WindPress, IsLeeward As Boolean, Optional ByVal PpParameter As String = Nothing) As WindPress Implements IWindStandard.PressParapetMWFRS
        Return PressParapetMWFRS(qp, IsLeeward, PpParameter)
    End Function

    ''' <summary>
    ''' Round shape force coefficient chosen by D•√qz and h/D. Above 2.5 the values run 0.5 to 0.6
    ''' to 0.7, otherwise 0.7 to 0.8 to 1.2, interpolated linearly between h/D of 1, 7 and 25. For
    ''' example, h/D = 16 with D•√qz &gt; 2.5 falls halfway between 0.6 and 0.7, giving 0.65.
    ''' </summary>
    Public Function Calc_Shape_Factor_Round(OD As Double, Optional Ht1 As Double = 0, Optional Elev As Double = 0) As Double
        If Ht1.IsZero Then Ht1 = Ht()
        If Elev.IsZero Then Elev = Ht()

        Dim HtdivD = Ht1 / OD
        Dim qz = Me.Qz(False, Elev, False).Value
        Dim DqzSqrt = OD * (qz ^ 0.5)
        'I = 1.0 'no risk factor
        If DqzSqrt > 2.5 Then

            If HtdivD > 25 Then
                Return 0.7
            ElseIf HtdivD <= 25 And HtdivD > 7 Then
                Return Interpolate_LinLin(7, HtdivD, 25, 0.6, 0.7, True)
            Else
                Return Interpolate_LinLin(1, HtdivD, 7, 0.5, 0.6, True)
            End If
        Else

            If HtdivD > 25 Then
                Return 1.2
            ElseIf HtdivD <= 25 And HtdivD > 7 Then
                Return Interpolate_LinLin(7, HtdivD, 25, 0.8, 1.2, True)
            Else
                Return Interpolate_LinLin(1, HtdivD, 7, 0.7, 0.8, True)
            End If
        End If
    End Function

    ''' <summary>
    ''' Empty hooks that derived editions override to add roof output above 60 ft and vertical-force
    ''' output or checkout. Here they do nothing.
    ''' </summary>
    Public Overridable Sub RoofHGreaterThan60(Output As ClsOutput_Collection) Implements IWindStandard.RoofHGreaterThan60

    End Sub

    Public Overridable Sub FvOutput(Output As ClsOutput_Collection, Fv As Double) Implements IWindStandard.FvOutput

    End Sub
    Public Overridable Sub FvCheckOut(Wind_Direction As Object, GCr_v As Double, Fv As Double) Implements IWindStandard.FvCheckOut
    End Sub

#End Region

#End Region

#Region "Tornado Special Values & Subs"

    ''' <summary>
    ''' Backing field for the tornado speed, read directly by VtParam.
    ''' </summary>
    Protected _VT As Double

    ''' <summary>
    ''' Switches Kd, Kzt, Qz, GCpi, G and the labels to their tornado forms. The output generators
    ''' set it before each pass.
    ''' </summary>
    Public Property UseTornadoLoads As Boolean Implements IWindStandard.UseTornadoLoads
    ''' <summary>
    ''' Requires both the settings flag and the global tornado feature flag.
    ''' </summary>
    Public Function IsTornadoApplicable() As Boolean
        Return MainMenuGlobal.ASCE?.Settings.IsTornadoApplicable AndAlso Flags.Wind.Tornado
    End Function
    Public Overridable Property VT As Double Implements IWindStandard.VT
        Get
            Return _VT
        End Get
        Set(value As Double)
            ' Under a Demo license, unless the testing flag is set, any tornado speed is stored as
            ' 150.
            If Not Testing.DisableRunTimeMessagesForTesting AndAlso SecurityLibrary.LicenseLevel = "Demo" Then value = 150
            _VT = value

            ' The settings' VtHelp copy is kept equal to the new value before Validate runs, so
            ' validation works from the same tornado speed.
            If MainMenuGlobal.ASCE?.Settings?.VtHelp?.WindSpeed IsNot Nothing Then
                MainMenuGlobal.ASCE.Settings.VtHelp.WindSpeed = value 'required to make the settings vt and the Vt in 
            End If
            'TORNADOLOAD.CLS syn, becuase Validate function is set to punch the settings vt to 
            'the vt in tornadoload.cls.
            MainMenuGlobal.ASCE?.Settings?.Validate()
        End Set
    End Property
    Public Overridable ReadOnly Property VtParam As Parameter
        Get
            Return New Parameter(_VT, Html.Subscript("V", "T"), "Tornado Speed", Unit.Velocity.Mph_mPers)
        End Get
    End Property
    ''' <summary>
    ''' Tornado Kd hook. The base returns Nothing, so Kd returns Nothing under tornado loads unless
    ''' a derived standard overrides this.
    ''' </summary>
    Protected Overridable Function KdT(OriginalKd As Double, Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter
        Return Nothing
    End Function
    Private Function KdT_Interface(OriginalKd As Double, Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter Implements IWindStandard.KdT
        Return KdT(OriginalKd, IsCC, Zone)
    End Function

    ''' <summary>
    ''' Tornado Kz hook used by QzT. The base returns Nothing.
    ''' </summary>
    Public Overridable Function Kztor(Useh As Boolean, Optional Zoverride As Double = 0) As Parameter Implements IWindStandard.Kztor
        'NOTE:  We define this function vs. a property as the z parameter (Elevation) varies.
        'NOTE:  Usez is true for calculations at the mean height of the structure.  Else, estimate Kz based on Z
        'NOTE: formerly SmallKz
        'NOTE:  We add a base class function here so that the calls in Chimney.GenerateOutput (re: I1 and I2) can be the same as bldgs in tornado load formula as they are in regular 7-02 calcs.

        Return Nothing
    End Function

#End Region

#Region " Virtual Functions for new 7-10 Main Building Pressures"
    ''' <summary>
    ''' Tornado-specific coefficient hooks. Each returns Nothing here and must be overridden by
    ''' editions that support tornado loads.
    ''' </summary>
    Public Overridable Function KvT(IsRoof As Boolean, IsUplift As Boolean, IsCC As Boolean, Optional Zone As String = "", Optional IncludeUpDownDesignation As Boolean = False) As Parameter Implements IWindStandard.KvT
        Return Nothing
    End Function
    Public Overridable Function GCpiTd(Optional IsParapet As Boolean = False) As Parameter
        Return Nothing
    End Function
    Public Overridable Function GCpiTu(Optional IsParapet As Boolean = False) As Parameter
        Return Nothing
    End Function
    Public Overridable Function GCpit(IsUplift As Boolean, Optional IsParapet As Boolean = False) As Parameter Implements IWindStandard.GCpit
        Return Nothing
    End Function

#End Region

#Region "Class Wrappers for Flags & Settings"

    ''' <summary>
    ''' The base never requires tornado loads, so the second tornado pass in the Generate_Output
    ''' routines runs only in editions that override this.
    ''' </summary>
    Public Overridable Function AreTornadoLoadsRequired(Optional Output As ClsOutput_Collection = Nothing) As Boolean Implements IWindStandard.AreTornadoLoadsRequired
        Return False
    End Function

    ''' <summary>
    ''' Word inserted into headers: "Wind" normally and "Tornado" while UseTornadoLoads is set.
    ''' </summary>
    Public Function WindLoadType() As String Implements IWindStandard.WindLoadType
        Return If(Not UseTornadoLoads, "Wind", "Tornado")
    End Function

    ''' <summary>
    ''' Chooses between the wind and the tornado reference from the current standard's tornado flag
    ''' and returns it as subscript HTML.
    ''' </summary>
    Protected Function GetReference(WindReference As String, TornadoReference As String) As String
        'Use for regular referneces (not for the the 7-10 group.
        Return Html.Subscript(If(MainMenuGlobal.ASCE?.Standard.UseTornadoLoads, TornadoReference, WindReference))
    End Function

    ''' <summary>
    ''' True only when the current standard's short name is "ASCE 7-05" or "ASCE 7-10".
    ''' </summary>
    Public Function UseSpecialExposureBCriteria() As Boolean Implements IWindStandard.UseSpecialExposureBCriteria
        Return ASCE?.Standard.CodeNameShort.In("ASCE 7-05", "ASCE 7-10")
    End Function
#End Region

End Class
#End Region
