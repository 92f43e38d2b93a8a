''' <summary>
''' Defines the roof component-and-cladding figures of the 30.3-2 series, A through D, each as a
''' CCFigureBase subclass whose constructor fills the inherited Reference, ImageName, Zones and
''' Criteria, and for some figures CustomAreas and SpecialCriteria. Each figure has an _OH twin that
''' uses overhang zone names ending in _OH or _OHS, positive lines of zero and no geometry
''' delegates. The slope criteria split the figures into bands: up to 7, above 7 to 20, above 20 to
''' 27, and above 27 to 45. The Alt class reuses the D figure for slopes above 45 and adds a
''' warning. In A and its overhang twin, special criteria keyed on a parapet height of at least 3
''' map zone 3 onto zone 2 of the same figure, or map zones 2 and 3 onto wall zones 4 and 5 of
''' A716_CC_Fig30_3_1.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2a
    Inherits CCFigureBase

    ''' <summary>
    ''' The wall figure number is inserted into the second note string, so the note text follows
    ''' whatever this holds when NoteSpecial is read.
    ''' </summary>
    Public Property RefWallFig As String

    ''' <summary>
    ''' Each read builds a new two-item list from the current Reference and RefWallFig. A caller
    ''' therefore gets text that matches those values at the moment of the read, not at
    ''' construction.
    ''' </summary>
    Public ReadOnly Property NoteSpecial As IEnumerable(Of String)
        Get
            Return New List(Of String) From {$"{Reference} Note 5: Parapet ≥ 3 ft (0.9 m) & θ≤7°, Zone 3 -GCp is equal to those for Zone 2", $"{Reference} Note 5: Parapet ≥ 3 ft (0.9 m) & θ≤7°, Zone 2 & 3 +GCp are equal to wall Zones 4 and 5 respectively, in Fig. {RefWallFig}"}
        End Get
    End Property

    Public Sub New()
        ' Reference and RefWallFig must be set before the SpecialCriteria lines below. Those lines
        ' read NoteSpecial, which captures these values into the note text at that point.
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2A"
        RefWallFig = "30.3-1"
        ImageName = "A716_Fig30_3_2A"

        ' One CCZoneLines object is shared as the positive line of all four zones, so a change
        ' made through any one zone's GCpPositive shows up in all of them.
        Dim gcpPositive As New CCZoneLines(10, 100, 0.3, 0.2)
        Dim collParapet As ClsValueCriteriaCollection

        ' Every CCZoneLines call here takes two ascending numbers and then two numbers of one
        ' sign. Zone 1' starts its negative line at 100 where the other zones start at 10, and it
        ' stops at 1000 where the others stop at 500.
        Zones.Add(New CCZones(Me) With {.Zones = {"1'"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(100, 1000, -0.9, -0.4), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.Gabled2AZone1Prime(x))})

        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 500, -1.7, -1.0), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.Gabled2AZone1(x))})

        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 500, -2.3, -1.4), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.Gabled2AZone2(x))})

        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 500, -3.2, -1.4), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.Gabled2AZone3(x))})

        ' The slope bound of at most 7 is the lowest of the bands. Figures B, C and D pick up from
        ' above 7, so each roof slope up to 45 is covered by one gabled figure.
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof", "Roof Pavers"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled", "Flat"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1", "1'", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria("<=", 7.0)}}
        ' The areas are 20, 50 and 200. D uses only 20 and 50, B uses only 50, and C sets none.
        CustomAreas = {20, 50, 200}

        ' A single parapet criterion of at least 3 is shared by all three special entries below.
        collParapet = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3.0)}
        ' This matches the first note. Zone 3 negative values are taken from zone 2 of this same
        ' figure, and ValidPositive is set to False for the entry.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3"}, .ValidPositive = False, .ParapetCriteria = collParapet})

        ' This matches the second note. Zone 2 positive is taken from wall zone 4 of a new
        ' A716_CC_Fig30_3_1, with ValidNegative set to False. The next entry builds its own
        ' separate instance for zone 5.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1(), .AlternateZone = "4", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"2"}, .ValidNegative = False, .ParapetCriteria = collParapet})

        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A716_CC_Fig30_3_1(), .AlternateZone = "5", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3"}, .ValidNegative = False, .ParapetCriteria = collParapet})


    End Sub
End Class

''' <summary>
''' This is the overhang twin of 30.3-2A. It shares its reference and image with A, uses the _OH and
''' _OHS zone names, and adds Mansard roofs to the valid roof types.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2a_OH
    Inherits CCFigureBase

    Public Property RefWallFig As String

    Public ReadOnly Property NoteSpecial As IEnumerable(Of String)
        Get
            ' Each read builds a complete A716_CC_Fig30_3_2a, including its zones and its two
            ' wall-figure instances, just to return its notes. The text therefore quotes that
            ' object's Reference and RefWallFig, not this class's properties.
            Dim wall As New A716_CC_Fig30_3_2a

            Return wall.NoteSpecial
        End Get
    End Property

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2A"
        RefWallFig = "30.3-1"
        ImageName = "A716_Fig30_3_2A"

        ' All overhang positive lines are zero across both area points, and one shared object
        ' serves every zone in the class.
        Dim gcpPositive As New CCZoneLines(10, 100, 0, 0)
        Dim collParapet As ClsValueCriteriaCollection

        ' This is the only six-argument CCZoneLines in the file. It has three ascending numbers
        ' (10, 100, 500) and three negative values, adding a middle point at 100. The unprimed
        ' zone 1 in A has only two points.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1'_OH", "1_OHS", "1'_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 100, 500, -1.7, -1.6, -1.0)})

        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 500, -2.3, -1.1)})  'Actually, 2_OH should be -1.2, but Figure 27.4-1 says that the wall zones 4 & 5 can also be applied

        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 500, -3.2, -1.1)}) 'Fig 27.4-1 of ASCE7 User note 5

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof", "Roof Pavers"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled", "Flat", "Mansard"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria("<=", 7.0)}}
        CustomAreas = {20, 50, 200}

        collParapet = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 3.0)}
        ' The plain and S-suffixed overhang names are paired one to one. 3_OH maps to 2_OH here,
        ' and the next entry maps 3_OHS to 2_OHS, each with the same parapet criterion and notes.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3_OH"}, .ValidPositive = False, .ParapetCriteria = collParapet}) 'Actually, 2_OH should be -1.2, but Figure 27.4-1 says that the wall zones 4 & 5 can also be applied

        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OHS", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3_OHS"}, .ValidPositive = False, .ParapetCriteria = collParapet}) 'Actually, 2_OH should be -1.2, but Figure 27.4-1 says that the wall zones 4 & 5 can also be applied


    End Sub
End Class

''' <summary>
''' This figure covers gabled roofs with slopes above 7 up to 20. It has three zone groups, and each
''' group draws its geometry from an A716CC helper.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2b
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2B"
        ImageName = "A716_Fig30_3_2B"

        Dim gcpPositive As New CCZoneLines(2, 100, 0.7, 0.3)
        ' The local is reassigned before the second group. The first zone group keeps this earlier
        ' object, because Add has already stored the reference.
        Dim gcpNegative As New CCZoneLines(20, 100, -2.0, -0.5)

        Zones.Add(New CCZones(Me) With {.Zones = {"1", "2e"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones1_2e(x))})

        gcpNegative = New CCZoneLines(10, 250, -3.0, -1.0)
        ' Zones 2n, 2r and 3e share one negative line and one geometry helper. The helper's name
        ' also lists 3r.
        Zones.Add(New CCZones(Me) With {.Zones = {"2n", "2r", "3e"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones2n_2r_3e_3r(x))})

        ' Zone 3r gets a steeper line of its own, from -3.6 to -1.8 ending at 100, but it reuses
        ' the same geometry helper as the 2n group.
        Zones.Add(New CCZones(Me) With {.Zones = {"3r"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 100, -3.6, -1.8), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones2n_2r_3e_3r(x))})

        ' The two slope bounds are read together, so together they give above 7 and at most 20.
        ' Solar panels are allowed, but roof pavers, which A accepts, are not.
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1", "2e", "2n", "2r", "3e", "3r"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 7.0), New ClsValueCriteria("<=", 20.0)}}
        CustomAreas = {50}
    End Sub
End Class

<Serializable()> Public Class A716_CC_Fig30_3_2b_OH
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2B"
        ImageName = "A716_Fig30_3_2B"

        ' The positive local is declared after the negative here, unlike in A and B. Order does
        ' not matter, since both are set before the first Add.
        Dim gcpNegative As New CCZoneLines(20, 100, -2.5, -1.5)
        Dim gcpPositive As New CCZoneLines(10, 100, 0, 0)

        ' The primed names 2' and 3' appear only in this overhang variant. They are grouped with
        ' zones 1 and 2e.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2'_OH", "2'_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        gcpNegative = New CCZoneLines(10, 250, -3.5, -2.0)
        Zones.Add(New CCZones(Me) With {.Zones = {"2n_OH", "2n_OHS", "2r_OH", "2r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        ' 3e and 3' share a line written inline, so no later reassignment of gcpNegative can reach
        ' them.
        Zones.Add(New CCZones(Me) With {.Zones = {"3e_OH", "3e_OHS", "3'_OH", "3'_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 250, -4.1, -1.5)})

        Zones.Add(New CCZones(Me) With {.Zones = {"3r_OH", "3r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(10, 100, -4.7, -2.3)})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled", "Mansard"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1_OH", "1_OHS", "2'_OH", "2'_OHS", "2e_OH", "2e_OHS", "2n_OH", "2n_OHS", "2r_OH", "2r_OHS", "3e_OH", "3e_OHS", "3r_OH", "3r_OHS", "3'_OH", "3'_OHS"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 7.0), New ClsValueCriteria("<=", 20.0)}}
        CustomAreas = {50}
    End Sub
End Class

''' <summary>
''' This figure covers the band above 20 up to 27. It sets no CustomAreas, so it keeps whatever the
''' base class holds.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2c
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2C"
        ImageName = "A716_Fig30_3_2C"

        Dim gcpPositive As New CCZoneLines(2, 100, 0.7, 0.3)
        Dim gcpNegative As New CCZoneLines(20, 300, -1.5, -0.8)

        Zones.Add(New CCZones(Me) With {.Zones = {"1", "2e"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones1_2e(x))})

        gcpNegative = New CCZoneLines(10, 150, -2.5, -1.2)
        Zones.Add(New CCZones(Me) With {.Zones = {"2n", "2r", "3e"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones2n_2r_3e_3r(x))})

        ' Zone 3r starts at 4 and stops at 50, a narrower range than the 10 to 150 used by the
        ' group above it.
        Zones.Add(New CCZones(Me) With {.Zones = {"3r"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(4, 50, -3.6, -1.8), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones2n_2r_3e_3r(x))})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1", "2e", "2n", "2r", "3e", "3r"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 20.0), New ClsValueCriteria("<=", 27.0)}}
    End Sub
End Class

<Serializable()> Public Class A716_CC_Fig30_3_2c_OH
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2C"
        ImageName = "A716_Fig30_3_2C"

        ' Every later group reassigns this local before its Add call. Each of the four zone groups
        ' therefore holds a distinct negative line.
        Dim gcpNegative As New CCZoneLines(20, 350, -2.0, -1.8)
        Dim gcpPositive As New CCZoneLines(10, 100, 0, 0)

        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS", "2e_OH", "2e_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        gcpNegative = New CCZoneLines(10, 150, -3.0, -2.2)
        Zones.Add(New CCZones(Me) With {.Zones = {"2n_OH", "2n_OHS", "2r_OH", "2r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        gcpNegative = New CCZoneLines(10, 150, -3.6, -1.7)
        Zones.Add(New CCZones(Me) With {.Zones = {"3e_OH", "3e_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        gcpNegative = New CCZoneLines(4, 50, -4.7, -2.4)
        Zones.Add(New CCZones(Me) With {.Zones = {"3r_OH", "3r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled", "Mansard"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2n_OH", "2n_OHS", "2r_OH", "2r_OHS", "3e_OH", "3e_OHS", "3r_OH", "3r_OHS"}, .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 20.0), New ClsValueCriteria("<=", 27.0)}}
    End Sub
End Class

''' <summary>
''' This figure covers the steepest band, above 27 up to 45. It groups 2r with zones 1 and 2e, where
''' B and C group 2r with 2n.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2d
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2D"
        ImageName = "A716_Fig30_3_2D"

        Dim gcpPositive As New CCZoneLines(10, 100, 0.9, 0.5)
        Dim gcpNegative As New CCZoneLines(10, 100, -1.8, -0.8)

        Zones.Add(New CCZones(Me) With {.Zones = {"1", "2e", "2r"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones1_2e_2r(x))})

        gcpNegative = New CCZoneLines(10, 200, -2.0, -1.0)
        Zones.Add(New CCZones(Me) With {.Zones = {"2n", "3r"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative, .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZones2n_3r(x))})

        ' The 3e geometry helper is passed Nothing as its second argument. The helpers for the
        ' other groups take only the figure.
        Zones.Add(New CCZones(Me) With {.Zones = {"3e"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(2, 300, -3.2, -1), .DelegateGeometries = New GetZoneGeometries(Function(x As CCFigureBase) A716CC.GabledZone3e(x, Nothing))})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1", "2e", "2r", "2n", "3r", "3e"},
                        .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 27.0), New ClsValueCriteria("<=", 45.0)}}
        CustomAreas = {20, 50}
    End Sub
End Class

''' <summary>
''' This is the overhang twin of D, with the same grouping of 2r with zones 1 and 2e and the same
''' 2-to-300 range for 3e.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2d_OH
    Inherits CCFigureBase

    Public Sub New()
        Reference = $"{ZalsaDex.Ref.Fig}30.3-2D"
        ImageName = "A716_Fig30_3_2D"

        Dim gcpNegative As New CCZoneLines(10, 100, -2.6, -1.6)
        Dim gcpPositive As New CCZoneLines(10, 100, 0, 0)

        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2r_OH", "2r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        gcpNegative = New CCZoneLines(10, 200, -2.8, -1.8)
        Zones.Add(New CCZones(Me) With {.Zones = {"2n_OH", "2n_OHS", "3r_OH", "3r_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = gcpNegative})

        Zones.Add(New CCZones(Me) With {.Zones = {"3e_OH", "3e_OHS"}, .GCpPositive = gcpPositive, .GCpNegative = New CCZoneLines(2, 300, -4.0, -1.8)})

        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}, .ValidRoofTypes = {"Gabled", "Mansard"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60.0)}, .ValidZoneTypes = {"1_OH", "1_OHS", "2e_OH", "2e_OHS", "2r_OH", "2r_OHS", "2n_OH", "2n_OHS", "3e_OH", "3e_OHS", "3r_OH", "3r_OHS"},
                        .SlopeCriteria = New ClsValueCriteriaCollection() From {New ClsValueCriteria(">", 27.0), New ClsValueCriteria("<=", 45.0)}}
        CustomAreas = {20, 50}

    End Sub
End Class

''' <summary>
''' Inheriting from D keeps all of D's zones, reference, image and custom areas. Only the slope band
''' and the warnings change.
''' </summary>
<Serializable()> Public Class A716_CC_Fig30_3_2dAlt
    Inherits A716_CC_Fig30_3_2d

    Public Sub New()
        ' The base constructor has to run first, because it creates the Criteria object that the
        ' next line edits.
        MyBase.New

        ' The slope collection is replaced, not appended to, so D's bounds above 27 and at most 45
        ' are dropped. The only bound left is above 45.
        Criteria.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 45.0)}
        ' The three strings are joined by the reader as one message, with the wording split across
        ' items. The third item begins with a space for that reason.
        Dim msgWarning As List(Of String) = {"A roof with slope > 45 Deg has been specified, but Fig 30.3-2D covers Gabled roofs",
                                             "and it is only applicable 27 <Slope <= 45 Deg.  The values below are still based upon",
                                             " Fig 30.3-2D since is the best criteria available in the ASCE 7 standard."}.ToList
        Warnings.Add(" Fig 30.3-2D Gabled > 45 Deg", msgWarning, True)

    End Sub
End Class
