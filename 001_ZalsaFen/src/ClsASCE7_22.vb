' Implements the ASCE 7-22 wind standard as a subclass of the ASCE 7-16 implementation. It
' overrides the formulas that change and adds the Chapter 32 tornado path. The constructor maps
' structure-type names to output generators, sets default inputs, and rebuilds the list of MWFRS
' methods with their applicability criteria. Most pressure and force methods branch on
' UseTornadoLoads. The ordinary path builds qz from Kz and applies Kd, G or GC coefficients; the
' tornado path builds qzT from Kztor and applies KdT, KvT and the tornado internal coefficients
' instead. Each result is a Parameter or unit object that carries both the value and the formula
' text shown in the report.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports ZalsaDex.Extensions
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.PublicUnits.Unit
Imports ZalsaFen.A722_MWFRS_SolarGround
Imports ZalsaFen.ClsStructureTypesA710

#Region "ASCE 7-22"
''' <summary>
''' Serializable so the whole standard, including the collections and analysis objects built in the
''' constructor, can be persisted with the project.
''' </summary>
<Serializable>
Public Class ClsASCE7_22
    Inherits ClsASCE7_16

#Region " ASCE 7 Chapter 1 Constructor, declarations, etc. "


    ''' <summary>
    ''' Runs after the ClsASCE7_16 constructor, which VB calls implicitly first, so every assignment
    ''' here replaces what the base class set up.
    ''' </summary>
    Sub New()
        ' The exposure list is keyed by the code name, so the 7-22 set of exposure categories is
        ' loaded rather than the inherited one.
        Exposures = New ExposureTypes("ASCE 7-22")
        CodeNameDigits = "22"
        CodeNameShort = "ASCE 7-22"
        CodeNameLong = "ASCE 7-22"

        CodeDesc = "Minimum Design Loads for Buildings and Other Structures published in 2022. Most Common"
        TTip = MultiLine(
            {"The ASCE 7 'Minimum Design Loads for Buildings and Other Structures' published in 2022."})
        GridSelectItem = New GridSelectImageSettings With {
            .Text = CodeNameShort,
            .ToolTip = TTip,
            .ImageSource = "/Resources/General/Wizard/Standards/ASCE722.png"
        }

        ' Ch29 MWFRS output is assigned as the default generator, separately from the per-name
        ' entries registered below.
        Structures = New ClsStructureTypesA722 With {
            .GenerateLoadOutputDefault = AddressOf Generate_Output_MWFRS_Ch29
        }
        ' Entries are keyed by structure name. Several names share one generator: Silo and Tank
        ' reuse the bin output, and Chimney, Trussed Tower and Open Sign share the
        ' other-structures output.
        Structures.GenerateLoadOutputList("Building") = AddressOf Generate_Output_Building
        Structures.GenerateLoadOutputList("Canopy") = AddressOf Generate_Output_Canopy
        Structures.GenerateLoadOutputList("Bin") = AddressOf Generate_Output_Bin
        Structures.GenerateLoadOutputList("Silo") = AddressOf Generate_Output_Bin
        Structures.GenerateLoadOutputList("Tank") = AddressOf Generate_Output_Bin
        Structures.GenerateLoadOutputList("Chimney") = AddressOf Generate_Output_OtherMWFRS
        Structures.GenerateLoadOutputList("Trussed Tower") = AddressOf Generate_Output_OtherMWFRS
        Structures.GenerateLoadOutputList("Open Sign") = AddressOf Generate_Output_OtherMWFRS
        Structures.GenerateLoadOutputList("Roof Pavers") = AddressOf Generate_Output_RoofPavers

        ' Starting inputs for a new project: 150 basic speed, Exposure C, Risk Category III, with
        ' Ch29 pressures evaluated at Kh rather than at each height.
        V = 150
        Exposure = "C"
        Category = "III"
        Ch29UseKH = True
        Ch29specialExposureBCriteria = False

        ' Clear removes any methods the base constructor added, so the list ends up with exactly
        ' the four 7-22 entries in this order: None, Ch 27, Ch 28, Ch 29.
        MethodsMWFRS.Clear()
        MethodsMWFRS.Add(New ClsMethod With {
            .Name = "None",
            .ToolTip = "No analysis of the Main Wind Force Resisting System (MWFRS) will be performed",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection
                                           })

        ' Ch 27 is limited only by structure type, so any building qualifies for the directional
        ' procedure.
        Dim MethodCriteriaCh27 As ClsMethodCriteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building"}
                                                                         }
        Dim MethodCriteriaColCh27 = New ClsMethodCriteriaCollection From {
            MethodCriteriaCh27
                                                                         }
        MethodsMWFRS.Add(New ClsMethod With {
           .Name = "Ch 27",
           .ToolTip = "Chapter 27 Directional Procedure.  Applies to buildings of all heights, where it is necessary to separate applied wind loads onto the windward, leeward, and side walls of the building to properly assess the internal forces in the MWFRS members.",
           .MethodCriteriaCol = MethodCriteriaColCh27
                                        })

        ' Ch 28 also requires a listed enclosure and roof shape, no elevated building and no
        ' custom roof. Both height criteria apply: at most 60 and no more than the least
        ' horizontal dimension, which is why the second entry's number is unused.
        Dim MethodCriteriaCh28 As ClsMethodCriteria = New ClsMethodCriteria With {
            .Description = "Chapter 28 Criteria",
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "L Shaped", "Partially Enclosed", "Partially Open"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "L-Shaped"},
            .MustNotBeElevated = True,
            .MustNotBeCustomRoof = True,
            .HtCriteria = New ClsValueCriteriaCollection From {
                                                                  New ClsValueCriteria("<=", 60),
                                                                  New ClsValueCriteria("<= Least Horizontal Dimension", 0)
                                                              }
        }
        Dim MethodCriteriaColCh28 = New ClsMethodCriteriaCollection From {
            MethodCriteriaCh28
                                                                         }
        MethodsMWFRS.Add(New ClsMethod With {
           .Name = "Ch 28",
           .ToolTip = "Chapter 28 Envelope Procedure.  Applies to all low-rise buildings where it is necessary to separate applied wind loads on the windward, leeward, and side walls of the building to properly assess the internal forces in the MWFRS members.",
           .MethodCriteriaCol = MethodCriteriaColCh28
                                        })

        ' Ch 29 is restricted to non-building structure types; "Building" is absent, so buildings
        ' never qualify for it.
        Dim MethodCriteriaCh29 As ClsMethodCriteria = New ClsMethodCriteria With {
            .Description = "Chapter 29 Criteria",
            .ValidStructureTypes = {"Bin", "Chimney", "Open Sign", "Rooftop Equipment", "Silo", "Single Plane Open Frame", "Solar Panels on Roof", "Solar Panels on Ground", "Solid Sign", "Tank", "Trussed Tower", "Freestanding Wall"}
        }
        Dim MethodCriteriaColCh29 = New ClsMethodCriteriaCollection From {
            MethodCriteriaCh29
                                                                         }
        MethodsMWFRS.Add(New ClsMethod With {
           .Name = "Ch 29",
           .ToolTip = "Chapter 29 Other Structures.  Applies to other structures.",
           .MethodCriteriaCol = MethodCriteriaColCh29
                                        })

        ' The lookup by name only works after the Add calls above; moving this line earlier would
        ' find no "Ch 27" entry.
        MethodMWFRSDefault = MethodsMWFRS("Ch 27")

        MWFRSCh27Pt1Col = New A722_MWFRSCh27Pt1Col
        ' The Ch28 Part 1 analysis gets the figure resource, the two load-case names, and the zone
        ' labels for each case: eight for the first case and twelve for the second, including the
        ' end-zone "E" variants.
        MWFRSCh28Pt1 = New A722_MWFRSCh28Pt1(My.Resources.A710_Fig28_4_1, "LoadCaseA", "LoadCaseB", New List(Of String) From {"1", "2", "3", "4", "1E", "2E", "3E", "4E"}, New List(Of String) From {"1", "2", "3", "4", "5", "6", "1E", "2E", "3E", "4E", "5E", "6E"})
        ' The Ch28 Part 2 analysis gets its figure and the list of tabulated basic wind speeds, 85
        ' through 200.
        MWFRSCh28Pt2 = New ClsMWFRSCh28Pt2(My.Resources.A716_Fig28_5_1, New List(Of Double) From {85, 90, 95, 100, 105, 110, 115, 120, 125, 130, 140, 150, 160, 170, 180, 190, 200})
        MWFRSSolidSign = New A716_MWFRS_SolidSign
        ' CCAnalysis is the object whose BuildTables feeds both C&C output methods further down.
        CCAnalysis = New ClsA722_CC_Anal
    End Sub

#End Region

#Region " ASCE 7 Chapter 26 - Velocity Pressure Exposure Coefficients "

    ''' <summary>
    ''' Returns the velocity pressure exposure coefficient. It is a 7-22 power law with a 15 ft
    ''' floor and an optional Exposure B reduction, or the tornado coefficient when tornado loads
    ''' are on.
    ''' </summary>
    Public Overrides Function Kz(Optional ByVal useKh As Boolean = False, Optional ByVal specialExposureBCriteria As Boolean = False, Optional Z_AboveBldgBottom As Double = 0, Optional OverrideRefKzTable As String = "") As Parameter
        If UseTornadoLoads Then
            Return Kztor(useKh, Z_AboveBldgBottom)
        Else
            Dim zhstr As String
            If useKh Then
                zhstr = "h"
            Else
                zhstr = "z"
            End If

            Dim KzStr = Html.Subscript("K", zhstr)

            Dim QzhHt As Double
            If useKh Then
                ' Kh uses the structure's height above grade. A positive Z_AboveBldgBottom is
                ' measured from the building bottom, so Building.HtBldgBottom is added to reach
                ' height above grade; otherwise the standard's own height above grade is used.
                QzhHt = ASCE.Structure.HtAboveGrade.Feet
            ElseIf Z_AboveBldgBottom > 0 Then
                QzhHt = Z_AboveBldgBottom + Building.HtBldgBottom
            Else
                QzhHt = HtAboveGrade.Feet
            End If

            ' The override only changes the reference label printed after the formula, not the
            ' value.
            Dim _OverrideRefKzTable = If(IsBlank(OverrideRefKzTable), Ref.Ch26.Kz, OverrideRefKzTable)

            ' With the special criterion on, any Exposure B height below 30 ft gives the fixed
            ' 0.7. Exposure C or D at the same height falls through to the power law.
            If specialExposureBCriteria AndAlso Exposure = "B" AndAlso QzhHt < 30 Then
                Return New Parameter(0.7,
                                     KzStr, $"Since Exp B and z < 30 ft [9.1 m] use 0.7 {Html.Subscript(_OverrideRefKzTable)}",
                                     Unit.None.Places3)
            Else
                Dim Str As String = $"2/{Alpha()}"
                ' Below 15 ft the height is clamped to 15. For example, heights of 5 ft and 12 ft
                ' both give 2.41•(15/zg)^(2/α), so Kz is constant in that band.
                If QzhHt < 15 Then
                    Return New Parameter(2.41 * (15 / Zg()) ^ (2 / Alpha()),
                                         KzStr, $"2.41•(15/{Zg()}){Html.Superscript(Str)}  {Html.Subscript(_OverrideRefKzTable)}",
                                         Unit.None.Places3)
                Else
                    Return New Parameter(2.41 * (QzhHt / Zg()) ^ (2 / Alpha()),
                                         KzStr, $"2.41•(Z/{Zg()}){Html.Superscript(Str)}  {Html.Subscript(_OverrideRefKzTable)}",
                                         Unit.None.Places3)
                End If

            End If
        End If
    End Function

#End Region

#Region " ASCE 7 Chapter 26.10 - Velocity Pressure "

    ''' <summary>
    ''' Computes velocity pressure qz = 0.00256•Kz•Kzt•Ke•V²•LF at the requested height, or qzT when
    ''' tornado loads are on.
    ''' </summary>
    Public Overrides Function Qz(Optional useQh As Boolean = False, Optional elev As Double = 0, Optional specialExposureBCriteria As Boolean = False, Optional qzvar As String = "") As Parameter

        If UseTornadoLoads Then
            Return QzT(useQh, elev, qzvar)
        Else
            ' An elevation within 0.01 of zero is treated as "at h" for the symbol, matching the
            ' height choice below, which also falls back to Ht when elev is not positive.
            Dim zhstr = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")
            Dim qzStr = If(IsBlank(qzvar), Html.Subscript("q", zhstr), qzvar)

            Dim Height As Double = If(useQh = True, Ht(Nothing),
                                        If(elev > 0, elev, Ht(Nothing)))

            ' Height is passed as Z_AboveBldgBottom, so Kz adds the building bottom height to it
            ' when it is positive.
            Dim MyKz = Kz(useQh, specialExposureBCriteria, Height, "")
            Dim [Const] = If(UnitsGlobal = "ENGLISH", ".00256", ".613")

            ' The value is always computed with the English constant, so MyQz is in psf. Only the
            ' displayed constant follows UnitsGlobal, and the Psf_KPa unit handles display
            ' conversion.
            Dim MyQz As Double = 0.00256 * MyKz * Kzt(Height) * Ke() * V ^ 2 * LF()
            Dim Str As String = $"{[Const]}•{MyKz}•{Kzt(0)}•{Ke()}•V{Html.Superscript("2")}•LF{Ref.Ch26.Qz.Subscript()}"
            Return New Parameter(MyQz, qzStr, Str, Unit.WindPress.Psf_KPa)
        End If
    End Function

    ''' <summary>
    ''' Same calculation as Qz, but it returns a WindPress unit object whose default value is set in
    ''' psf. Callers that need unit-aware output use this form instead of a Parameter.
    ''' </summary>
    Public Overrides Function Qz1(ByVal useQh As Boolean, elev As Double, ByVal specialExposureBCriteria As Boolean, Optional qzvar As String = "") As Units.WindPress
        If UseTornadoLoads Then
            ' The tornado result is a Parameter; its symbol, description and psf value are copied
            ' into a new WindPress so both branches return the same type.
            Dim TornadoQz = QzT(useQh, elev, qzvar)
            Return New Units.WindPress(Me, TornadoQz.Parameter, TornadoQz.Description) With {
                .SetDefaultValue = Units.WindPress.From.Psf(TornadoQz.Value)
            }
        Else
            Dim zhstr = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")
            Dim qzStr = If(IsBlank(qzvar), Html.Subscript("q", zhstr), qzvar)

            Dim Height As Double = If(useQh = True, Ht(Nothing),
                                If(elev > 0, elev, Ht(Nothing)))

            Dim MyKz = Kz(useQh, specialExposureBCriteria, Height, "")
            Dim [Const] = If(UnitsGlobal = "ENGLISH", "0.00256", "0.613")

            Dim MyQz As Double = 0.00256 * MyKz * Kzt(Height) * Ke() * V ^ 2 * LF()
            Dim Str As String = $"{[Const]}•{MyKz}•{Kzt(0)}•{Ke()}•V{Html.Superscript("2")}*LF {Ref.Ch26.Qz.Subscript()}"
            Return New Units.WindPress(Me, qzStr, Str) With {
                .SetDefaultValue = Units.WindPress.From.Psf(MyQz)
            }
        End If
    End Function

#End Region

#Region " ASCE 7 Chapter 27 Wind Loads - Main Wind Force Resisting System "

    ''' <summary>
    ''' MWFRS design pressure for Chapter 27: p = qh•Kd•G•Cp − qi•Kd•GCpi. The tornado form is p =
    ''' qh•G•KdT•KvT•Cp − qi•GCpiT. NegativeGCPi selects both qi and the sign case of the internal
    ''' coefficient.
    ''' </summary>
    Public Overrides Function Proof(ByVal PStr As String,
                                    ByVal Cp As Parameter,
                                    ByVal NegativeGCPi As Boolean,
                                    ByVal OverrideGCpi As Object,
                                    ByVal OverrideG As Parameter) As Parameter
        Dim QhValue As Parameter = Qh(False)
        Dim qi As Parameter = If(NegativeGCPi, Qi_neg, Qi_pos)

        ' OverrideGCpi replaces only the numeric value; the symbol and description from the
        ' standard are kept. It may be any object convertible to a double.
        Dim GCpi As Parameter = ASCE.Standard.GCpi(NegativeGCPi, True)
        If OverrideGCpi IsNot Nothing Then
            GCpi.Value = ZalsaDex.Extensions.ConvertToDouble(OverrideGCpi)
        End If

        ' When no G is supplied, the gust factor is computed with its default arguments.
        Dim GValue As Parameter = If(OverrideG, G("", 1))
        Dim KdValue As Parameter = Kd(False, "")

        If UseTornadoLoads Then
            ' KdT receives the ordinary Kd so that structures without a tornado-specific value
            ' keep it; for a non-arched building with IsCC False it returns 0.8.
            Dim KdTValue As Parameter = KdT(KdValue.Value, False, "")
            ' IsRoof is fixed to True and IsUplift follows the sign of Cp, so the KvT factor is
            ' above 1 only for suction (negative Cp) cases.
            Dim KvT As Parameter = ASCE.Standard.KvT(True, Cp < 0, False, "", False)
            ' GCpit(True) returns the uplift coefficient and GCpit(False) the down one, hence the
            ' negation. For example, an enclosed building with NegativeGCPi True calls
            ' GCpit(False) → GCpiTd → −0.18.
            Dim GCpitstr As Parameter = ASCE?.Standard.GCpit(Not NegativeGCPi, False)
            Return New Parameter(QhValue * GValue * KdTValue * KvT * Cp - qi * GCpitstr, PStr,
                                 $"{QhValue}•{GValue}•{KdTValue}•{KvT}•{Cp}-{qi}•{GCpitstr} {Ref.Ch32.PressMWFRS.Subscript()}", Unit.WindPress.Psf_KPa)
        Else
            Return New Parameter(QhValue * KdValue * GValue * Cp - qi * KdValue * GCpi, PStr,
                            $"{QhValue}•{KdValue}•{GValue}•{Cp}-{qi}•{KdValue}•{GCpi} {Ref.Ch27.Pt1.Equation.Subscript()}", Unit.WindPress.Psf_KPa)
        End If
    End Function

#End Region

#Region " ASCE 7 Chapter 29.3 - Buildings - Components & Cladding "

    ''' <summary>
    ''' C&amp;C pressure for bins, silos and tanks at roof height h: p = qh•Kd•(GCp − GCpi). The
    ''' tornado form is p = qh•(KvT•Kd•GCp − GCpi).
    ''' </summary>
    Public Overrides Function PressureCCBin(GCp As Parameter, NegativeGCpi As Boolean, Optional OverrideGCPI As Object = Nothing, Optional Zone As String = "") As Parameter
        Dim qh As Parameter = Qz(True, 0, False, "")
        Dim GCpiValue As Parameter = GCpi(NegativeGCpi, True)
        If OverrideGCPI IsNot Nothing Then
            GCpiValue.Value = Convert.ToDouble(OverrideGCPI)
        End If

        Dim BinCCT = If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.CCBin.Equation, Ref.Ch30.Bin.Equation).Subscript
        Dim PressureSTR As String = If(ASCE.Standard.UseTornadoLoads, Html.Subscript("p", "T"), "p")

        If ASCE.Standard.UseTornadoLoads Then
            ' The sign of GCp is passed as IsRoof with IsUplift True, so the KvT factor from the
            ' bin rules applies only to negative GCp; positive GCp gets 1.
            Dim KvT = ASCE.Standard.KvT(GCp < 0, True, True, Zone, False)
            Return New Parameter(qh * (KvT * Kd(True, "") * GCp - GCpiValue),
                                PressureSTR, $"{qh}•{KvT}•{Kd(True, "")}•{GCp}-{GCpiValue}  {BinCCT}", Unit.WindPress.Psf_KPa)

        Else
            Return New Parameter(qh * Kd(True, "") * (GCp - GCpiValue), PressureSTR,
                            $"{qh}•{Kd(True, "")}•[{GCp}-{GCpiValue}]  {BinCCT}", Unit.WindPress.Psf_KPa)
        End If
    End Function

#End Region

#Region " ASCE 7 Chapter 27 Open Buildings - Enclosed or Partially Enclosed "


    ''' <summary>
    ''' Builds open monoslope roof output for three wind directions, 0, 90 and 180 degrees. Each
    ''' entry pairs the building's monoslope data with a direction label, and the collection
    ''' produces the combined output.
    ''' </summary>
    Public Overrides Function Generate_Output_MWFRS_OpenMonoslope(ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        ' Open monoslope
        Dim OpenMonoslopeCol As ClsMWFRSOpenCollection(Of A722_MWFRSOpenMonoslope) =
            New ClsMWFRSOpenCollection(Of A722_MWFRSOpenMonoslope) From {
                {ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 0 Deg"},
                {ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 90 Deg"},
                {ASCE.Standard.Building.OpenMonoSlope, "Wind Dir 180 Deg"}
            }
        Return OpenMonoslopeCol.Generate_Output(Model3D)

    End Function


    ''' <summary>
    ''' Pitched roofs are symmetric, so only the 0 and 90 degree directions are generated, unlike
    ''' monoslope.
    ''' </summary>
    Public Overrides Function Generate_Output_MWFRS_OpenPitched(ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        ' Open pitched
        Dim OpenPitchedCol As ClsMWFRSOpenCollection(Of A722_MWFRSOpenPitched) =
            New ClsMWFRSOpenCollection(Of A722_MWFRSOpenPitched) From {
                {ASCE.Standard.Building.OpenPitched, "Wind Dir 0 Deg"},
                {ASCE.Standard.Building.OpenPitched, "Wind Dir 90 Deg"}
            }
        Return OpenPitchedCol.Generate_Output(Model3D)

    End Function

    ''' <summary>
    ''' Troughed roofs likewise generate only 0 and 90 degree directions.
    ''' </summary>
    Public Overrides Function Generate_Output_MWFRS_OpenTroughed(ByRef Model3D As ClsModel3D) As ClsOutput_Collection

        ' Open troughed
        Dim OpenTroughedCol As ClsMWFRSOpenCollection(Of A722_MWFRSOpenTroughed) =
            New ClsMWFRSOpenCollection(Of A722_MWFRSOpenTroughed) From {
                {ASCE.Standard.Building.OpenTroughed, "Wind Dir 0 Deg"},
                {ASCE.Standard.Building.OpenTroughed, "Wind Dir 90 Deg"}
            }
        Return OpenTroughedCol.Generate_Output(Model3D)

    End Function

    ''' <summary>
    ''' Creates a transverse-frame analysis for the current building and one wind direction. The
    ''' same direction string is given to both the constructor and Generate_Output.
    ''' </summary>
    Public Overrides Function CalcTransverseFrame(Wind_Direction As String) As ClsOutput_Collection
        Dim MyMWFRSOpenTransverse As ClsMWFRSOpenTransverse = New ClsMWFRSOpenTransverse(Building, Wind_Direction)
        Return MyMWFRSOpenTransverse.Generate_Output(Wind_Direction)
    End Function

#End Region

#Region " ASCE 7 Chapter 29 Components & Cladding - Other Structures "

    ''' <summary>
    ''' Generate the Output for the Other Section for the Bin or Silo ASCE 7-22 Chapter 29
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Generate_Output_CC_Other() As ClsOutput_Collection
        ' Assigning to the function name sets the return value. The collection holds the single
        ' block of tables built by CCAnalysis.
        Generate_Output_CC_Other = New ClsOutput_Collection From {CCAnalysis.BuildTables}
    End Function

    ''' <summary>
    ''' Generate the Components and Cladding Output
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Generate_Output_CC() As ClsOutput_Collection

        ' Output is empty when C&C is switched off, or when there are no active locations and no
        ' summary is requested. Otherwise the analysis tables are built.
        If ASCE.CCSettings.CCType = "None" OrElse
            Not (CC.CCLocations.ActiveLocations.HasItems Or ASCE.CCSettings.CCSummary) Then
            Return New ClsOutput_Collection
        Else
            Return New ClsOutput_Collection From {CCAnalysis.BuildTables}
        End If
    End Function

    ''' <summary>
    ''' Each of these MWFRS overrides builds a fresh analysis object from Structures.CurrentItem, so
    ''' its results reflect the structure selected at call time.
    ''' </summary>
    Protected Overrides Function MWFRSBin() As ClsOutput_Collection
        Dim A722_MWFRS_Bin As New A722_MWFRS_Bin(Structures.CurrentItem)
        Return A722_MWFRS_Bin.Generate_Output
    End Function

    Protected Overrides Function MWFRSSolarRoof() As ClsOutput_Collection
        ' Calc_a(0).Value("a") supplies the edge distance "a" for the current building to the roof
        ' solar analysis.
        Return New A722_MWFRS_Solar(Structures.CurrentItem, Building, Calc_a(0).Value("a")).Generate_Output
    End Function

    Protected Overrides Function MWFRSSolarGround() As ClsOutput_Collection
        Return New A722_MWFRS_SolarGround(Structures.CurrentItem).Generate_Output
    End Function

    Protected Overrides Function MWFRSSolidSignOutput() As ClsOutput_Collection
        ' A new solid-sign analysis is created on each call and loaded with SetAll; the
        ' MWFRSSolidSign field set in the constructor is not used here.
        Dim SolidSignAnalysis As A722_MWFRS_SolidSign = New A722_MWFRS_SolidSign
        SolidSignAnalysis.SetAll(Structures.CurrentItem)
        Return SolidSignAnalysis.Generate_Output
    End Function


    ''' <summary>
    ''' Force on other structures, F = qz•Kd•G•Cf•Af, evaluated at elevation Elev. For solid signs
    ''' it is further multiplied by the column quantity. For example, qz 30 psf, Kd 0.85, G 0.85, Cf
    ''' 1.2 and Af 10 ft² give 30•0.85•0.85•1.2•10 = 260.1 lb.
    ''' </summary>
    Protected Overrides Function ForceOther(Elev As Double, Cf As Double, Af As Double,
                                            IsSolidSign As Boolean,
                                            Optional ByVal Fstr As String = "F",
                                            Optional ByVal Cfstr As String = Nothing,
                                            Optional ByVal Afstr As String = Nothing,
                                            Optional ColumnQty As Parameter = Nothing) As Parameter

        Dim CfLabel As String = If(Cfstr, Html.Subscript("C", "f"))
        ' The dot between the Cf and Af labels is printed only when both are non-blank. A blank
        ' Afstr also switches the description from "Force" to "Pressure".
        Dim MultiStr As String = If(IsBlank(CfLabel) Or IsBlank(Afstr), "", "•")
        Dim AfLabel = If(Afstr, Html.Subscript("A", If(IsSolidSign, "s", "f")))
        Dim CcStr As RefEntry = If(IsSolidSign, If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.SolidSignEqn, Ref.Ch29.SolidSign.Equation),
                                                If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.OtherStrucEqn, Ref.Ch29.Other.Equation))

        Dim qtyMultiStr = If(ColumnQty Is Nothing, "", "•")
        ' The multiplier is the column quantity only for solid signs with ColumnQty given; in
        ' every other case it is 1 and does not change the value.
        Dim ColQtyStr = If(IsSolidSign AndAlso ColumnQty IsNot Nothing, New Parameter(ColumnQty.Value, "•Qty", "", Unit.Integer), New Parameter(1, "", "", Unit.Integer))

        Dim QzValue As Parameter = Qz(False, Elev, False, "")
        Dim GValue As Parameter = G("", 1)
        Dim KdValue As Parameter = Kd(True, "")
        Dim F As Parameter = New Parameter(QzValue * KdValue * GValue * Cf * Af * ColQtyStr, Fstr,
                    $"Wind {If(IsBlank(Afstr),
                        "Pressure", "Force")}: {QzValue}•{KdValue}•{GValue}•{CfLabel}{MultiStr}{AfLabel}{qtyMultiStr}{ColQtyStr}  {CcStr.Subscript}", Unit.Force.Lb_N)

        Return F
    End Function

    ''' <summary>
    ''' Rooftop equipment force, F = qh•Kd•GCr•A, with qh taken at roof height. For example, qh 40
    ''' psf, Kd 0.85, GCr 1.5 and A 20 ft² give 40•0.85•1.5•20 = 1020 lb.
    ''' </summary>
    Protected Overrides Function ForceRoofTopEquip(GCr As Double, A As Double, IsUplift As Boolean,
                                                   Optional ByVal Fstr As String = Nothing,
                                                   Optional ByVal GCrstr As String = Nothing,
                                                   Optional ByVal Afstr As String = Nothing) As Parameter

        ' IsUplift picks the default subscripts of the force and area labels and the reference
        ' equation (uplift versus lateral); the numeric formula is the same for both.
        Dim FStr2 = If(Fstr, Html.Subscript("F", If(IsUplift, "h", "v")))


        Dim CfSTR As String = If(GCrstr, Html.Subscript("C", "f"))
        Dim AfLabel = If(Afstr, Html.Subscript("A", If(IsUplift, "s", "f")))
        Dim CcStr As RefEntry = If(
            IsUplift, If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.RoofTopEquip.UpliftEqn,
                                                        Ref.Ch29.RoofTopEquip.UpliftEqn), If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.RoofTopEquip.LateralEqn,
                                                                                             Ref.Ch29.RoofTopEquip.LateralEqn))

        Dim qz As Parameter = Qh(False)


        Dim F As Parameter = New Parameter(qz * ASCE.Standard.Kd(True, "") * GCr * A, FStr2,
                $"Wind Force: {qz}•{ASCE.Standard.Kd(True, "")}•({CfSTR})•{AfLabel}  {CcStr.Subscript}", Unit.Force.Lb_N)

        Return F
    End Function

    ''' <summary>
    ''' Calculate the Solar Panel Pressure for use on Roofs or Ground
    ''' </summary>
    ''' <param name="UsePosqh"></param>
    ''' <param name="GC"></param>
    ''' <param name="IsSlope0to7"></param>
    ''' <param name="Ge">Elevated Panels</param>
    ''' <param name="Ga">Overhang Shielding</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function PressSolar(UsePosqh As Boolean, GC As Double, IsSlope0to7 As Boolean, Optional Ge As Double = 0, Optional Ga As Double = 0,
                                            Optional ByVal Pstr As String = Nothing,
                                            Optional ByVal GCstr As String = Nothing,
                                            Optional ByVal Gestr As String = Nothing,
                                            Optional ByVal Gastr As String = Nothing) As Parameter
        ' Unset labels fall back to defaults, with the GC subscript depending on the slope branch.
        Dim Pstr2 = If(Pstr, "p")

        Dim GCStr2 = If(GCstr, Html.Subscript("GC", If(IsSlope0to7, "rn", "p")))
        Dim Gestr2 = If(Gestr, Html.Subscript("γ", "e"))
        Dim Gastr2 = If(Gastr, Html.Subscript("γ", "a"))

        ' usePos turns the result into a suction when UsePosqh is False, and Multi prints the
        ' matching minus sign in the formula.
        Dim usePos = If(UsePosqh, 1, -1)
        Dim Multi = If(UsePosqh, "", "-")

        Dim qrefstr As RefEntry = If(IsSlope0to7, If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.SolarRoof.Slope0to7Eqn,
                                                                                    Ref.Ch29.Solar.Slope0to7Eqn), If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.SolarRoof.Equation,
                                                                                                                     Ref.Ch29.Solar.Equation))
        Dim QhValue As Parameter = Qh(False)

        ' For panels on slopes of 0 to 7 the pressure is ±qh•Kd•GC. Otherwise it is also
        ' multiplied by Ge and Ga, which both default to 0; a caller of the sloped branch that
        ' omits them gets a zero pressure.
        If IsSlope0to7 Then
            Return New Parameter(usePos *
                                        QhValue * Kd(True, "").Value * GC, Pstr2,
                                        $"Wind Pressure: {Multi}{QhValue}•{Kd(True, "")}•{GCStr2}  {qrefstr.Subscript}", Unit.Force.Lb_N)
        Else
            Return New Parameter(usePos *
                                        QhValue * Kd(True, "").Value * GC * Ge * Ga, Pstr2,
                                            $"Wind Pressure: {Multi}{QhValue}•{Kd(True, "")}•{GCStr2}•{Gestr2}•{Gastr2}  {qrefstr.Subscript}", Unit.Force.Lb_N)
        End If
    End Function

    ''' <summary>
    ''' Parapet MWFRS pressure p = qp•Kd•GCpn, with GCpn +1.5 windward and −1.0 leeward. For
    ''' example, qp 30 psf and Kd 0.85 give 38.25 psf windward and −25.5 psf leeward.
    ''' </summary>
    Protected Overrides Function PressParapetMWFRS(qp As Units.WindPress, IsLeeward As Boolean, Optional PpParameter As String = Nothing) As Units.WindPress
        Dim Pp As String = If(IsBlank(PpParameter), Html.Subscript("P", "p"), PpParameter)
        Dim RefEqn = If(ASCE.Standard.UseTornadoLoads, Ref.Ch32.ParapetEqn,
                                                    Ref.Ch27.Pt1.ParapetEqn)
        Dim WinOrLeeward = If(IsLeeward, "Leeward", "Windward")
        ' The first letter of Windward or Leeward, lower-cased, becomes the w or l at the end of
        ' the coefficient subscript.
        Dim Leeward = Left(WinOrLeeward, 1).ToLower
        Dim GCpp = New Units.Dimensionless(Me, Html.Subscript("GC", $"pn{Leeward}"),
                                       $"Combined Net {WinOrLeeward} Pressure Coefficient") With {
            .SetDefaultValue = Units.Dimensionless.From.Places3(If(IsLeeward, -1, 1.5))
        }
        ' OutputPre lists the coefficient and Kd so they are printed ahead of the pressure in the
        ' report.
        Dim OutputPre = New ClsOutput_Collection From {GCpp, Kd(True, "")}
        Dim Pout As New Units.WindPress(Me, Pp,
                               $"Parapet {WinOrLeeward} Pressure: {qp}•{Kd(True, "")}•{GCpp}  {RefEqn.Subscript}") With {
            .SetDefaultValue = Units.WindPress.From.Psf(qp.Psf * Kd(True, "").Value * GCpp.Places3),
            .OutputPre = OutputPre
        }
        Return Pout
    End Function

#Region " ASCE 7 Chapter 32 Components & Cladding - Other Structures not listed in Chapter 30 "

    ''' <summary>
    ''' Tornado directionality factor. Only buildings whose roof is not arched or domed get their
    ''' own values; every other case returns the Kd passed in. For C&amp;C it is 1.0 for essential
    ''' facilities, 0.9 for zone "1'", and 0.75 otherwise. For MWFRS it is 0.8.
    ''' </summary>
    Protected Overrides Function KdT(OriginalKd As Double, Optional IsCC As Boolean = True, Optional Zone As String = "") As Parameter
        Dim KdTOut As Double

        Select Case [Structure].Name
            Case "Building"
                Select Case Building.CurrentRoofType.RoofTypeName
                    Case "Arched", "Domed"
                        KdTOut = OriginalKd
                    Case Else
                        If IsCC Then
                            If ASCE.Settings.EssentialFacility Then
                                KdTOut = 1
                            Else
                                ' The comparison is against the exact string "1'", so zone "1" or
                                ' any other label falls to 0.75.
                                If Zone = "1'" Then
                                    KdTOut = 0.9
                                Else
                                    KdTOut = 0.75
                                End If
                            End If
                        Else
                            KdTOut = 0.8
                        End If
                End Select
            Case Else
                KdTOut = OriginalKd
        End Select

        Return New Parameter(KdTOut, Html.Subscript("K", "dT"), $"Tornado Directionality {Ref.Ch32.Kdt.Subscript}", Unit.None.Places2)
    End Function

    ''' <summary>
    ''' Tornado exposure coefficient by height in feet: 1.0 up to 200, ((2820 − z)/2620)² up to 328,
    ''' and 0.9 above. At 200 the formula gives exactly 1.0; at 250 it gives (2570/2620)² ≈ 0.962;
    ''' at 328 it gives ≈ 0.905.
    ''' </summary>
    Public Overloads Overrides Function Kztor(Useh As Boolean, Optional Zoverride As Double = 0) As Parameter
        Dim EvalStr As String = Html.Subscript("K", If(Useh, "hTor", "zTor"))
        ' A Zoverride within 0.0001 of zero counts as "not given" and falls back to the height
        ' above grade, the same height used when Useh is True.
        Dim Ht As Double = If(Useh OrElse IsZero(Zoverride, 0.0001), ASCE.Standard.HtAboveGrade.Feet, Zoverride)
        Select Case Ht
            Case Is <= 200
                Return New Parameter(1, EvalStr, $"Tornado Exp Coeff {Ref.Ch32.KzTor.Subscript}", Unit.None.Places3)
            Case Is <= 328
                ' Only the label changes with UnitsGlobal; the value is always computed from the
                ' height in feet.
                Dim Str As String = If(UnitsGlobal = "ENGLISH", $"{Html.Superscript("[(2820-z)/2620]", "2")}",
                                                            $"{Html.Superscript("[(861-z)/800]", "2")}")
                Return New Parameter(((2820 - Ht) / 2620) ^ 2,
                            EvalStr, $"Tornado Exp Coeff: {Str}{Ref.Ch32.KzTor.Subscript}", Unit.None.Places3)
            Case Else
                Return New Parameter(0.9, EvalStr, $"Tornado Exposure Coeff", Unit.None.Places3)
        End Select
    End Function

    ''' <summary>
    ''' calculate Kvt which is similar to Kzt
    ''' </summary>
    ''' <param name="IsRoof">Indicates a roof member</param>
    ''' <param name="IsUplift">Indicates uplift pressures</param>
    ''' <param name="IsCC">Indicates C&C is being considered</param>
    ''' <returns>The speed directionality factor for tornadoes</returns>
    ''' <remarks></remarks>
    Public Overrides Function KvT(ByVal IsRoof As Boolean,
                                  ByVal IsUplift As Boolean,
                                  ByVal IsCC As Boolean, Optional Zone As String = "", Optional IncludeUpDownDesignation As Boolean = False) As Parameter
        Dim OutDouble As Double = 1
        Dim UseRoof As Boolean = If(IsRoof AndAlso IsUplift, True, False)

        Select Case [Structure].Name
            Case "Building", "Rigid Tile"
                If UseRoof Then
                    ' For buildings, MWFRS roof uplift uses 1.1. C&C roof uplift depends on slope
                    ' and zone.
                    If Not IsCC Then
                        OutDouble = 1.1
                    Else
                        If Building.CurrentRoofType.SlopeValue <= 7 Then
                            ' Zones are matched by substring, so "1" is tested before "2" or "3";
                            ' any zone name containing "1" takes the first value. For slopes up to
                            ' 7: zone 1 gives 1.2 and zones 2 or 3 give 1.05. Steeper roofs: zones
                            ' 1 or 2 give 1.2 and zone 3 gives 1.3.
                            If Zone.Contains("1") Then
                                OutDouble = 1.2
                            ElseIf Zone.ContainsAny("2") Or Zone.Contains("3") Then
                                OutDouble = 1.05
                            Else
                                OutDouble = 1
                            End If
                        Else
                            If Zone.Contains("1") Or Zone.Contains("2") Then
                                OutDouble = 1.2
                            ElseIf Zone.Contains("3") Then
                                OutDouble = 1.3
                            Else
                                OutDouble = 1
                            End If
                        End If
                    End If
                Else
                    OutDouble = 1
                End If
            Case "Rooftop Equipment"
                ' Rooftop equipment gets 1.1 only for MWFRS roof uplift.
                If (UseRoof) AndAlso (Not IsCC) Then
                    OutDouble = 1.1
                Else
                    OutDouble = 1
                End If
            Case "Solar Panels on Roof"
                ' The first ClsSolarRoof in Structures is used. Enumerable.First throws if there
                ' is none, so this branch needs such an item to exist. Flat panels (slope within
                ' 0.01 degrees of zero) under roof uplift get 1.1, whether or not IsCC is set.
                Dim SolarRoof As ClsSolarRoof = ASCE?.Standard.Structures.First(Function(X) X.GetType Is GetType(ClsSolarRoof))
                If (UseRoof) AndAlso SolarRoof.WPanelSlope.Degrees.IsZero(0.01) Then
                    OutDouble = 1.1
                Else
                    OutDouble = 1
                End If
            Case "Bin", "Silo", "Tank"
                If UseRoof Then
                    If IsCC Then
                        ' For bins the current structure is read as a ClsBin to get its roof
                        ' slope.
                        Dim BinStructure As ClsBin = [Structure]
                        ' Bin C&C zones 1 or 2 give 1.2. Other zones give 1.05 when the roof slope
                        ' is at most 7 degrees (0.01 tolerance) and 1.2 when steeper. Bin MWFRS
                        ' roof uplift gives 1.1.
                        If Zone.Contains("1") Or Zone.Contains("2") Then
                            OutDouble = 1.2
                        Else
                            If BinStructure.SlopeRoof.Degrees.Value.IsLessThanOrEqual(7, 0.01) Then
                                OutDouble = 1.05
                            Else
                                OutDouble = 1.2
                            End If
                        End If
                    Else
                        OutDouble = 1.1
                    End If
                Else
                    OutDouble = 1
                End If
            Case Else
                OutDouble = 1
        End Select

        ' The up/down suffixes are added to the symbol and description only when requested.
        Dim Designation As String = If(IncludeUpDownDesignation, If(IsUplift, "u", "d"), "")
        Dim Designation2 As String = If(IncludeUpDownDesignation, If(UseRoof, "Uplift", "Down"), "")
        Return New Parameter(OutDouble, Html.Subscript("K", $"vT{Designation}"),
                             $"Tornado {Designation2} Adj Factor {Ref.Ch32.Kvt.Subscript}", Unit.None.Places3)
    End Function

    ''' <summary>
    ''' GCpiTu:  Tornado GCpi Uplift
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GCpiTu(Optional IsParapet As Boolean = False) As Parameter

        Dim Temp As Double
        ' The Catch only rethrows, so any exception from reading the settings reaches the caller
        ' unchanged.
        Try
            If IsParapet Then
                Temp = 0
            Else
                Select Case ASCE.Settings.EnclosureClassification
                    Case "Enclosed"
                        Temp = 0.55
                    Case "Partially Open"
                        Temp = 0.18
                    Case "Partially Enclosed"
                        Temp = 0.55
                    Case "Open"
                        Temp = 0
                    Case "Sealed"
                        Temp = 1
                    Case Else
                        Temp = 0
                End Select
            End If

        Catch Ex As Exception
            Throw
        End Try

        Return New Parameter(Temp, Html.Subscript("GC", "piTu"), $"Tornado Uplift Int Coeff {Ref.Ch32.GCPiT.Subscript}", Unit.None.Places2, "ENGLISH", "+")
    End Function

    ''' <summary>
    ''' GCpiTd:  Tornado GCpi down
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GCpiTd(Optional IsParapet As Boolean = False) As Parameter

        Dim Descrip = $"Tornado Down Int Coeff {Ref.Ch32.GCPiT.Subscript}"
        Dim Temp As Double
        Try
            If IsParapet Then
                Temp = 0
            Else
                Select Case ASCE.Settings.EnclosureClassification
                    Case "Enclosed"
                        Temp = -0.18
                    Case "Partially Open"
                        Temp = -0.18
                    Case "Partially Enclosed"
                        Temp = -0.55
                    Case "Open"
                        Temp = 0
                    Case "Sealed"
                        Temp = 0
                    Case Else
                        Temp = 0
                End Select
            End If

        Catch Ex As Exception
            Throw
        End Try
        Return New Parameter(Temp, Html.Subscript("GC", "piTd"), Descrip, Unit.None.Places2)

    End Function

    ''' <summary>
    ''' GCpit:  Tornado GCpi
    ''' </summary>
    ''' <param name="UseNegativeGCpi"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function GCpit(ByVal UseNegativeGCpi As Boolean, Optional IsParapet As Boolean = False) As Parameter
        Return If(UseNegativeGCpi = False, GCpiTd(False), GCpiTu(False))
    End Function

    ''' <summary>
    ''' Tornado velocity pressure qzT = Const•KzTor•Ke•VT²•LF. It has no Kz, Kzt or Kd terms, and
    ''' uses the tornado speed VT in place of V.
    ''' </summary>
    Public Overrides Function QzT(ByVal useQhT As Boolean, elev As Double, Optional qzvar As String = "") As Parameter
        ' The symbol and the height follow the same rules as Qz: h when useQhT is set or elev is
        ' within 0.01 of zero; otherwise the given elevation, provided it is positive.
        Dim zhstr = If(useQhT Or IsMatch(elev, 0, 0.01), "hT", "zT")
        Dim qzStr = If(IsBlank(qzvar), Html.Subscript("q", zhstr), qzvar)

        Dim Height As Double = If(useQhT = True, Ht(Nothing),
                                If(elev > 0, elev, Ht(Nothing)))

        Dim KztStr = Kztor(useQhT, Height)

        Dim MyQz As Double = Calc_Const() * KztStr * Ke() * VT ^ 2 * LF()
        ' The constant is printed to five decimal places, taken from the same Calc_Const value
        ' used in the product.
        Dim Str As String = $"{Unit.None.Places5.SendStrToForm(Calc_Const().Value, False, False)}•{KztStr}•{Ke()}•{VtParam}{Html.Superscript("2")}*LF {Ref.Ch32.QzT.Subscript()}"

        Return New Parameter(MyQz, qzStr, Str, Unit.WindPress.Psf_KPa)
    End Function

#End Region

#End Region

#Region " Tornado Chapter 32 "

    ''' <summary>
    ''' Decides whether Chapter 32 tornado loads apply. When Output is supplied, it also writes the
    ''' check to the report. Because every write is null-conditional, the method can be called with
    ''' no output just to get the answer.
    ''' </summary>
    Public Overrides Function AreTornadoLoadsRequired(Optional Output As ClsOutput_Collection = Nothing) As Boolean

        ' Return false if Tornado Loads are not applicable
        If Not IsTornadoApplicable() OrElse Not ASCE?.Settings.TornadoCheck Then Return False

        Output?.AddHdr(0, $"Tornado Check", "Tornado Check", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Output?.AddBlank()

        Dim VtStr As String = Unit.Velocity.Mph_mPers.SendStrToForm(VT, True, False)

        'Part 1
        Dim Check1 As Boolean = VT <= 60
        Output?.Add(VtParam)
        Output?.Add("Check1", $"Is {VtParam} ({VtStr}) ≤ {Unit.Velocity.Mph_mPers.SendStrToForm(60, True, False)}",
                        Check1.ToString, Unit.String)

        'Part 2
        Dim Percent As Double
        ' Check 2 compares VT with a fraction of V that depends on exposure: 0.5 for B, 0.6 for C,
        ' and 0.67 for anything else.
        Select Case Exposure
            Case "B"
                Percent = 0.5
            Case "C"
                Percent = 0.6
            Case Else
                Percent = 0.67
        End Select

        ' For example, with Exposure C and V = 150 the limit is 90. VT = 80 fails Check 1 but
        ' passes Check 2, so tornado loads are not needed. VT = 100 fails both checks, so they are
        ' required.
        Dim Check2 As Boolean = VT < Percent * V
        Output?.Add("Check2", $"Is {VtParam} ({VtStr}) ≤ {Percent} • V ({Unit.Velocity.Mph_mPers.SendStrToForm(Percent * V, True, False)})",
                    Boolean_To_String(Check2), Unit.String)

        Output?.AddBlank()

        If Not (Check1 Or Check2) Then
            Output?.AddLine($"Since neither Check1 or Check2 are True, Tornado Loads Must be considered", Colors.Red, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        Else
            Output?.AddLine($"Since Check1 or Check2 are True, no Tornado Loads need to be considered", Colors.Green, HorizontalAlignment.Center, 12, General.HTMLFontStyle.Normal)
        End If
        Output?.AddBlank()
        ' Tornado loads are required only when both checks fail.
        Return Not (Check1 Or Check2)
    End Function

#End Region

#Region " MWFRS Basis "

    ''' <summary>
    ''' Maps between the stored MWFRSType string and the MWFRSBases enumeration.
    ''' </summary>
    Public Overrides Property MWFRSBasis As MWFRSBases
        Get
            ' Any string other than "Ch 28" or "Other", including "Ch 29", reads back as
            ' Directional.
            Select Case MWFRSType
                Case "Ch 27"
                    Return MWFRSBases.Directional
                Case "Ch 28"
                    Return MWFRSBases.EnvelopeLowRise
                Case "Other"
                    Return MWFRSBases.Other
                Case Else
                    Return MWFRSBases.Directional
            End Select
        End Get
        Set(value As MWFRSBases)
            Select Case value
                ' The simple-diaphragm variants are stored as the same strings as their plain
                ' forms, so reading back after setting DirectionalSimpleDiaphragm returns
                ' Directional. Values not listed here are stored as "Ch 27".
                Case MWFRSBases.Directional, MWFRSBases.DirectionalSimpleDiaphragm
                    MWFRSType = "Ch 27"
                Case MWFRSBases.EnvelopeLowRise, MWFRSBases.EnvelopeLowRiseSimpleDiaphragm
                    MWFRSType = "Ch 28"
                Case MWFRSBases.Other
                    MWFRSType = "Other"
                Case Else
                    MWFRSType = "Ch 27"
            End Select
        End Set
    End Property

#End Region

End Class

#End Region
