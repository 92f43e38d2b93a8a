' Builds the list of selectable wind standards from feature flags and keeps the shared inputs in
' step across them. It also draws dimension annotations for the current roof and defines
' FBC-edition variants of the garage tables, structure type lists, C&C analysis and rigid tile
' output. UpdateStandards copies inputs from the current standard to the others, then asks the
' global settings to validate. DimensionsEntities and the rigid tile output both read the selected
' standard through MainMenuGlobal.ASCE, so a standard and its building or structure must already
' be selected when they run. Each later FBC garage class inherits the earlier edition and replaces
' only its labels and lookup lists.
Imports ZalsaDex
Imports devDept.Eyeshot
Imports devDept.Geometry

<Serializable>
Public Class ClsStandardTypes
    Inherits SelectionBase(Of IWindStandard)
    ''' <summary>
    ''' Adds one standard per enabled flag, in the order written. It then sets a note for license
    ''' levels outside the three listed and selects the "ASCE 7-16" entry by name, so that default
    ''' depends on the A716 flag having added it.
    ''' </summary>
    Sub New()

        MyBase.New

        'Button Summary Heading
        Me.ButtonHeaderText = "Standard"

        'Populate the list of Standards
        If Flags.Wind.A705 Then Me.Add(New ClsASCE7_05)
        If Flags.Wind.A710 Then Me.Add(New ClsASCE7_10)
        If Flags.Wind.A716 Then Me.Add(New ClsASCE7_16)
        If Flags.Wind.A722 Then Me.Add(New ClsASCE7_22)


        'Florida Building Code editions
        If Flags.Wind.FBC17 Then Me.Add(New ClsFBC_17)
        If Flags.Wind.FBC20 Then Me.Add(New ClsFBC_20)
        If Flags.Wind.FBC23 Then Me.Add(New ClsFBC_23)

        Me.Notes = ""
        ' Notes is cleared first so licenses at the listed levels show no note; every other level,
        ' including an unrecognized one, gets it.
        If Extensions.NotIn(SecurityLibrary.LicenseLevel, {"Pro", "Ult", "Demo"}) Then
            Me.Notes = "* Florida Building Code 23, 20, and 17 are only available with ZalsaFen Pro or Ult"
        End If

        'Default Code to ASCE7-16
        Me.UpdateSelectedItem("ASCE 7-16")

        DisableUpdate = False

    End Sub

    ''' <summary>
    ''' Stays True while UpdateStandards is running, so any nested call to it returns at once
    ''' instead of copying again.
    ''' </summary>
    Private DisableUpdate As Boolean
    ''' <summary>
    ''' Pushes the current standard's V, VT, Exposure, Category and SimpleDiaphragm onto every other
    ''' standard, so switching standards keeps the user's inputs. For example, with the current item
    ''' at V = 150, every other entry also has V = 150 after this call.
    ''' </summary>
    Public Sub UpdateStandards()
        If DisableUpdate Then Exit Sub
        DisableUpdate = True

        For Each Std In Me
            ' Reference comparison skips the source item itself.
            If Std IsNot Me.CurrentItem Then
                Std.V = Me.CurrentItem.V
                Std.VT = Me.CurrentItem.VT
                Std.Exposure = Me.CurrentItem.Exposure
                Std.Category = Me.CurrentItem.Category
                Std.SimpleDiaphragm = Me.CurrentItem.SimpleDiaphragm
            End If
        Next
        ' The null-conditional skips validation while the global ASCE object is Nothing.
        MainMenuGlobal.ASCE?.Settings.Validate()
        DisableUpdate = False
    End Sub

    ''' <summary>
    ''' Linear search on CodeNameLong. The first match becomes the global current standard and the
    ''' loop ends; with no match the selection is left unchanged.
    ''' </summary>
    Public Sub SetStandard(StandardCodeNameLong As String)
        For Each Std In Me
            If Std.CodeNameLong = StandardCodeNameLong Then MainMenuGlobal.ASCE.Standards.CurrentItem = Std : Exit Sub
        Next
    End Sub

End Class

Public Module BuildingHelpers

    ''' <summary>
    ''' Returns dimension entities on the "Dimensions" layer for the current roof: ridge length
    ''' along the front eave, eave height, roof height and base elevation when they apply, and width
    ''' along the right end. The footprint is centred on the origin, spanning -L/2..L/2 in X and
    ''' -W/2..W/2 in Y at Z = HEave. If an exception occurs, R keeps whatever was added before it.
    ''' </summary>
    Public Function DimensionsEntities(TextSize As Double) As EntityList
        Dim R As New EntityList

        Try

            Dim Trans As New ClsEntityTransformation


            Dim Lvar As String = MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.L_Var
            Dim Wvar As String = MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.W_Var

            ' Example: with L = 60 and W = 40, the first dimension runs from (-30, -20) to (30,
            ' -20) at eave height.
            Dim L As Double = MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.Length_Of_Ridge 'Length of Ridge Line
            Dim W As Double = MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.WidthNorm_To_Ridge 'Width Normal to Ridge or Length of Eave
            Dim HEave As CommonUnit = MainMenuGlobal.ASCE.Standard.Building.Helev.Feet
            Dim RidgeOff As Units.Length
            If MainMenuGlobal.ASCE?.Standard?.Building?.CurrentRoofType?.RidgeOffset Is Nothing Then
                RidgeOff = New Units.Length()
            End If


            ' Offsets scale with the footprint; here -0.25·W gives -10 for W = 40.
            R.Add(DimensionHorizontal.Create(Plane.XY, New Point3D(-L / 2, -W / 2, HEave), New Point3D(L / 2, -W / 2, HEave), L, PublicUnits.Unit.Length.Ft_m_3places, Lvar, Trans, TextSize,
                        -0.25 * W, True, True, False, True), "Dimensions")

            Dim EHt As Double = MainMenuGlobal.ASCE.Standard.Building.EHt
            Dim RoofHeightHt As Double = MainMenuGlobal.ASCE.Standard.Building.RHt
            ' Eave height is drawn at the back-right corner (L/2, W/2), rising EHt from HEave.
            R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, W / 2, HEave), New Point3D(L / 2, W / 2, HEave + EHt), EHt, PublicUnits.Unit.Length.Ft_m_3places, "EHt", Trans, TextSize,
                        0.3 * W, True, True), "Dimensions")

            ' Roof height is dimensioned only when it exceeds eave height; its top point sits at Y
            ' = 0, the midline between the eaves.
            If EHt < RoofHeightHt Then
                R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, -W / 2, HEave), New Point3D(L / 2, 0, HEave + RoofHeightHt), RoofHeightHt, PublicUnits.Unit.Length.Ft_m_3places, "RHt", Trans, TextSize,
                        -0.5 * W, True, True), "Dimensions")
            End If

            ' Base elevation, measured up from Z = 0, is shown only when the building is raised
            ' above ground.
            If HEave > 0 Then
                R.Add(DimensionVertical.Create(Plane.ZY, New Point3D(L / 2, W / 2, 0), New Point3D(L / 2, W / 2, HEave), HEave, PublicUnits.Unit.Length.Ft_m_3places, "Helev", Trans, TextSize,
                        0.15 * W, True, True), "Dimensions")
            End If

            R.Add(DimensionHorizontal.Create(Plane.YX, New Point3D(L / 2, -W / 2, HEave), New Point3D(L / 2, W / 2, HEave), W, PublicUnits.Unit.Length.Ft_m_3places, Wvar, Trans, TextSize,
                        0.35 * L, True, True, True, True), "Dimensions")

        Catch ex As Exception
            ' Errors are swallowed. Only for master users does execution break into the debugger.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        End Try

        Return R

    End Function

End Module

#Region "Florida Building Code Garage Tables"


<Serializable()>
Public Class ClsFBC17_Table1609_6_2_Collection
    Inherits List(Of ClsFBC17_Table1609_6_2)

    Sub Add(_Description As String, _Roof_Slope As Double, _B_NormWind As Double, _L_ParWind As Double, _h_Meanht As Double, _Roof_Area As Double, _Wind_Direction As String,
        _Building As ClsBuilding, _Elev_List As List(Of Double))

        Dim _New As New ClsFBC17_Table1609_6_2 With {.Description = _Description, .Roof_Slope = _Roof_Slope, .B_NormWind = _B_NormWind, .L_ParWind = _L_ParWind, .H_Meanht = _h_Meanht,
            .Roof_Area = _Roof_Area, .Wind_Direction = _Wind_Direction, .Building = _Building, .Elev_List = _Elev_List}
        MyBase.Add(_New)

    End Sub

    ''' <summary>
    ''' Generates each row's output in list order against the given standard. When ShowReacs is
    ''' "Detailed" or "Summary", it passes the combined form to the model's reaction summary, and it
    ''' returns that same form.
    ''' </summary>
    Public Function Generate_Output(standard As ClsFBC_17, Model3D As ClsModel3D) As ClsOutput_Collection

        Dim Collect As New ClsOutput_Collection

        For Each Beam In Me
            Collect.Add(Beam.Generate_Output(standard))
        Next


        If Extensions.In(MainMenuGlobal.ASCE.Settings.ShowReacs, {"Detailed", "Summary"}) Then
            Model3D.ReactionSummary(Collect.With)
        End If

        Return Collect.With

    End Function

End Class

<Serializable()>
Public Class ClsFBC20_Garage
    Inherits ClsFBC17_Garage
    ''' <summary>
    ''' Replaces the inherited section and table labels and TableValues with this edition's lists.
    ''' Keys pair a Pos or Neg prefix with a numeric suffix, and each list holds eleven values.
    ''' </summary>
    Sub New()
        MyBase.New

        Me.SectionText = "Sec 1609.6"
        Me.TableText = "Table 1609.6(1)"
        Me.TableText2 = "Table 1609.6(2)"

        Me.TableValues = New Dictionary(Of String, List(Of Double)) From {
            {"Pos8", New List(Of Double) From {10, 10.5, 12.5, 14.7, 17.1, 19.6, 22.3, 25.1, 28.2, 31.4, 34.8}},
            {"Neg8", New List(Of Double) From {-10, -11.9, -14.2, -16.6, -19.3, -22.2, -25.2, -28.5, -31.9, -35.5, -39.4}},
            {"Pos9", New List(Of Double) From {10, 11.4, 13.7, 16.1, 18.5, 21.3, 24.3, 27.6, 30.6, 34.2, 38}},
            {"Neg9", New List(Of Double) From {-10.9, -12.9, -15.5, -18.2, -20.9, -24.1, -27.5, -31.2, -34.6, -38.6, -43}},
            {"Pos10", New List(Of Double) From {10, 10.2, 12.1, 14.2, 16.5, 18.9, 21.5, 24.3, 27.3, 30.4, 33.7}},
            {"Neg10", New List(Of Double) From {-10, -11.4, -13.6, -16, -18.5, -21.2, -24.2, -27.3, -30.6, -34.1, -37.8}},
            {"Pos14", New List(Of Double) From {10, 10, 11.5, 13.5, 15.7, 18, 20.5, 23.1, 25.9, 28.9, 32}},
            {"Neg14", New List(Of Double) From {-10, -10.8, -12.8, -15, -17.4, -20, -22.8, -25.7, -28.8, -32.1, -35.6}},
            {"Pos16", New List(Of Double) From {10, 10.9, 13.1, 15.5, 17.7, 20.4, 23.3, 26.4, 29.3, 32.7, 36.4}},
            {"Neg16", New List(Of Double) From {-10.3, -12.2, -14.6, -17.2, -19.7, -22.7, -26, -29.4, -32.6, -36.5, -40.6}}
        }

    End Sub

End Class
<Serializable()>
Public Class ClsFBC23_Garage
    Inherits ClsFBC20_Garage
    ''' <summary>
    ''' Keeps the TableValues inherited from FBC20 and sets the adjustment lists. AdjHt runs from 15
    ''' to 60 in steps of 5, and AdjB, AdjC and AdjD each have the same ten-entry length as AdjHt.
    ''' </summary>
    Sub New()
        MyBase.New

        Me.SectionText = "Sec 1609.7"
        Me.TableText = "Table 1609.7(1)"
        Me.TableText2 = "Table 1609.7(2)"

        Me.AdjHt = {15.0, 20, 25, 30, 35, 40, 45, 50, 55, 60}.ToList
        Me.AdjB = {0.82, 0.89, 0.94, 1, 1.05, 1.06, 1.1, 1.13, 1.16, 1.19}.ToList
        Me.AdjC = {1.21, 1.29, 1.35, 1.4, 1.45, 1.49, 1.53, 1.56, 1.59, 1.62}.ToList
        Me.AdjD = {1.47, 1.55, 1.61, 1.66, 1.7, 1.74, 1.78, 1.81, 1.84, 1.87}.ToList


    End Sub

End Class

#End Region

#Region "Florida Building Code Structure Types"

<Serializable()>
Public Class ClsStructureTypesFBC17
    Inherits StructureList
    ''' <summary>
    ''' Adds ten structure types, fetched by name from Structures.Instances, in the order written,
    ''' and selects "Building".
    ''' </summary>
    Sub New()
        MyBase.New

        Me.Add(Structures.Instances("Building"))
        Me.Add(Structures.Instances("Chimney"))
        Me.Add(Structures.Instances("Garage & Rolling Doors"))
        Me.Add(Structures.Instances("Open Sign"))
        Me.Add(Structures.Instances("Rigid Tile"))
        Me.Add(Structures.Instances("Rooftop Equipment"))
        Me.Add(Structures.Instances("Single Plane Open Frame"))
        Me.Add(Structures.Instances("Solid Sign"))
        Me.Add(Structures.Instances("Trussed Tower"))
        Me.Add(Structures.Instances("Freestanding Wall"))

        Me.UpdateSelectedItem("Building")
    End Sub

End Class

<Serializable()>
Public Class ClsStructureTypesFBC20
    Inherits StructureList
    ''' <summary>
    ''' Extends the FBC17 list with Bin, Canopy, Silo, Solar Panels on Roof and Tank, for fifteen
    ''' entries, and again selects "Building".
    ''' </summary>
    Sub New()
        MyBase.New

        Me.Add(Structures.Instances("Bin"))
        Me.Add(Structures.Instances("Building"))
        Me.Add(Structures.Instances("Canopy"))
        Me.Add(Structures.Instances("Chimney"))
        Me.Add(Structures.Instances("Garage & Rolling Doors"))
        Me.Add(Structures.Instances("Open Sign"))
        Me.Add(Structures.Instances("Rigid Tile"))
        Me.Add(Structures.Instances("Rooftop Equipment"))
        Me.Add(Structures.Instances("Silo"))
        Me.Add(Structures.Instances("Single Plane Open Frame"))
        Me.Add(Structures.Instances("Solar Panels on Roof"))
        Me.Add(Structures.Instances("Solid Sign"))
        Me.Add(Structures.Instances("Tank"))
        Me.Add(Structures.Instances("Trussed Tower"))
        Me.Add(Structures.Instances("Freestanding Wall"))

        Me.UpdateSelectedItem("Building")
    End Sub

End Class

<Serializable()>
Public Class ClsStructureTypesFBC23
    Inherits StructureList
    ''' <summary>
    ''' Holds the same fifteen entries, in the same order, as the FBC20 list.
    ''' </summary>
    Sub New()
        MyBase.New

        Me.Add(Structures.Instances("Bin"))
        Me.Add(Structures.Instances("Building"))
        Me.Add(Structures.Instances("Canopy"))
        Me.Add(Structures.Instances("Chimney"))
        Me.Add(Structures.Instances("Garage & Rolling Doors"))
        Me.Add(Structures.Instances("Open Sign"))
        Me.Add(Structures.Instances("Rigid Tile"))
        Me.Add(Structures.Instances("Rooftop Equipment"))
        Me.Add(Structures.Instances("Silo"))
        Me.Add(Structures.Instances("Single Plane Open Frame"))
        Me.Add(Structures.Instances("Solar Panels on Roof"))
        Me.Add(Structures.Instances("Solid Sign"))
        Me.Add(Structures.Instances("Tank"))
        Me.Add(Structures.Instances("Trussed Tower"))
        Me.Add(Structures.Instances("Freestanding Wall"))

        Me.UpdateSelectedItem("Building")
    End Sub

End Class

#End Region

#Region "Florida Building Code CC Analysis"

<Serializable()>
Public Class ClsFBC20_CC_Anal
    Inherits ClsA716_CC_Anal
    ''' <summary>
    ''' Reuses the ClsA716_CC_Anal analysis with no changes.
    ''' </summary>
    Sub New()
        MyBase.New
    End Sub

End Class

<Serializable()>
Public Class ClsFBC23_CC_Anal
    Inherits ClsA722_CC_Anal
    ''' <summary>
    ''' Reuses the ClsA722_CC_Anal analysis with no changes.
    ''' </summary>
    Sub New()
        MyBase.New
    End Sub

End Class

#End Region


#Region "Florida Building Code Rigid Tile"

<Serializable()>
Public Class ClsFBC20_RigidTile
    Inherits ClsFBC17_RigidTile
    ''' <summary>
    ''' Reuses the FBC17 rigid tile behaviour with no changes.
    ''' </summary>
    Sub New()
        MyBase.New
    End Sub

End Class

<Serializable()>
Public Class ClsFBC23_RigidTile
    ''' <summary>
    ''' Reads the current standard and its current structure from the globals. The current structure
    ''' must be a ClsRigidTile, or the assignment to RoofOBj fails at run time.
    ''' </summary>
    Public Function Generate_Output_RigidTile() As ClsOutput_Collection

        Dim WindStandard As IWindStandard = MainMenuGlobal.ASCE.Standards.CurrentItem

        Dim RoofOBj As ClsRigidTile = WindStandard.Structures.CurrentItem

        Dim Output As New ClsOutput_Collection

        Output.AddHdr(0, "Wind Uplift Moment for Rigid Tile", "Aerodynamic Wind Uplift Moment acting to Raise the tail of the Tile per Sec 1609.6.3", "", "NEUTRAL")

        ' LF is only listed in the output; neither moment formula multiplies by it.
        Dim nLF As New Parameter("LF", "Load Factor is 1, V is based upon Ultimate or ASD", 1, PublicUnits.Unit.None.Places2)

        Dim Qh As Parameter = WindStandard.Qh(False)
        ' Z is the tile's height in feet and is passed to Kz and Kzt.
        Dim Z As Double = RoofOBj.H.Feet.Value

        ' Ma = Qh·Kd·Cl·B·L·La·(1−GCp), in lb-ft, with Cl and GCp taken to three places. Example:
        ' Qh = 30, Kd = 0.85, Cl = 0.5, B = 1, L = 1.5, La = 1.2 and GCp = 0.2 give 22.95·0.8 =
        ' 18.36.
        Dim Ma As New Parameter(Html.Subscript("M", "a"),
                                $"Tile Uplift Moment: {Qh}•{WindStandard.Kd(True)}•{RoofOBj.Cl}•{RoofOBj.B}•{RoofOBj.L}•{RoofOBj.La}•(1-{RoofOBj.GCp}) {Ref.FBC.RigidTileEquation}",
                                Qh.Value * WindStandard.Kd(True) * RoofOBj.Cl.Places3 * RoofOBj.B.Feet * RoofOBj.L.Feet * RoofOBj.La.Feet * (1 - RoofOBj.GCp.Places3), PublicUnits.Unit.Moment.Lbft_Nm)

        Output.Add({PublicConst.Blank, WindStandard.Kz(True, False, Z), WindStandard.Kzt(Z), WindStandard.Kd(True), WindStandard.Ke, nLF, Qh, Ma, PublicConst.Blank})

        ' When tornado loads apply, flags the standard to use them and appends a second moment. It
        ' is built the same way from the tornado pressure at WindStandard.H, with GCp scaled by
        ' KvT.
        If WindStandard.AreTornadoLoadsRequired(Output) Then
            WindStandard.UseTornadoLoads = True

            ' Exposure constants are listed whenever the selected exposure is not C, so the
            ' tornado gust factor basis appears in the output.
            If WindStandard.Exposure <> "C" Then
                Output.AddLine("Tornado Loads require Gust Factor calculations to based upon Exposure C:")
                Output.Add(WindStandard.ExposureConstantOutput)
            End If

            Dim Qht As Parameter = WindStandard.QzT(True, WindStandard.H, Html.Subscript("q", "hT"))
            Dim KvT As Parameter = WindStandard.KvT(True, True, False)
            ' Example: with KvT = 1.1 and GCp = 0.2 the bracket is 1 − 0.22 = 0.78, in place of
            ' 0.8 for the non-tornado moment.
            Dim MaT As New Parameter(Html.Subscript("M", "aT"),
                                    $"Tile Uplift Moment: {Qht}•{WindStandard.Kd(True)}•{RoofOBj.Cl}•{RoofOBj.B}•{RoofOBj.L}•{RoofOBj.La}•(1-{KvT}•{RoofOBj.GCp}) {Ref.FBC.RigidTileEquation}",
                                    Qht.Value * WindStandard.Kd(True) * RoofOBj.Cl.Places3 * RoofOBj.B.Feet * RoofOBj.L.Feet * RoofOBj.La.Feet * (1 - KvT * RoofOBj.GCp.Places3), PublicUnits.Unit.Moment.Lbft_Nm)


            Output.AddHdr(0, "Tornado Uplift Moment for Rigid Tile", "Aerodynamic Tornado Uplift Moment acting to Raise the tail of the Tile per Sec 1609.6.3.1", "", "NEUTRAL")
            Output.Add({PublicConst.Blank, WindStandard.Kz(True, False, Z), WindStandard.Kzt(Z), WindStandard.Kd(True), WindStandard.Ke, nLF, KvT, Qht, MaT})
        End If

        ' Records qh as a plain number and Ma as its Parameter in CheckOut.
        With WindStandard.CheckOut
            .Add("qh", Qh.Value)
            .Add("Ma", Ma)
        End With

        Return Output

    End Function

End Class

#End Region
