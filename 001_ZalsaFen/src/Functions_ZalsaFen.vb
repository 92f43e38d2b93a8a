' Shared ZalsaFen helpers: a load-factor note, two functions that read a value off a chart between
' two area bounds, and string tables that sort location names into roof, overhang and wall groups.
' ToMWFRSComponent, List_Roof and List_RoofAndOH each keep their own hand-written copy of the
' location strings, so a new location has to be added to each of them to be classed the same way
' everywhere. WindVector turns a direction label into a unit vector along X or Y. The In and NotIn
' extensions filter a panel collection by each panel's MWFRSComponent string.
Imports devDept
Imports ZalsaDex

Module Functions_ZalsaFen

    Public Function LoadFac_String(LF As Double) As String

        ' The format 0.0## keeps one to three decimals, so 1 gives "1.0" and 1.25 gives "1.25".
        Return String.Format("All wind pressures include a Load Factor (LF) of {0:0.0##}", LF)

    End Function

    ''' <summary>
    ''' Interpolates on log10 of area between (LwrArea, LwrVal) and (UprArea, UprVal), with Area
    ''' clamped into that range. Example: bounds 10 and 100, values -1.0 and -0.8, Area 50: Slope is
    ''' 0.2/(2-1) = 0.2, and the result is -1.0 - 0.2*1 + 0.2*1.699 = -0.860.
    ''' </summary>
    Public Function ChartVal(LwrArea As Double, Area As Double, UprArea As Double, LwrVal As Double, UprVal As Double) As Double


        Dim bError As Boolean

        ' The negative-bound check is recorded first, but the clamps below still run, and 999 is
        ' returned afterwards in place of a chart value.
        If LwrArea < 0.0 Then bError = True
        If Area < LwrArea Then Area = LwrArea
        If Area > UprArea Then Area = UprArea
        ' This runs after Area is clamped, so Area is held at the raised bound too. It keeps
        ' Log10(LwrArea) at zero or above.
        If LwrArea < 1.0 Then LwrArea = 1.0
        If Area < LwrArea Then Area = LwrArea

        If bError Then
            If Valretro_ApplicationInfo.IsValretroMasterUser _
                Then ValretroBox.Show(String.Format("Functions_ZalsaFen.ChartVal has an Error: Lwr Area = {0}, Area = {1},  Upr Area {2}", LwrArea, Area, UprArea), "Functions_ZalsaFen.ChartVal", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")

            Return 999
        End If

        ' An Area at either bound, within the 0.01 tolerance passed to IsEqual, returns that
        ' bound's value directly and skips the logarithms.
        If Area.IsEqual(LwrArea, 0.01) Then Return LwrVal
        If Area.IsEqual(UprArea, 0.01) Then Return UprVal

        Dim Slope As Double = (UprVal - LwrVal) / (Math.Log10(UprArea) - Math.Log10(LwrArea))
        Dim offset As Double
        offset = LwrVal - Slope * If(LwrArea > 0, Math.Log10(LwrArea), 0) + Slope * If(Area > 0, Math.Log10(Area), 0)

        Return offset


    End Function


    ''' <summary>
    ''' Same steps as ChartVal but straight-line in area, and a lower bound between 0 and 1 is kept
    ''' as given. Example: bounds 10 and 100, values -1.0 and -0.8, Area 55: Slope is 0.2/90 =
    ''' 0.00222, and the result is -1.0 - 0.0222 + 0.1222 = -0.900.
    ''' </summary>
    Public Function ChartValLinear(LwrArea As Double, Area As Double, UprArea As Double, LwrVal As Double, UprVal As Double) As Double


        Dim bError As Boolean

        If LwrArea < 0.0 Then bError = True
        If Area < LwrArea Then Area = LwrArea
        If Area > UprArea Then Area = UprArea


        If bError Then
            If Valretro_ApplicationInfo.IsValretroMasterUser _
                Then ValretroBox.Show(String.Format("Functions_ZalsaFen.ChartVal has an Error: Lwr Area = {0}, Area = {1},  Upr Area {2}", LwrArea, Area, UprArea), "Functions_ZalsaFen.ChartVal", Windows.MessageBoxButton.OK, Windows.MessageBoxImage.None, Windows.MessageBoxResult.None, "Yes", "No", "Cancel")

            Return 999
        End If

        If Area.IsEqual(LwrArea, 0.01) Then Return LwrVal
        If Area.IsEqual(UprArea, 0.01) Then Return UprVal

        Dim Slope As Double = (UprVal - LwrVal) / (UprArea - LwrArea)
        Dim offset As Double
        offset = LwrVal - Slope * If(LwrArea > 0, LwrArea, 0) + Slope * If(Area > 0, Area, 0)

        Return offset


    End Function

    ''' <summary>
    ''' A new List is built on each call, so callers may change it without affecting later calls;
    ''' IsRoofOH matches its entries as substrings.
    ''' </summary>
    Public Function List_RoofAndOH() As List(Of String)

        Return {"OH_+X",
                "OH_-X",
                "OH_+Y",
                "OH_-Y",
                "OH_+X+Y",
                "OH_+X-Y",
                "OH_-X+Y",
                "OH_-X-Y",
                "OH_END1_-Y",
                "OH_END2_-X",
                "OH_ALL",
                "OH_Flat",
                "OH_END1_-X",
                "OH_END1_-Y",
                "OH_END1_+Y",
                "OH_END2_-X",
                "OH_END2_+X"}.ToList

    End Function

    Public Function List_Roof() As IEnumerable(Of String)

        ' These twelve strings are the same ones ToMWFRSComponent maps to "Roof", so both must
        ' change together.
        Return {"Roof_+X",
           "Roof_-X",
            "Roof_+Y",
            "Roof_-Y",
            "RoofLocations.Flat",
            "Roof",
       "RoofLocations.End1",
            "RoofLocations.End2",
            "Roof_-X-Y",
            "Roof_-X+Y", "Roof_+X-Y", "Roof_+X+Y"}

    End Function
    Public Function List_Floor() As IEnumerable(Of String)

        Return {"Floor"}

    End Function

    Public Function IsRoofOH(description As String) As Boolean

        ' The InAny test on three tokens runs first; only when it fails is each roof/overhang
        ' location tried as a case-insensitive substring through UCase on both sides.
        Return description.InAny({"ROOF",
                                 "END",
                                 "OH"}) OrElse
               List_RoofAndOH.Any(Function(item)
                                      Return UCase(description).Contains(UCase(item))
                                  End Function)

    End Function

    Public Function Contains_OH(AL As List(Of String)) As Boolean

        Dim bContainsOH As Boolean

        ' Compares only the last three characters, upper-cased, so "Wall_oh" matches but
        ' "Wall_OHS" does not; an empty list gives False.
        If AL.Any(Function(item)
                      Return Microsoft.VisualBasic.Right(UCase(item), 3) = "_OH"
                  End Function) Then
            bContainsOH = True
        End If

        Return bContainsOH

    End Function


    Public Function Contains_OHS(AL As List(Of String)) As Boolean

        Dim bContainsOHS As Boolean

        ' Same suffix test, four characters long, so "_OHS" entries match here and never in
        ' Contains_OH.
        If AL.Any(Function(item)
                      Return Microsoft.VisualBasic.Right(UCase(item), 4) = "_OHS"
                  End Function) Then
            bContainsOHS = True
        End If

        Return bContainsOHS

    End Function

    Public Function WindVector(WindDirection As String) As Geometry.Vector3D

        ' Select Case compares the whole string, so a label differing only in case or spacing
        ' reaches Case Else.
        Select Case WindDirection
            Case "Wind Dir +Y", "Normal to Ridge"

                Return New Geometry.Vector3D(0, 1, 0)

            Case "Wind Dir -Y", "Normal to Eave"

                Return New Geometry.Vector3D(0, -1, 0)

            Case "Wind Dir +X", "Parallel to Ridge" 'note: not very intuitive. The vector points in the +x-direction when parallel to ridge. Should be considered a legacy artifact.

                Return New Geometry.Vector3D(1, 0, 0)

            Case "Wind Dir -X", "Parallel to Ridge -X" 'note: not very intuitive. The vector points in the -x-direction when parallel -X to ridge. Should be considered a legacy artifact.

                Return New Geometry.Vector3D(-1, 0, 0)

            Case Else

                ' Unknown labels give Nothing rather than a vector, so callers must check for it
                ' before using the result.
                Return Nothing

        End Select

    End Function

    ''' <summary>
    ''' Returns the ZalsaFen Component for a given location.
    ''' </summary>
    ''' <param name="Location">Typically, "Roof", or "OH". Must match RoofLocations, or other Locations currently defined in project.</param>
    ''' <returns></returns>
    Public Function ToMWFRSComponent(Location As String) As String

        ' Only exact listed strings map to Overhang or Roof; anything else, including an unlisted
        ' overhang such as "OH_END1_+X", is classed as "Wall".
        Select Case Location

            Case "OH_END2_+X", "OH_+X", "OH_-X", "OH_+Y", "OH_-Y", "OH_+X-Y", "OH_+X+Y", "OH_-X-Y", "OH_-X+Y", "OH_-Y-X", "OH_+Y-X", "OH_+Y+X", "OH_-Y+X", "OH_ALL", "OH_Flat", "OH_END1_-Y", "OH_END1_+Y", "OH_END2_-X", "OH_END1_-X", "OH_WALLS"

                Return "Overhang"

            Case "Roof_+X", "Roof_-X", "Roof_+Y", "Roof_-Y", "RoofLocations.Flat", "Roof", "RoofLocations.End1", "RoofLocations.End2", "Roof_-X-Y", "Roof_-X+Y", "Roof_+X-Y", "Roof_+X+Y"

                Return "Roof"

            Case Else

                Return "Wall"

        End Select

    End Function


    <Runtime.CompilerServices.Extension>
    Public Function NotIn(Panels As ClsPanel_Collection, ExcludedMWFRSComponents As IEnumerable(Of String)) As ClsPanel_Collection

        ' Builds a new ClsPanel_Collection from only the panels whose MWFRSComponent string passes
        ' NotIn against the excluded list.
        Return New ClsPanel_Collection(Panels.Where(Function(x) x.MWFRSComponent.NotIn(ExcludedMWFRSComponents)))

    End Function
    <Runtime.CompilerServices.Extension>
    Public Function [In](Panels As ClsPanel_Collection, IncludedMWFRSComponents As IEnumerable(Of String)) As ClsPanel_Collection

        ' The mirror of NotIn: keeps only the panels whose MWFRSComponent passes In against the
        ' included list.
        Return New ClsPanel_Collection(Panels.Where(Function(x) x.MWFRSComponent.In(IncludedMWFRSComponents)))

    End Function

    ''' <summary>
    ''' The entries and entry lists given one by one, flattened into one list.
    ''' </summary>
    Public Function IEntries(ParamArray entries As Object()) As IEnumerable(Of IEntry)
        ' Passes the ParamArray on to ZalsaDex.Extensions.IEntries as one object array, so the
        ' flattening happens entirely there.
        Return ZalsaDex.Extensions.IEntries(entries)
    End Function

End Module
