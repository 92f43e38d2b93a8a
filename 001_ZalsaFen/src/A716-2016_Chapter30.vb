' Sets up components-and-cladding wind pressure lookups for taller buildings. A method class
' gathers figure objects into its inherited Figures collection and attaches a method-level filter
' requiring mean roof height above 60. Each figure class fills in its reference, image,
' pressure-coefficient zones and its own applicability criteria. The two Figure 30.5-1 figures
' keep their own h > 60 rule, while every other figure receives one shared height collection in
' the constructor. All setup happens in constructors, so a figure's zones and criteria are
' complete once it is created and added.
Imports ZalsaDex

#Region "ASCE 7-16"

#Region "Ch 30 Components and Cladding"
''' <summary>
''' Selection container for Chapter 30 Part 3 that computes no pressures itself; it only decides,
''' through the inherited Figures list and the Method criteria, which figures are candidates.
''' </summary>
<Serializable> Public Class A716_CC_Ch30Pt3
    Inherits CC_Ch30Pt3Base

#Region "Figures"
    ''' <summary>
    ''' Only these two figures are public, and both keep the &gt; 60 height rule from their own
    ''' constructors rather than the shared collection.
    ''' </summary>
    Public Property Fig30_5_1 As New A716_CC_Fig30_5_1
    Public Property Fig30_5_1_Walls As New A716_CC_Fig30_5_1_Walls

    ''' <summary>
    ''' Each private figure is created by its property initializer, so it already exists when the
    ''' constructor body replaces its HtCriteria.
    ''' </summary>
    Private Property Fig30_3_2a As New A716_CC_Fig30_3_2a
    Private Property Fig30_3_2a_OH As New A716_CC_Fig30_3_2a_OH
    Private Property Fig30_3_2b As New A716_CC_Fig30_3_2b
    Private Property Fig30_3_2b_OH As New A716_CC_Fig30_3_2b_OH
    Private Property Fig30_3_2c As New A716_CC_Fig30_3_2c
    Private Property Fig30_3_2c_OH As New A716_CC_Fig30_3_2c_OH
    Private Property Fig30_3_2d As New A716_CC_Fig30_3_2d
    Private Property Fig30_3_2d_OH As New A716_CC_Fig30_3_2d_OH
    Private Property Fig30_3_2dAlt As New A716_CC_Fig30_3_2dAlt
    Private Property Fig30_3_2e As New A716_CC_Fig30_3_2e
    Private Property Fig30_3_2e_LessThan7Deg As New A716_CC_Fig30_3_2e_LessThan7Deg
    Private Property Fig30_3_2f As New A716_CC_Fig30_3_2f
    Private Property Fig30_3_2g As New A716_CC_Fig30_3_2g
    Private Property Fig30_3_2h As New A716_CC_Fig30_3_2h
    Private Property Fig30_3_2i As New A716_CC_Fig30_3_2i
    Private Property Fig30_3_5a As New A716_CC_Fig30_3_5a
    Private Property Fig30_3_5a_OH As New A716_CC_Fig30_3_5a_OH
    Private Property Fig30_3_5a_LessThan3Deg As New A716_CC_Fig30_3_5a_LessThan3Deg
    Private Property Fig30_3_5b As New A716_CC_Fig30_3_5b
    Private Property Fig30_3_5b_OH As New A716_CC_Fig30_3_5b_OH
    Private Property Fig30_7_3 As New A716_CC_Fig30_3_7
#End Region
#Region "Special Cases"
    ''' <summary>
    ''' Arched roofs are split into five slope bands, each with an overhang variant, and all ten
    ''' receive the shared height limit below.
    ''' </summary>
    Private Property Arched_LessThan7Deg As New A716_CC_Arched_LessThan7Deg
    Private Property Arched_7to20Deg As New A716_CC_Arched_7to20Deg
    Private Property Arched_20to27Deg As New A716_CC_Arched_20to27Deg
    Private Property Arched_27to45Deg As New A716_CC_Arched_27to45Deg
    Private Property Arched_45to90Deg As New A716_CC_Arched_45to90Deg
    Private Property Arched_LessThan7Deg_OH As New A716_CC_Arched_LessThan7Deg_OH
    Private Property Arched_7to20Deg_OH As New A716_CC_Arched_7to20Deg_OH
    Private Property Arched_20to27Deg_OH As New A716_CC_Arched_20to27Deg_OH
    Private Property Arched_27to45Deg_OH As New A716_CC_Arched_27to45Deg_OH
    Private Property Arched_45to90Deg_OH As New A716_CC_Arched_45to90Deg_OH

#End Region

    ''' <summary>
    ''' Builds the candidate set in three steps: first the two Figure 30.5-1 figures with their own
    ''' rules, then the height-limited figures, then the method filter. It also switches
    ''' UseElevationOnWalls on for this part.
    ''' </summary>
    Public Sub New()
        UseElevationOnWalls = True

        ' These two are added first, so they lead the Figures list, and their criteria are not
        ' touched here.
        Figures.Add(Fig30_5_1)
        Figures.Add(Fig30_5_1_Walls)

        ' One collection instance is shared by every figure below, so changing its contents
        ' changes the height limit for all of them. The value is 90 whatever the variable name
        ' says.
        Dim ht60 As New ClsValueCriteria("<=", 90)
        Dim htCriteria As ClsValueCriteriaCollection = New ClsValueCriteriaCollection From {ht60}

        ' With the method requiring h > 60, these figures are only offered when 60 < h ≤ 90.
        ' Above 90 only the Figure 30.5-1 roof and wall figures remain.
        Fig30_3_2a.Criteria.HtCriteria = htCriteria
        Fig30_3_2a_OH.Criteria.HtCriteria = htCriteria
        Fig30_3_2b.Criteria.HtCriteria = htCriteria
        Fig30_3_2b_OH.Criteria.HtCriteria = htCriteria
        Fig30_3_2c.Criteria.HtCriteria = htCriteria
        Fig30_3_2c_OH.Criteria.HtCriteria = htCriteria
        Fig30_3_2d.Criteria.HtCriteria = htCriteria
        Fig30_3_2d_OH.Criteria.HtCriteria = htCriteria
        Fig30_3_2dAlt.Criteria.HtCriteria = htCriteria
        Fig30_3_2e.Criteria.HtCriteria = htCriteria
        Fig30_3_2e_LessThan7Deg.Criteria.HtCriteria = htCriteria
        Fig30_3_2f.Criteria.HtCriteria = htCriteria
        Fig30_3_2g.Criteria.HtCriteria = htCriteria
        Fig30_3_2h.Criteria.HtCriteria = htCriteria
        Fig30_3_2i.Criteria.HtCriteria = htCriteria
        Fig30_3_5a.Criteria.HtCriteria = htCriteria
        Fig30_3_5a_OH.Criteria.HtCriteria = htCriteria
        Fig30_3_5a_LessThan3Deg.Criteria.HtCriteria = htCriteria
        Fig30_3_5b.Criteria.HtCriteria = htCriteria
        Fig30_3_5b_OH.Criteria.HtCriteria = htCriteria
        Fig30_7_3.Criteria.HtCriteria = htCriteria
        Arched_LessThan7Deg.Criteria.HtCriteria = htCriteria
        Arched_7to20Deg.Criteria.HtCriteria = htCriteria
        Arched_20to27Deg.Criteria.HtCriteria = htCriteria
        Arched_27to45Deg.Criteria.HtCriteria = htCriteria
        Arched_45to90Deg.Criteria.HtCriteria = htCriteria
        Arched_LessThan7Deg_OH.Criteria.HtCriteria = htCriteria
        Arched_7to20Deg_OH.Criteria.HtCriteria = htCriteria
        Arched_20to27Deg_OH.Criteria.HtCriteria = htCriteria
        Arched_27to45Deg_OH.Criteria.HtCriteria = htCriteria
        Arched_45to90Deg_OH.Criteria.HtCriteria = htCriteria

        ' The add order follows the property declarations and fixes the order in which these
        ' figures sit in Figures after the two Figure 30.5-1 entries.
        Figures.Add(Fig30_3_2a)
        Figures.Add(Fig30_3_2a_OH)
        Figures.Add(Fig30_3_2b)
        Figures.Add(Fig30_3_2b_OH)
        Figures.Add(Fig30_3_2c)
        Figures.Add(Fig30_3_2c_OH)
        Figures.Add(Fig30_3_2d)
        Figures.Add(Fig30_3_2d_OH)
        Figures.Add(Fig30_3_2dAlt)
        Figures.Add(Fig30_3_2e)
        Figures.Add(Fig30_3_2e_LessThan7Deg)
        Figures.Add(Fig30_3_2f)
        Figures.Add(Fig30_3_2g)
        Figures.Add(Fig30_3_2h)
        Figures.Add(Fig30_3_2i)
        Figures.Add(Fig30_3_5a)
        Figures.Add(Fig30_3_5a_OH)
        Figures.Add(Fig30_3_5a_LessThan3Deg)
        Figures.Add(Fig30_3_5b)
        Figures.Add(Fig30_3_5b_OH)
        Figures.Add(Fig30_7_3)
        Figures.Add(Arched_LessThan7Deg)
        Figures.Add(Arched_7to20Deg)
        Figures.Add(Arched_20to27Deg)
        Figures.Add(Arched_27to45Deg)
        Figures.Add(Arched_45to90Deg)
        Figures.Add(Arched_LessThan7Deg_OH)
        Figures.Add(Arched_7to20Deg_OH)
        Figures.Add(Arched_20to27Deg_OH)
        Figures.Add(Arched_27to45Deg_OH)
        Figures.Add(Arched_45to90Deg_OH)

        ' Method-level filter for the whole part: structure, building and roof types must be in
        ' these lists, and height must exceed 60. These lists are wider than Figure 30.5-1's own;
        ' for example, Partially Open and Domed are accepted here but absent there. Passing this
        ' filter therefore does not by itself make Figure 30.5-1 apply.
        Method = New ClsMethod() With {.Name = "Ch 30 Pt 3", .ToolTip = "The building must be enclosed or partially enclosed with a mean roof height h > 60 ft [18.3 m], with a flat roof, pitched roof, gable roof, hip roof, mansard roof, arched roof or domed roof.",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection From {
                New ClsMethodCriteria With {
                .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
                .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
                .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Mansard", "Arched", "Domed", "L-Shaped"},
                .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60)}}
            }
            }


    End Sub
End Class

''' <summary>
''' Roof zones 1 to 3 of Figure 30.5-1, each with a pressure-coefficient line and a geometry
''' delegate.
''' </summary>
<Serializable> Public Class A716_CC_Fig30_5_1
    Inherits CCFigureBase
    Public Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A716_Fig30_5_1"

        'Positive Pressures
        Dim GCpPositive As New CCZoneLines(10, 100, 0, 0)

        'Negative Pressures
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 500, -1.4, -0.9), .DelegateGeometries = AddressOf A716CC.HighRiseZone1})
        ' Each zone has its own negative line, with magnitudes growing from zone 1 (-1.4, -0.9)
        ' through zone 2 (-2.3, -1.6) to zone 3 (-3.2, -2.3). All three share the same positive
        ' line instance.
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 500, -2.3, -1.6), .DelegateGeometries = AddressOf A716CC.HighRiseZone2Geometries})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(10, 500, -3.2, -2.3), .DelegateGeometries = AddressOf A716CC.HighRiseZone3Geometries})

        ' Applies only when height exceeds 60 and slope is at most 7, and only to zones 1 to 3.
        ' Arched and Domed are not in the roof list, so an arched roof at h = 120 gets no roof
        ' figure from this class.
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = New String() {"Building", "Solar Panels on Roof", "Roof Pavers", "Solid Sign", "Freestanding Wall"},
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"},
            .ValidRoofTypes = New String() {"Flat", "Monoslope", "Gabled", "Hipped", "Mansard", "Sawtooth", "Stepped", "MultiGabled", "L-Shaped"},
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)},
            .ValidZoneTypes = New String() {"1", "2", "3"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60)}
        }

        ' Fixed list of custom areas; the walls figure uses the same four values.
        CustomAreas = {20, 50, 100, 200}

        ' Zone 3 is redirected to zone 2 of this same figure (AlternateClass is Me) when slope is
        ' at most 10 and parapet is at least 3. For example, a slope of 5 with a parapet of 4
        ' meets both conditions, while a parapet of 2 does not. The note text is passed to
        ' Split_Into_List with 130 and a space before being stored.
        SpecialCriteria.Add(New CCSpecialCriteria() With {.AlternateClass = Me, .AlternateZone = "2",
                            .AlternateNotes = Split_Into_List("Figure 30.5-1: Note 7: Since parapet ≥ 3 ft (0.9 m) & θ ≤ 10°, then Zone 3 treated as Zone 2.", 130, " "c),
                            .ValidZoneTypes = New String() {"3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 10)},
                            .ParapetCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3)}})
    End Sub
End Class
''' <summary>
''' Wall zones 4 and 5 of Figure 30.5-1, using the same reference and image as the roof figure. They
''' are kept as a separate figure so walls carry their own zones and criteria.
''' </summary>
<Serializable> Public Class A716_CC_Fig30_5_1_Walls
    Inherits CCFigureBase
    Public Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A716_Fig30_5_1"

        'Positive Pressures
        Dim GCpPositive As New CCZoneLines(20, 500, 0.9, 0.6)

        'Negative Pressures
        Zones.Add(New CCZones(Me) With {.Zones = {"4"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(20, 500, -0.9, -0.7), .DelegateGeometries = AddressOf A716CC.WallsZone4})
        ' Zone 5 takes the larger negative line (-1.8, -1.0) against zone 4's (-0.9, -0.7), and
        ' both read one shared positive line instance.
        Zones.Add(New CCZones(Me) With {.Zones = {"5"}, .GCpPositive = GCpPositive, .GCpNegative = New CCZoneLines(20, 500, -1.8, -1.0), .DelegateGeometries = AddressOf A716CC.WallsZone5})

        ' Unlike the roof figure, no slope criterion is set and Arched is accepted. An arched
        ' building above 90 therefore still gets wall zones here after the arched roof figures
        ' drop out.
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = New String() {"Building", "Solar Panels on Roof", "Roof Pavers", "Solid Sign", "Freestanding Wall"},
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"},
            .ValidRoofTypes = New String() {"Flat", "Monoslope", "Gabled", "Hipped", "Mansard", "Sawtooth", "Stepped", "MultiGabled", "Arched", "L-Shaped"},
            .ValidZoneTypes = New String() {"4", "5"},
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60)}
        }

        ' Same four custom areas as the roof figure, so both halves of Figure 30.5-1 offer
        ' matching area choices.
        CustomAreas = {20, 50, 100, 200}
    End Sub
End Class

#End Region

#End Region
