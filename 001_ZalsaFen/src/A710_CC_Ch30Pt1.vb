' Builds the components-and-cladding setup for Chapter 30 Part 1. A method holder owns one
' instance of each figure class and registers them in Figures, then sets the method's name,
' tooltip and two height-based criteria sets. Each figure class fills only inherited state in its
' constructor: a Reference built from Ref.Fig, an image name, zones that pair positive and
' negative coefficient lines with geometry delegates, a Criteria stating the roofs it fits, and
' SpecialCriteria that substitute another zone's values when the parapet rule ">= 3" is met.
' A710_CC_Fig30_4_1 takes everything from A716_CC_Fig30_3_1 and changes only its reference.
Imports ZalsaDex

''' <summary>
''' Each figure is held twice, as a private property and as an entry in Figures, and both refer to
''' the same object.
''' </summary>
<Serializable> _
Public Class A710_CC_Ch30Pt1
    Inherits CC_Ch30Pt1Base

    ''' <summary>
    ''' Property initializers run after MyBase.New returns and before the rest of Sub New, so every
    ''' figure exists by the time the Figures.Add calls below run.
    ''' </summary>
    Private Property Fig30_4_1 As New A710_CC_Fig30_4_1
    Private Property Fig30_4_2a As New A710_CC_Fig30_4_2a
    Private Property Fig30_4_2a_OH As New A710_CC_Fig30_4_2a_OH
    Private Property Fig30_4_2b As New A710_CC_Fig30_4_2b
    Private Property Fig30_4_2b_OH As New A710_CC_Fig30_4_2b_OH
    Private Property Fig30_4_2b_Hipped27to45 As New A710_CC_Fig30_4_2b_Hipped27to45
    Private Property Fig30_4_2b_Hipped27to45_OH As New A710_CC_Fig30_4_2b_Hipped27to45_OH
    Private Property Fig30_4_2c As New A710_CC_Fig30_4_2c
    Private Property Fig30_4_2c_OH As New A710_CC_Fig30_4_2c_OH
    Private Property Fig30_4_3 As New A710_CC_Fig30_4_3
    Private Property Fig30_4_4_10to30Deg As New A710_CC_Fig30_4_4_10to30Deg
    Private Property Fig30_4_4_30to45Deg As New A710_CC_Fig30_4_4_30to45Deg
    Private Property Fig30_4_5a As New A710_CC_Fig30_4_5a
    Private Property Fig30_4_5a_LessThan3Deg As New A710_CC_Fig30_4_5a_LessThan3Deg
    Private Property Fig30_4_5b As New A710_CC_Fig30_4_5b
    Private Property Fig30_4_6 As New A710_CC_Fig30_4_6
    Private Property Fig30_4_7 As New A710_CC_Fig30_4_7
    Private Property Arched_LessThan7Deg As New A710_CC_Arched_LessThan7Deg
    Private Property Arched_7to27Deg As New A710_CC_Arched_7to27Deg
    Private Property Arched_27to45Deg As New A710_CC_Arched_27to45Deg
    Private Property Arched_45to90Deg As New A710_CC_Arched_45to90Deg
    Private Property Arched_LessThan7Deg_OH As New A710_CC_Arched_LessThan7Deg_OH
    Private Property Arched_7to27Deg_OH As New A710_CC_Arched_7to27Deg_OH
    Private Property Arched_27to45Deg_OH As New A710_CC_Arched_27to45Deg_OH
    Private Property Arched_45to90Deg_OH As New A710_CC_Arched_45to90Deg_OH

    ''' <summary>
    ''' Overrides the base Figures with a new list for each instance. Figures keep the order in
    ''' which they are added below: the 30.4 figures first, then the arched variants, plain ones
    ''' before overhang ones.
    ''' </summary>
    Public Overrides Property Figures As New List(Of CCFigureBase)

    Public Sub New()
        MyBase.New

        Figures.Add(Fig30_4_1)
        Figures.Add(Fig30_4_2a)
        Figures.Add(Fig30_4_2a_OH)
        Figures.Add(Fig30_4_2b)
        Figures.Add(Fig30_4_2b_OH)
        Figures.Add(Fig30_4_2b_Hipped27to45)
        Figures.Add(Fig30_4_2b_Hipped27to45_OH)
        Figures.Add(Fig30_4_2c)
        Figures.Add(Fig30_4_2c_OH)
        Figures.Add(Fig30_4_3)
        Figures.Add(Fig30_4_4_10to30Deg)
        Figures.Add(Fig30_4_4_30to45Deg)
        Figures.Add(Fig30_4_5a)
        Figures.Add(Fig30_4_5a_LessThan3Deg)
        Figures.Add(Fig30_4_5b)
        Figures.Add(Fig30_4_6)
        Figures.Add(Fig30_4_7)
        Figures.Add(Arched_LessThan7Deg)
        Figures.Add(Arched_7to27Deg)
        Figures.Add(Arched_27to45Deg)
        Figures.Add(Arched_45to90Deg)
        Figures.Add(Arched_LessThan7Deg_OH)
        Figures.Add(Arched_7to27Deg_OH)
        Figures.Add(Arched_27to45Deg_OH)
        Figures.Add(Arched_45to90Deg_OH)

        ' First criteria set: a building of the listed building and roof kinds whose height is at
        ' most 60.
        Dim Criteria1 As New ClsMethodCriteria With {.Description = "Criteria 1",
                                                     .ValidStructureTypes = {"Building"},
                                                     .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
                                                     .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"},
                                                     .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}}

        ' Second set adds a check against the least horizontal dimension, passed 0 as its value,
        ' ahead of the same 60 limit. For example, a height of 50 with a least horizontal
        ' dimension of 40 fails this set's first entry but still meets Criteria1's "<= 60".
        Dim Criteria2 As New ClsMethodCriteria With {.Description = "Criteria 2",
                                                     .ValidStructureTypes = {"Building"},
                                                     .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
                                                     .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"},
                                                     .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<= Least Horizontal Dimension", 0), New ClsValueCriteria("<=", 60)}}

        Dim Criteria As New ClsMethodCriteriaCollection From {Criteria1, Criteria2}

        ' Cleared so the collection is not told to require both sets; how a single passing set is
        ' treated is decided inside ClsMethodCriteriaCollection.
        Criteria.AllCriteriaMustBeMet = False

        ' Assigned last, so the criteria collection is complete when it is stored in Method
        ' together with the name and tooltip.
        Method = New ClsMethod With {.Name = "Ch 30 Pt 1",
                                     .ToolTip = "Applies to Enclosed and Partially enclosed Low-rise buildings.  A low rise building is on in which is a building that has mean roof height h	<= 60 ft [18 m] and the Mean roof height h does not exceed the least horizontal dimension.",
                                     .MethodCriteriaCol = Criteria}

    End Sub

End Class

''' <summary>
''' Shares its zones, coefficients and criteria with its base class and replaces only Reference,
''' after the base constructor has set its own value.
''' </summary>
<Serializable> _
Public Class A710_CC_Fig30_4_1
    Inherits A716_CC_Fig30_3_1

    Public Sub New()
        MyBase.New()
        ' Combines the figure prefix from Ref.Fig with this figure's number.
        Reference = $"{Ref.Fig}30.4-1"
    End Sub

End Class

''' <summary>
''' Figure for gabled or flat roofs with a slope of at most 7. It has three roof zones and
''' substitutions that depend on the parapet.
''' </summary>
<Serializable> _
Public Class A710_CC_Fig30_4_2a
    Inherits CCFigureBase

    Public Sub New()
        MyBase.New()

        Reference = $"{Ref.Fig}30.4-2A"

        ImageName = "A710_Fig30_4_2A"

        'Figure 2A - GableHip
        Dim GCPp As New CCZoneLines(10, 100, 0.3, 0.2)

        ' Each zone entry names its labels and a delegate that works out that zone's geometry from
        ' x through A710CC.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"},
                                        .GCpPositive = GCPp,
                                        .GCpNegative = New CCZoneLines(10, 100, -1, -0.9),
                                         .DelegateGeometries = Function(x) A710CC.Gabled2AZone1(x)})

        Zones.Add(New CCZones(Me) With {.Zones = {"2"},
                                        .GCpPositive = GCPp,
                                        .GCpNegative = New CCZoneLines(10, 100, -1.8, -1.1),
                                                .DelegateGeometries = Function(x) A710CC.Gabled2AZone2(x)})

        Zones.Add(New CCZones(Me) With {.Zones = {"3"},
                                        .GCpPositive = GCPp,
                                        .GCpNegative = New CCZoneLines(10, 100, -2.8, -1.1),
                                                .DelegateGeometries = Function(x) A710CC.Gabled2AZone3(x)})

        'Gable Criteria

        Dim GableCriteria As New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                                         .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
                                                         .ValidRoofTypes = {"Gabled", "Flat"},
                                                         .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
                                                         .ValidZoneTypes = {"1", "2", "3"},
                                                         .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}}

        ' Its ValidZoneTypes list the same three labels as the zones added above.
        Criteria = GableCriteria

        ' One note list is shared by all three substitutions below.
        Dim Fig30_4_1Note As List(Of String) = Split_Into_List("FIGURE 30.3-2A: Note 5: Parapet ≥ 3 ft (0.9 m) & θ ≤ 7°, -GCp in Zone 3 shall be equal to those for Zone 2, and +GCp in Zones 2 and 3 shall be set equal to those for wall Zones 4 and 5, respectively, in Fig. 30.3-1.", 130)

        ' One parapet rule serves all three substitutions. A parapet height of 3 meets ">= 3"; a
        ' height of 2.5 does not.
        Dim ParapetCriteria1 As New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3)}

        ' Applies to the negative side only, because ValidPositive is False: zone 3 takes zone 2
        ' from this same figure, as the note text states.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me,
                                                        .AlternateZone = "2",
                                                        .AlternateNotes = Fig30_4_1Note,
                                                        .ValidZoneTypes = {"3"},
                                                        .ValidPositive = False,
                                                        .ParapetCriteria = ParapetCriteria1})

        ' Applies to the positive side only: zone 2 takes zone 4 from a new A710_CC_Fig30_4_1
        ' instance. The next entry does the same for zone 3 with zone 5.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A710_CC_Fig30_4_1,
                                                        .AlternateZone = "4",
                                                        .AlternateNotes = Fig30_4_1Note,
                                                        .ValidZoneTypes = {"2"},
                                                        .ValidNegative = False,
                                                        .ParapetCriteria = ParapetCriteria1})

        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A710_CC_Fig30_4_1,
                                                        .AlternateZone = "5",
                                                        .AlternateNotes = Fig30_4_1Note,
                                                        .ValidZoneTypes = {"3"},
                                                        .ValidNegative = False,
                                                        .ParapetCriteria = ParapetCriteria1})

    End Sub

End Class
''' <summary>
''' Overhang counterpart of Figure 30.4-2A. It uses the same reference and image, but its zone
''' labels carry _OH and _OHS suffixes and its positive coefficients are zero.
''' </summary>
<Serializable> _
Public Class A710_CC_Fig30_4_2a_OH
    Inherits CCFigureBase

    Public Sub New()
        MyBase.New()

        Reference = $"{Ref.Fig}30.4-2A"

        ImageName = "A710_Fig30_4_2A"

        'Figure 2A - GableHip

        Dim GCpNZ As New CCZoneLines(10, 100, 0, 0)

        ' Uses a six-argument form, three leading numbers followed by three values, unlike the
        ' four-argument lines in the plain figure.
        Dim GcpNeg As New CCZoneLines(10, 100, 500, -1.7, -1.6, -1.1)

        ' Covers four labels, including the primed and _OHS variants, and takes its geometry from
        ' A716CC rather than A710CC.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1'_OH", "1_OHS", "1'_OHS"},
                                        .GCpPositive = GCpNZ,
                                        .GCpNegative = GcpNeg,
                                         .DelegateGeometries = Function(x) A716CC.Gabled2AZone1(x)})

        Dim GCpNeg3 As New CCZoneLines(10, 100, 500, -1.7, -1.6, -1.1)

        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"},
                                        .GCpPositive = GCpNZ,
                                        .GCpNegative = New CCZoneLines(10, 100, 500, -1.7, -1.6, -1.1),
                                                    .DelegateGeometries = Function(x) A716CC.Gabled2AZone2(x)})

        ' Zone 3 labels use a four-argument line with -2.8 and -0.8 and set no geometry delegate.
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"},
                                                        .GCpPositive = GCpNZ,
                                                        .GCpNegative = New CCZoneLines(10, 100, -2.8, -0.8)})

        ' Accepts more roof types than the plain figure, adding Monoslope and Mansard, and lists
        ' all eight overhang labels.
        Dim GableCriteria As New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                                        .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
                                                        .ValidRoofTypes = {"Gabled", "Flat", "Monoslope", "Mansard"},
                                                        .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
                                                        .ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"},
                                                        .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}}

        Criteria = GableCriteria


        Dim Fig30_4_1Note As List(Of String) = Split_Into_List("FIGURE 30.3-2A: Notes 5: Parapet ≥ 3 ft (0.9 m) & θ ≤ 7°, -GCp in Zone 3 shall be equal to those for Zone 2, and +GCp in Zones 2 and 3 shall be set equal to those for wall Zones 4 and 5, respectively, in Fig. 30.3-1.", 130)

        Dim ParapetCriteria1 As New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3)}

        ' Negative-only substitutions pair 3_OH with 2_OH and, in the next entry, 3_OHS with 2_OHS
        ' from this figure, under the same parapet rule. No positive substitutions are registered
        ' for the overhang figure.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me,
                                                        .AlternateZone = "2_OH",
                                                        .AlternateNotes = Fig30_4_1Note,
                                                        .ValidZoneTypes = {"3_OH"},
                                                        .ValidPositive = False,
                                                        .ParapetCriteria = ParapetCriteria1})

        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me,
                                                        .AlternateZone = "2_OHS",
                                                        .AlternateNotes = Fig30_4_1Note,
                                                        .ValidZoneTypes = {"3_OHS"},
                                                        .ValidPositive = False,
                                                        .ParapetCriteria = ParapetCriteria1})

    End Sub

End Class
