''' <summary>
''' Sets up the ASCE 7-16 wind standard and computes its velocity pressure. The constructor fills in
''' display text, default design values (V, exposure, category) and
''' structure-type-to-output-generator mappings. It then registers the five MWFRS methods, each
''' gated by a criteria collection, and creates the analysis objects that the output methods later
''' use. Qz and Qz1 both compute 0.00256·Kz·Kzt·Kd·Ke·V²·LF and differ only in their return type.
''' MWFRSBasis converts between the MWFRSType string and the MWFRSBases enum, so the string names
''' set here must match those used there.
''' </summary>
<Serializable()>
Public Class ClsASCE7_16
    Inherits ASCE7StandardsBase

    Sub New()
        CodeNameDigits = "16"
        CodeNameShort = "ASCE 7-16"
        CodeNameLong = "ASCE 7-16"
        CodeDesc = "Minimum Design Loads for Buildings and Other Structures published in 2016. Most Common"
        TTip = MultiLine({"The ASCE 7 'Minimum Design Loads for Buildings and Other Structures' published in 2016."})
        GridSelectItem = New GridSelectImageSettings With {.Text = CodeNameShort, .ToolTip = TTip, .ImageSource = "/Resources/General/Wizard/Standards/ASCE716.png"}
        ' Ch 29 MWFRS output is the default generator; the entries below replace it for Building,
        ' Canopy and the three bin-like types, and Bin, Silo and Tank share one generator.
        Structures = New ClsStructureTypesA716 With {.GenerateLoadOutputDefault = AddressOf Generate_Output_MWFRS_Ch29}
        Structures.GenerateLoadOutputList.Item("Building") = AddressOf Generate_Output_Building
        Structures.GenerateLoadOutputList.Item("Canopy") = AddressOf Generate_Output_CC_Other
        Structures.GenerateLoadOutputList.Item("Bin") = AddressOf Generate_Output_Bin
        Structures.GenerateLoadOutputList.Item("Silo") = AddressOf Generate_Output_Bin
        Structures.GenerateLoadOutputList.Item("Tank") = AddressOf Generate_Output_Bin

        ' With V = 150 and Kz = 0.85, Kzt = 1, Kd = 0.85, Ke = 1, LF = 1, Qz gives 0.00256 × 0.85
        ' × 0.85 × 22500 ≈ 41.6 psf.
        V = 150

        Exposure = "C"
        Category = "III"

        Ch29UseKH = True
        Ch29specialExposureBCriteria = False

        AllBuildingTypes = {"Enclosed", "Open", "Partially Enclosed", "Partially Open", "L Shaped"}


        Dim CritCh27Pt1 = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"}}
        Dim CritCh27Pt1_Col As ClsMethodCriteriaCollection = New ClsMethodCriteriaCollection From {CritCh27Pt1}


        ' Both Ch 27 Pt 2 classes share this roof list, so editing it changes Class 1 and Class 2
        ' together.
        Dim ValidRoofTypesClass12 As String() = {"Flat", "Gabled", "Hipped", "Mansard", "Monoslope", "L-Shaped"}

        ' Class 1 limits mean roof height to at most 60 and the length-to-width ratio to the range
        ' 0.2 through 5, inclusive at both ends.
        Dim CritCh27Pt2C1 = New ClsMethodCriteria With {
            .Description = "Class 1 Building",
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "L Shaped"},
            .MustBeSimpleDiaphragm = True,
            .ValidRoofTypes = ValidRoofTypesClass12,
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .LengthToWidthCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 0.2, "<=", 5)},
            .MustNotBeCustomRoof = True
        }

        ' Class 2 picks up where Class 1 stops: height above 60 up to 160, a narrower L/W range of
        ' 0.5 to 2, and a frequency check against 75 divided by height.
        Dim CritCh27Pt2C2 = New ClsMethodCriteria With {
            .Description = "Class 2 Building",
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "L Shaped"},
            .MustBeSimpleDiaphragm = True,
            .ValidRoofTypes = ValidRoofTypesClass12,
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60, "<=", 160)},
            .LengthToWidthCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 0.5, "<=", 2)},
            .FrequencyCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("> Constant / Ht", 75)},
            .MustNotBeCustomRoof = True
        }

        Dim CritCh27Pt2_Col As ClsMethodCriteriaCollection = New ClsMethodCriteriaCollection From {CritCh27Pt2C1, CritCh27Pt2C2}
        ' Only this collection sets AllCriteriaMustBeMet to False, which matters because it is the
        ' only one holding two alternative class definitions.
        CritCh27Pt2_Col.AllCriteriaMustBeMet = False

        Dim ValidRoofTypesCh28 As String() = {"Flat", "Gabled", "Hipped"}

        Dim CritCh28Pt1 = New ClsMethodCriteria With {
            .Description = "Chapter 28 Part 1 Criteria",
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"},
            .ValidRoofTypes = ValidRoofTypesCh28,
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)},
            .MustNotBeCustomRoof = True
        }

        Dim CritCh28Pt1_Col As ClsMethodCriteriaCollection = New ClsMethodCriteriaCollection From {CritCh28Pt1}

        ' Unlike Part 1, Part 2 drops the partially enclosed and partially open types, adds L
        ' Shaped, and requires a simple diaphragm.
        Dim CritCh28Pt2 = New ClsMethodCriteria With {
            .Description = "Chapter 28 Part 2 Criteria",
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "L Shaped"},
            .MustBeSimpleDiaphragm = True,
            .ValidRoofTypes = ValidRoofTypesCh28,
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)},
            .MustNotBeCustomRoof = True
        }

        Dim CritCh28Pt2_Col As ClsMethodCriteriaCollection = New ClsMethodCriteriaCollection From {CritCh28Pt2}

        Dim OtherMethodCriteria = New ClsMethodCriteria With {
            .Description = "Chapter 29 Criteria",
            .ValidStructureTypes = {"Bin", "Silo", "Tank", "Chimney", "Open Sign", "Rooftop Equipment", "Silo", "Single Plane Open Frame", "Solar Panels on Roof", "Solid Sign", "Tank", "Trussed Tower", "Freestanding Wall"}
        }
        Dim OtherMethodCriteria_Col As ClsMethodCriteriaCollection = New ClsMethodCriteriaCollection From {OtherMethodCriteria}

        MethodsMWFRS.Add(New ClsMethod With {.Name = "Ch 27 Pt 1", .ToolTip = "Chapter 27 Directional Procedure.  Applies to buildings of all heights, where it is necessary to separate applied wind loads onto the windward, leeward , and side walls of the building to properly assess the internal forces in the MWFRS members.", .MethodCriteriaCol = CritCh27Pt1_Col})
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Ch 27 Pt 2", .ToolTip = "Chapter 27 Directional Procedure.  Applies to a special class of buildings designated as enclosed simple diaphragm buildings, with h <= 160 ft [48.8 m].  In order to use Ch 27 Part 1 then the building must either meet the Class 1 OR Class 2 building criteria.", .MethodCriteriaCol = CritCh27Pt2_Col})
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Ch 28 Pt 1", .ToolTip = "Chapter 28 Envelope Procedure.  Applies to all low-rise buildings where it is necessary to separate applied wind loads on the windward, leeward, and side walls of the building to properly assess the internal forces in the MWFRS members.", .MethodCriteriaCol = CritCh28Pt1_Col})
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Ch 28 Pt 2", .ToolTip = "Chapter 28 Envelope Procedure.  Applies to a special class of low-rise buildings designated as enclosed simple diaphragm buildings.", .MethodCriteriaCol = CritCh28Pt2_Col})
        MethodsMWFRS.Add(New ClsMethod With {.Name = "Ch 29", .ToolTip = "Chapter 29 Other Structures.  Applies to other structures.", .MethodCriteriaCol = OtherMethodCriteria_Col})

        ' The lookup is by the Name string, so it must match the "Ch 27 Pt 1" entry added above
        ' exactly.
        MethodMWFRSDefault = MethodsMWFRS.Item("Ch 27 Pt 1")

        MWFRSCh27Pt1Col = New ClsMWFRSCh27Pt1Col
        ' The two string lists passed after the load-case names are the surface labels for the two
        ' load cases.
        MWFRSCh28Pt1 = New ClsMWFRSCh28Pt1(My.Resources.A710_Fig28_4_1, "LoadCaseA", "LoadCaseB", {"1", "2", "3", "4", "1E", "2E", "3E", "4E"}.ToList(), {"1", "2", "3", "4", "5", "6", "1E", "2E", "3E", "4E", "5E", "6E"}.ToList())
        MWFRSCh28Pt2 = New ClsMWFRSCh28Pt2(My.Resources.A716_Fig28_5_1, New List(Of Double) From {85, 90, 95, 100, 105, 110, 115, 120, 125, 130, 140, 150, 160, 170, 180, 190, 200})
        MWFRSSolidSign = New A716_MWFRS_SolidSign

        CCAnalysis = New ClsA716_CC_Anal

    End Sub

    ''' <summary>
    ''' Qz returns a Parameter holding the pressure, its symbol and an equation string for display.
    ''' </summary>
    Public Overrides Function Qz(Optional ByVal useQh As Boolean = False, Optional ByVal elev As Double = 0, Optional ByVal specialExposureBCriteria As Boolean = False, Optional ByVal qzvar As String = "") As Parameter

        ' The subscript is h when useQh is set or when elev matches 0 within the 0.01 tolerance
        ' passed to IsMatch, and z otherwise.
        Dim SubScript = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")

        ' A non-blank qzvar replaces the generated q symbol.
        Dim qzs = If(IsBlank(qzvar), Html.Subscript("q", SubScript), qzvar)
        ' A zero or negative elev falls back to the mean roof height, so elev = 30 evaluates at 30
        ' while elev = 0 evaluates at Ht().
        Dim ElevVar = If(useQh = True, Ht(), If(elev > 0, elev, Ht()))


        ' The K symbol passed here carries the same h or z subscript as q.
        Dim Kz1 = Kz(useQh, specialExposureBCriteria, ElevVar, Html.Subscript("K", SubScript))

        Dim UnitVar = If(UnitsGlobal = "ENGLISH", ".00256", ".613")

        ' The pressure is computed in psf; the Parameter is tagged with Psf_KPa units.
        Dim qzCalcd = 0.00256 * Kz1 * Kzt(ElevVar) * Kd(True) * Ke() * V ^ 2 * LF()

        Dim A7_VarEq = String.Format("{0}•{1}•{2}•{3}•{4}•V{5}*LF{6}", UnitVar, Kz1, Kzt(0), Kd(True), Ke(), Html.Superscript("2"), Ref.Ch26.Qz.Subscript)

        Return New Parameter(qzCalcd, qzs, A7_VarEq, PublicUnits.Unit.WindPress.Psf_KPa)

    End Function
    ''' <summary>
    ''' Qz1 performs the same calculation as Qz but returns a Units.WindPress whose default value is
    ''' set from psf.
    ''' </summary>
    Public Overrides Function Qz1(ByVal useQh As Boolean, ByVal elev As Double, ByVal specialExposureBCriteria As Boolean, Optional ByVal qzvar As String = "") As Units.WindPress

        Dim SubScript = If(useQh Or IsMatch(elev, 0, 0.01), "h", "z")
        Dim qzs = If(IsBlank(qzvar), Html.Subscript("q", SubScript), qzvar)

        Dim ElevVar = If(useQh = True, Ht(), If(elev > 0, elev, Ht()))

        Dim Kz1 = Kz(useQh, specialExposureBCriteria, ElevVar, Html.Subscript("K", SubScript))

        Dim UnitVar = If(UnitsGlobal = "ENGLISH", "0.00256", "0.613")

        Dim qzCalcd = 0.00256 * Kz1 * Kzt(ElevVar) * Kd(True) * Ke() * V ^ 2 * LF()

        Dim A7_VarEq = String.Format("{0}•{1}•{2}•{3}•{4}•V{5}•LF {6}", UnitVar, Kz1, Kzt(0), Kd(True), Ke(), Html.Superscript("2"), Ref.Ch26.Qz.Subscript)

        ' The result is built with SetDefaultValue, so its value comes from
        ' Units.WindPress.From.Psf and not from a constructor argument.
        Return New Units.WindPress(Me, qzs, A7_VarEq, Nothing, 0, "Qz1") With {.SetDefaultValue = Units.WindPress.From.Psf(qzCalcd)}

    End Function

    Public Overrides Function CalcTransverseFrame(ByVal Wind_Direction As String) As ClsOutput_Collection

        ' A new transverse analysis is created on every call from the current Building, so no
        ' state carries over between wind directions.
        Dim a = New ClsMWFRSOpenTransverse(Building, Wind_Direction)
        Return a.Generate_Output(Wind_Direction)

    End Function

    Public Overrides Function Generate_Output_CC_Other() As ClsOutput_Collection
        ' All C&C tables come from the CCAnalysis instance created in the constructor.
        Return New ClsOutput_Collection From {CCAnalysis.BuildTables()}
    End Function

    Public Overrides Function Generate_Output_CC() As ClsOutput_Collection
        ' Returns an empty collection, not Nothing, when C&C is switched off, so callers can
        ' always iterate the result.
        If ASCE.CCSettings.CCType = "None" Then Return New ClsOutput_Collection
        ' Tables are built only when at least one location is active or a summary has been
        ' requested.
        If Not (CC.CCLocations.ActiveLocations.HasItems() Or ASCE.CCSettings.CCSummary) Then Return New ClsOutput_Collection
        Return New ClsOutput_Collection From {CCAnalysis.BuildTables()}
    End Function

    Protected Overrides Function MWFRSSolarRoof() As ClsOutput_Collection
        ' DirectCast throws if the current structure is not a ClsSolarRoof, so this method must
        ' only run with a solar roof selected; the edge distance is taken from the "a" entry of
        ' Calc_a().
        Return New A716_MWFRS_Solar(DirectCast(Structures.CurrentItem, ClsSolarRoof), Building, Calc_a().Value("a")).Generate_Output
    End Function

    Public Overrides Property MWFRSBasis As MWFRSBases
        Get

            ' The strings here must match the method Names registered in the constructor; any
            ' other string, including an empty one, reads as Directional.
            Select Case MWFRSType
                Case "Ch 27 Pt 1"
                    Return MWFRSBases.Directional
                Case "Ch 27 Pt 2"
                    Return MWFRSBases.DirectionalSimpleDiaphragm
                Case "Ch 28 Pt 1"
                    Return MWFRSBases.EnvelopeLowRise
                Case "Ch 28 Pt 2"
                    Return MWFRSBases.EnvelopeLowRiseSimpleDiaphragm
                Case "Other"
                    Return MWFRSBases.Other
                Case Else
                    Return MWFRSBases.Directional
            End Select

        End Get
        Set(value As MWFRSBases)
            ' The setter is the inverse of the getter, so setting any enum value and reading it
            ' back returns that same value.
            Select Case value
                Case MWFRSBases.Directional
                    MWFRSType = "Ch 27 Pt 1"
                Case MWFRSBases.DirectionalSimpleDiaphragm
                    MWFRSType = "Ch 27 Pt 2"
                Case MWFRSBases.EnvelopeLowRise
                    MWFRSType = "Ch 28 Pt 1"
                Case MWFRSBases.EnvelopeLowRiseSimpleDiaphragm
                    MWFRSType = "Ch 28 Pt 2"
                Case MWFRSBases.Other
                    MWFRSType = "Other"
                Case Else
                    MWFRSType = "Ch 27 Pt 1"
            End Select
        End Set
    End Property

End Class
