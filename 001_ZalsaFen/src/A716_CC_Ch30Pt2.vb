' Computes component-and-cladding net pressures for the simplified low-rise method by looking them
' up in the Figure 30.4-1 tables held as resources. The constructor registers the seven figure
' objects, which say which zones and slopes apply, and sets the method criteria for enclosed
' buildings no taller than 60 ft or their least horizontal dimension. Lambda gives a
' height-and-exposure factor. Pnet30 picks a table roof type from the zone, roof type and slope,
' then fills the Pressures list through BuildPressure or BuildPressure2, which filter table rows
' and pass them to GetPressure. Pnet30 sets AreaLocal before any lookup because GetPressure reads
' the area from it.
Imports System.Runtime.CompilerServices
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.XMLResources
Imports ZalsaFen.MainMenuGlobal

<Serializable>
Public Class A716_CC_Ch30Pt2
    Inherits CC_Ch30Pt2Base


    Sub New()

    'Figures associated with this method
        Fig30_4_1_Walls = New A716_CC_Fig30_4_1_Walls
        Fig30_4_1_Flat = New A716_CC_Fig30_4_1_Flat
        Fig30_4_1_Flat_OH = New A716_CC_Fig30_4_1_Flat_OH
        Fig30_4_1_Gabled = New A716_CC_Fig30_4_1_Gabled
        Fig30_4_1_Gabled_OH = New A716_CC_Fig30_4_1_Gabled_OH
        Fig30_4_1_Hipped = New A716_CC_Fig30_4_1_Hipped
        Fig30_4_1_Hipped_OH = New A716_CC_Fig30_4_1_Hipped_OH

        ' Ascending wind speeds that GetPressure passes to the table interpolation together with
        ' the V_ columns. They are set here so every lookup made after construction has them.
        WindSpeed = {95, 100, 105, 110, 115, 120, 130, 140, 150, 160, 180, 190, 200}

        ' Walls is added first, then each roof shape followed by its overhang figure.
        Figures.Add(Fig30_4_1_Walls)
        Figures.Add(Fig30_4_1_Flat)
        Figures.Add(Fig30_4_1_Flat_OH)
        Figures.Add(Fig30_4_1_Gabled)
        Figures.Add(Fig30_4_1_Gabled_OH)
        Figures.Add(Fig30_4_1_Hipped)
        Figures.Add(Fig30_4_1_Hipped_OH)


        Dim criteria0 As New ClsMethodCriteria
        With criteria0
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed"}
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "L-Shaped"}
            ' Both height limits must hold, so a 50 ft building whose least horizontal dimension
            ' is 40 ft fails the second one.
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60), New ClsValueCriteria("<= Least Horizontal Dimension", 0)}
            .MustNotBeCustomRoof = True
        End With
        Dim Criteria As New ClsMethodCriteriaCollection From {criteria0}

        Method = New ClsMethod With {.Name = "Ch 30 Pt 2",
                                     .ToolTip = "Simplified method for low rise buildings.  The building must have a mean roof height h ≤ 60 ft [18.3 m], must be enclosed and conform to wind-borne debris provisions of section 26.12.3, must be regular shaped, must have a not be susceptible to wind induced vibration and it must have either a flat or gable roof with a slope of ≤ 45° or a hipped roof with a slope ≤ 45°.",
                                     .MethodCriteriaCol = Criteria
                                     }

    End Sub

    'Surface Level Variables
    Private Shared ReadOnly Property TableLC1 As DataTable = GetTable(My.Resources.A716_Fig30_4_1_LC1, "Row")
    ''' <summary>
    ''' LC1 and LC2 each give one pressure for a non-overhang zone, and OH gives the overhang
    ''' pressure. They are Shared, so each table is read once from its resource rows named Row and
    ''' then used by every instance.
    ''' </summary>
    Private Shared ReadOnly Property TableLC2 As DataTable = GetTable(My.Resources.A716_Fig30_4_1_LC2, "Row")
    Private Shared ReadOnly Property TableOH As DataTable = GetTable(My.Resources.A716_Fig30_4_1_OH, "Row")

    'Figures dimension
    Private Property Fig30_4_1_Walls As A716_CC_Fig30_4_1_Walls
    Private Property Fig30_4_1_Flat As A716_CC_Fig30_4_1_Flat
    Private Property Fig30_4_1_Flat_OH As A716_CC_Fig30_4_1_Flat_OH
    Private Property Fig30_4_1_Gabled As A716_CC_Fig30_4_1_Gabled
    Private Property Fig30_4_1_Gabled_OH As A716_CC_Fig30_4_1_Gabled_OH
    Private Property Fig30_4_1_Hipped As A716_CC_Fig30_4_1_Hipped
    Private Property Fig30_4_1_Hipped_OH As A716_CC_Fig30_4_1_Hipped_OH

    ''' <summary>
    ''' Returns the adjustment factor for the current height and exposure, taken from the three
    ''' curves below.
    ''' </summary>
    Public Overrides Function Lambda(Optional Ht_Override As Double = 0) As Dimensionless

        'Get the user-defined roof height.
        Dim Ht As Double
        ' An override of zero counts as no override, so a caller can't ask for a height of exactly
        ' zero this way.
        If Not ((Ht_Override).IsZero) Then
            Ht = Ht_Override
        Else
            Ht = ASCE.Standard.Ht
        End If

        'Get the user-define exposure
        Dim exposure As String = ASCE.Standard.Exposure

        'If the Ht is less than 15 ft use 15 ft.
        If Ht < 15 Then
            ' Raising heights below 15 ft to 15 puts them on the flat start of every curve, so 8
            ' ft and 15 ft give the same factor.
            Ht = 15
        End If

        ' Anything above 60 ft gets 99 back, not an interpolated factor.
        If Ht > 60 Then
            'When Ht is greater than 60 the method does not apply; return a placeholder value
            Return Dimensionless.From.Places2(99)
        Else

            Dim Lamda As Double

            ' Each case interpolates between the listed height and factor points. For example,
            ' exposure C at 25 ft lies halfway between (20, 1.29) and (30, 1.40), which gives
            ' 1.345.
            Select Case exposure
                Case "B"
                    Lamda = InterpolateLinLin(Ht, {(0, 0.82),
                                                             (15, 0.82),
                                                             (20, 0.89),
                                                             (30, 1.0),
                                                             (35, 1.05),
                                                             (40, 1.09),
                                                             (45, 1.12),
                                                             (50, 1.16),
                                                             (55, 1.19),
                                                             (60, 1.22)})


                Case "C"
                    Lamda = InterpolateLinLin(Ht, {(0, 1.21),
                                                             (15, 1.21),
                                                             (20, 1.29),
                                                             (30, 1.4),
                                                             (35, 1.45),
                                                             (40, 1.49),
                                                             (45, 1.53),
                                                             (50, 1.56),
                                                             (55, 1.59),
                                                             (60, 1.62)})

                Case "D"
                    Lamda = InterpolateLinLin(Ht, {(0, 1.47),
                                                             (15, 1.47),
                                                             (20, 1.55),
                                                             (30, 1.66),
                                                             (35, 1.7),
                                                             (40, 1.74),
                                                             (45, 1.78),
                                                             (50, 1.81),
                                                             (55, 1.84),
                                                             (60, 1.87)})

            End Select

            ' Takes the base class result object and overwrites only its Value, so whatever else
            ' the base sets on it is kept.
            Dim result As Dimensionless = MyBase.Lambda()
            result.Value = Lamda
            Return result

        End If

    End Function

    ''' <summary>
    ''' Returns the pressures for one zone at the given effective area, using the standard's current
    ''' slope, roof type and wind speed.
    ''' </summary>
    Public Overrides Function Pnet30(Zone As String, _Area As Area) As List(Of Double)

        ' An invalid method or a missing zone gives an empty list and leaves Pressures and
        ' AreaLocal unchanged from the previous call.
        If Not (IsValid) Or Zone Is Nothing Then Return New List(Of Double)

        'Clear pressures
        Pressures.Clear()

        'Set Area = _Area
        AreaLocal = _Area

        'Get slope
        Dim slope As Double = ASCE.Standard.Building.Slope_Deg

        ' Slopes above 45° are looked up as 45°, the top of the table range.
        If slope > 45 Then slope = 45

        ' Folds both overhang zone spellings into _OH, because the tables use only that name.
        Zone = Zone?.Replace("_OHS", "_OH")

        'If zone is a wall set slope to 0
        If Zone.In({"4", "5"}) Then
            slope = 0
        End If


        Dim RoofType As String = ASCE.Standard.Building.RoofType

        Dim roofTypeTable As String
        Dim roofTypeTable1 As String = ""

        ' Wall zones 4 and 5 always read the Walls rows at slope 0, whatever the roof type.
        If Zone.In({"4", "5"}) Then
            roofTypeTable = "Walls"
        Else

            Select Case RoofType
                Case "Gabled", "Flat", "Monoslope"
                    roofTypeTable = "Gabled"
                Case "Hipped"
                    ' Hipped roofs up to 7° use the Gabled rows and those above 20° use the Hipped
                    ' rows. Between the two, both HB_05 and HB_08 rows are read and blended by
                    ' HBCalculate.
                    If slope <= 7 Then
                        roofTypeTable = "Gabled"
                    ElseIf slope > 7 And slope <= 20 Then
                        roofTypeTable = "Hipped_HB_05"
                        roofTypeTable1 = "Hipped_HB_08"
                    Else
                        roofTypeTable = "Hipped"
                    End If
                Case "Mansard"
                    'If the zone is 1' need to set the slope = to zero.
                    If Zone = "1'" Then slope = 0
                    roofTypeTable = "Gabled"
                ' Any roof type not listed here, including L-Shaped, reads the Walls rows.
                Case Else
                    roofTypeTable = "Walls"
            End Select

        End If

        ' An empty second table name means only one row set is needed.
        If IsBlank(roofTypeTable1) Then
            'Normal, build the pressues
            If Zone?.Contains("H") Then

                ' An overhang zone gets a leading 0 and then its TableOH pressure, so it returns
                ' two values, just as a plain zone gets its LC1 and LC2 values.
                Pressures.Add(0)
                BuildPressure(slope, Zone, roofTypeTable, TableOH)
            Else

                BuildPressure(slope, Zone, roofTypeTable, TableLC1)
                BuildPressure(slope, Zone, roofTypeTable, TableLC2)

            End If

        Else

            If Zone.Contains("H") Then

                Pressures.Add(0)
                BuildPressure2(slope, Zone, roofTypeTable, roofTypeTable1, TableOH)
            Else

                BuildPressure2(slope, Zone, roofTypeTable, roofTypeTable1, TableLC1)
                BuildPressure2(slope, Zone, roofTypeTable, roofTypeTable1, TableLC2)

            End If

        End If

        Return Pressures

    End Function

    ''' <summary>
    ''' Runs the same slope, zone and table filter as BuildPressure once for each of the two hipped
    ''' table names. AddPressure2 then turns the two row sets into a single blended pressure.
    ''' </summary>
    Private Sub BuildPressure2(slope As Double, zone As String, roofTypeTable As String, roofTypeTable1 As String, table As DataTable)

        ' Slope bands are open at the bottom and closed at the top. A slope of 20 matches a band
        ' with Min 7 and Max 20, but not one with Min 20.
        If slope.IsNotZero Then
            AddPressure2(From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")) < slope And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("RoofType") = roofTypeTable And
                                        Temp("Zone") = zone,
                                        From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")) < slope And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("RoofType") = roofTypeTable1 And
                                        Temp("Zone") = zone)
        Else

            ' A zero slope can't pass the strict Slope_Min < slope test, so it is matched to the
            ' bands that start at zero.
            AddPressure2(From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")).IsZero And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("RoofType") = roofTypeTable And
                                        Temp("Zone") = zone,
                                        From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")).IsZero And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("RoofType") = roofTypeTable1 And
                                        Temp("Zone") = zone)

        End If

    End Sub

    ''' <summary>
    ''' Picks the rows for one slope band, zone and table roof type from the given table, and adds
    ''' one interpolated pressure to Pressures.
    ''' </summary>
    Private Sub BuildPressure(slope As Double, zone As String, roofTypeTable As String, table As DataTable)

        If slope.IsNotZero Then
            AddPressure(From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")) < slope And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("Zone") = zone And
                                        Temp("RoofType") = roofTypeTable)
        Else
            ' Same zero-slope handling as in BuildPressure2, which is why wall zones, forced to
            ' slope 0, still find rows.
            AddPressure(From Temp As DataRow In table Where
                                        Val(Temp("Slope_Min")).IsZero And
                                        Val(Temp("Slope_Max")) >= slope And
                                        Temp("Zone") = zone And
                                        Temp("RoofType") = roofTypeTable)
        End If

    End Sub

    ''' <summary>
    ''' Interpolates the filtered rows twice: once on the Area column at AreaLocal in square feet,
    ''' and once across the V_ columns at the design speed V, using the WindSpeed list.
    ''' </summary>
    Protected Function GetPressure(QueryResults As EnumerableRowCollection(Of DataRow)) As Double

        Return QueryResults.DoubleInterpolate("Area", AreaLocal.SquareFeet, "V_", ASCE.Standard.V, WindSpeed)

    End Function

    Protected Overrides Sub AddPressure(QueryResults As EnumerableRowCollection(Of DataRow))
        Pressures.Add(GetPressure(QueryResults))
    End Sub
    ''' <summary>
    ''' HB_05 and HB_08 are the row sets for the two height-to-width tables of a hipped roof sloped
    ''' between 7° and 20°.
    ''' </summary>
    Private Sub AddPressure2(HB_05 As EnumerableRowCollection(Of DataRow), HB_08 As EnumerableRowCollection(Of DataRow))

        Dim Press_HB_05 = GetPressure(HB_05)
        Dim Press_HB_08 = GetPressure(HB_08)

        'Based on the building's geometry, calculate the press based on HB_05 and HB_08.

        Pressures.Add(HBCalculate(Press_HB_05, Press_HB_08))

    End Sub

    ''' <summary>
    ''' Chooses between the two hipped pressures using the ratio of building height to the width
    ''' normal to the ridge.
    ''' </summary>
    Private Function HBCalculate(Press_HB_05 As Double, Press_HB_08 As Double) As Double

        Dim HBRatio As Double = ASCE.Standard.Building.Ht() / ASCE.Standard.Building.WidthNorm_To_Ridge

        ' Below 0.5 and above 0.8 the ratio is held at the nearer table. A ratio of 0.65 is
        ' halfway between them, so it gets the mean of the two pressures.
        If HBRatio <= 0.5 Then
            Return Press_HB_05
        ElseIf HBRatio >= 0.8 Then
            Return Press_HB_08
        Else
            Return Interpolate_LinLin(0.5, HBRatio, 0.8, Press_HB_05, Press_HB_08, True)
        End If

    End Function

End Class
