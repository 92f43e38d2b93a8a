' Defines serializable components-and-cladding figure classes. Each one fills in, during
' construction, the fields it inherits from CCFigureBase or from another figure: a reference
' string built from Ref.Fig, an image name, a zone list with positive and negative CCZoneLines and
' optional geometry delegates, a ClsMethodCriteria giving the structure, building, roof, height,
' zone and slope ranges it covers, and special criteria that send a zone to another figure or
' zone. Derived figures rely on the base constructor running first, so they either overwrite
' single fields or look up and edit zones and special criteria the base already added. Overhang
' variants, suffixed _OH, repeat a figure with zone names ending in _OH and _OHS and with zero
' positive lines, and the arched classes pass a roof figure, two slope bounds and zone-name arrays
' to ArchModifications.
Imports ZalsaDex

''' <summary>
''' Roof figure for gabled and hipped roofs with slopes above 7 up to 27 and heights up to 60. It
''' has three zones and a hip rule that redirects zone 3 for slopes up to 25.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2b
    Inherits CCFigureBase

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-2B", Ref.Fig)
        ImageName = "A710_Fig30_4_2B_Gabled"

        ' One CCZoneLines instance is created and handed to all three zones below, so zones 1, 2
        ' and 3 share the same positive values and only their negative lines differ.
        Dim Zone1GCpPositive = New CCZoneLines(10, 100, +0.5, +0.3)

        '********************************************************************************
        'Zones(1-3)
        '********************************************************************************
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"1"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -0.9, -0.8), .DelegateGeometries = Function(x) A710CC.Gabled2BZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"2"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.7, -1.2), .DelegateGeometries = Function(x) A710CC.Gabled2BZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"3"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.6, -2.0), .DelegateGeometries = Function(x) A710CC.Gabled2BZone3(x)})

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        ' Together these entries form the applicability test for the figure. The two slope entries
        ' bound the slope from above 7 up to and including 27, so a slope of exactly 7 fails and
        ' 27 passes.
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Gabled", "Hipped"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            .ValidZoneTypes = New String() {"1", "2", "3"}
            ' This range meets A710_CC_Fig30_4_2b_Hipped27to45 and A710_CC_Fig30_4_2c at 27
            ' without overlap: a slope of 27 fits only here, and 27.5 fits only those.
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 27)}
        End With
        Me.Criteria = Criteria

        '********************************************************************************
        'Special criteria
        '********************************************************************************
        Dim AlternateNotes = New String() {"FIGURE 30.3-2B: Notes 7: For hip roofs with slope <= 25°, Zone 3 shall be treated as Zone 2"}
        ' The limit of 25 lies inside this figure's own range of 7 to 27. A hipped roof at 20
        ' meets both, so the note applies, while a hipped roof at 26 or a gabled roof at 20 does
        ' not match this entry.
        Dim AlternateSlope = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 25)}
        ' AlternateClass is Me, so the replacement zone 2 is read from this same figure. The entry
        ' is limited to zone 3 and to hipped roofs, matching the note text.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .AlternateNotes = AlternateNotes, .ValidZoneTypes = New String() {"3"}, .SlopeCriteria = AlternateSlope, .ValidRoofTypes = {"Hipped"}})

    End Sub
End Class

''' <summary>
''' Overhang counterpart of A710_CC_Fig30_4_2b, with the same reference, image, height and slope
''' range. Its zones are named with _OH and _OHS suffixes, its positive lines are zero, and its roof
''' list adds monoslope and mansard.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2b_OH
    Inherits CCFigureBase

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-2B", Ref.Fig)
        ImageName = "A710_Fig30_4_2B_Gabled"

        ' Overhang zones carry no positive values in this figure, so the positive line shared by
        ' all three zones is all zeros.
        Dim Zone1GCpPositive = New CCZoneLines(10, 100, 0, 0)

        '********************************************************************************
        'Zones(1-3)
        '********************************************************************************
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"1_OH", "1_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.2, -2.2)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"2_OH", "2_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.2, -2.2)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"3_OH", "3_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -3.7, -2.5)})
        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Gabled", "Hipped", "Monoslope", "Mansard"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            ' All six overhang names are listed, matching the two names registered for each zone
            ' above.
            .ValidZoneTypes = New String() {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 27)}
        End With
        Me.Criteria = Criteria

        '********************************************************************************
        'Special criteria
        '********************************************************************************
        Dim AlternateNotes = New String() {"FIGURE 30.3-2B: Notes 7: For hip roofs with slope <= 25°, Zone 3 shall be treated as Zone 2"}
        ' The slope limit is the same as in the non-overhang figure. In the redirect that follows,
        ' only 3_OH is named as a valid zone, not 3_OHS, and the target is 2_OH in this same
        ' object.
        Dim AlternateSlope = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 25)}

        ' Use A710_CC_Fig30_4_2b_OH because calling the NEW A710_CC_Fig30_4_2b causes infinite loop
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = AlternateNotes, .ValidZoneTypes = New String() {"3_OH"}, .SlopeCriteria = AlternateSlope, .ValidRoofTypes = {"Hipped"}})

    End Sub
End Class

''' <summary>
''' Hipped roofs above 27 up to 45 reuse the whole A710_CC_Fig30_4_2b setup. The base constructor
''' has already filled Reference, ImageName, Zones and SpecialCriteria before this body runs.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2b_Hipped27to45
    Inherits A710_CC_Fig30_4_2b

    Public Sub New()

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        ' A new ClsMethodCriteria replaces the inherited one instead of editing it, so every field
        ' is restated. Only the roof list (hipped only) and the slope range (above 27 up to 45)
        ' differ from the base.
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Hipped"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            .ValidZoneTypes = New String() {"1", "2", "3"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}
        End With
        ' The inherited special criterion with its limit of 25 stays in SpecialCriteria, even
        ' though 25 lies outside the 27 to 45 range set here.
        Me.Criteria = Criteria

        ' The overhang variant below adds the same key and text, so both steep-hip figures carry
        ' the same explanation.
        Warnings.Add("Hip > 27°", "Hipped roofs > 27 deg are not addressed in the standard, and so we follow Fig 30.4-2B.", False)

    End Sub
End Class


''' <summary>
''' Overhang version of the steep-hip figure. Like A710_CC_Fig30_4_2b_Hipped27to45, it inherits
''' everything from its base and replaces only the criteria, then adds the same warning.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2b_Hipped27to45_OH
    Inherits A710_CC_Fig30_4_2b_OH

    Public Sub New()

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Hipped"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            ' The overhang zone names are restated because this criteria object is new, not the
            ' one the base constructor assigned.
            .ValidZoneTypes = New String() {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}
        End With
        Me.Criteria = Criteria

        Warnings.Add("Hip > 27°", "Hipped roofs > 27 deg are not addressed in the standard, and so we follow Fig 30.4-2B.", False)

    End Sub
End Class


''' <summary>
''' Gabled roofs above 27 up to 45, with higher positive values and milder negative values than
''' 30.4-2B. Zones 2 and 3 get identical lines here.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2c
    Inherits CCFigureBase

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-2C", Ref.Fig)
        ImageName = "A710_Fig30_4_2C"

        ' As in A710_CC_Fig30_4_2b, one instance is shared by all three zones, but with higher
        ' values (+0.9, +0.8 against +0.5, +0.3).
        Dim Zone1GCpPositive = New CCZoneLines(10, 100, +0.9, +0.8)

        '********************************************************************************
        'Zones(1-3)
        '********************************************************************************
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"1"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.0, -0.8), .DelegateGeometries = Function(x) A716CC.GabledZone1(x, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"2"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.2, -1.0), .DelegateGeometries = Function(x) A710CC.Gabled2BZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"3"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -1.2, -1.0), .DelegateGeometries = Function(x) A710CC.Gabled2BZone3(x)})

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            ' Only gabled roofs are listed; in the same slope band, hipped roofs match the
            ' criteria of A710_CC_Fig30_4_2b_Hipped27to45 instead.
            .ValidRoofTypes = New String() {"Gabled"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            .ValidZoneTypes = New String() {"1", "2", "3"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}
        End With
        Me.Criteria = Criteria

    End Sub
End Class


''' <summary>
''' Overhang version of 30.4-2C, in which all three zone pairs share one negative line (-2.0, -1.8)
''' and a zero positive line.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_2c_OH
    Inherits CCFigureBase

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-2C", Ref.Fig)
        ImageName = "A710_Fig30_4_2C"

        Dim Zone1GCpPositive = New CCZoneLines(10, 100, 0, 0)

        '********************************************************************************
        'Zones(1-3)
        '********************************************************************************
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"1_OH", "1_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.0, -1.8)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"2_OH", "2_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.0, -1.8)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"3_OH", "3_OHS"}, .GCpPositive = Zone1GCpPositive, .GCpNegative = New CCZoneLines(10, 100, -2.0, -1.8)})

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            ' Hipped roofs are absent from this list, unlike in the 30.4-2B overhang figure;
            ' A710_CC_Fig30_4_2b_Hipped27to45_OH lists them for this slope band.
            .ValidRoofTypes = New String() {"Gabled", "Monoslope", "Mansard"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            .ValidZoneTypes = New String() {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}
        End With
        Me.Criteria = Criteria

    End Sub
End Class


''' <summary>
''' Stepped roofs: starts from everything A710_CC_Fig30_4_2a builds, points its zone geometries at
''' stepped-roof functions, and adds the low-roof zones 1L and 2L.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_3
    Inherits A710_CC_Fig30_4_2a

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-3", Ref.Fig)
        ImageName = "A716_Fig30_3_3"

        Warnings.Add("Stepped Roof", "Per Notes, Use Fig 30.4-2A except at roof-upper wall intersection(s), Zone 3 shall be treated as Zone 2 and Zone 2 shall be treated as Zone 1.  Positive values of (GCp) equal to those for walls in Fig 30.4-1 shall apply on Zones 1L and 2L", False)

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        ' No slope entry is set, unlike the other roof figures in this file. The zone list
        ' includes the two low-roof zones that are added at the end of the constructor.
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Stepped"}
            .ValidZoneTypes = New String() {"1", "1L", "2", "2L", "3"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        End With
        Me.Criteria = Criteria

        '********************************************************************************
        'Special criteria
        '********************************************************************************
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "1", .ValidZoneTypes = New String() {"1L"}, .ValidPositive = False})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2", .ValidZoneTypes = New String() {"2L"}, .ValidPositive = False})
        ' Each of these two entries builds its own A710_CC_Fig30_4_1 instance.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A710_CC_Fig30_4_1, .AlternateZone = "4", .ValidZoneTypes = New String() {"1L"}, .ValidNegative = False})
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A710_CC_Fig30_4_1, .AlternateZone = "5", .ValidZoneTypes = New String() {"2L"}, .ValidNegative = False})

        '********************************************************************************
        'Zones(1-3)
        '********************************************************************************
        Dim Zone1 As CCZones = CCZonesModule.GetZone(Zones, "1")
        If Zone1 IsNot Nothing Then Zone1.DelegateGeometries = Function(x) A716CC.SteppedZone1(x)

        Dim Zone2 As CCZones = CCZonesModule.GetZone(Zones, "2")
        If Zone2 IsNot Nothing Then Zone2.DelegateGeometries = Function(x) A716CC.SteppedZone2(x)

        Dim Zone3 As CCZones = CCZonesModule.GetZone(Zones, "3")
        If Zone3 IsNot Nothing Then Zone3.DelegateGeometries = Function(x) A716CC.SteppedZone3(x)

        '****************************************************************************************************************************************************************************************************
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"1L"}, .GCpPositive = New CCZoneLines(10, 500, +0.9, +0.63), .GCpNegative = New CCZoneLines(10, 100, -1.8, -1.1), .DelegateGeometries = Function(x) A716CC.SteppedLow_Zone1L(x)})
        Zones.Add(New CCZones(Me) With {.Zones = New String() {"2L"}, .GCpPositive = New CCZoneLines(10, 500, +0.9, +0.63), .GCpNegative = New CCZoneLines(10, 100, -2.8, -1.1), .DelegateGeometries = Function(x) A716CC.SteppedLow_Zone2L(x)})


    End Sub
End Class

''' <summary>
''' Reuses the A716 figure for this slope band, changing the reference and adding a redirect to Fig
''' 30.4-2A for slopes up to 10.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_4_10to30Deg
    Inherits A716_CC_Fig30_3_4_10to30Deg

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-4", Ref.Fig)

        '********************************************************************************
        'Special criteria
        '********************************************************************************
        Dim AlternateNotes = New String() {"FIGURE 30.4-4: Notes 5: For θ ≤ 10°, values of (GCp) from Fig. 30.4-2A shall be used."}
        ' This entry sets only a slope limit, with no zone list or roof list, and its alternate is
        ' a new A710_CC_Fig30_4_2a instance rather than Me.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = New A710_CC_Fig30_4_2a, .AlternateNotes = AlternateNotes, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 10)}})

    End Sub
End Class

''' <summary>
''' Identical to its A716 base apart from the reference string.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_4_30to45Deg
    Inherits A716_CC_Fig30_3_4_30to45Deg

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-4", Ref.Fig)

    End Sub
End Class


''' <summary>
''' Identical to its A716 base apart from the reference string.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_5a
    Inherits A716_CC_Fig30_3_5a

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-5A", Ref.Fig)
    End Sub
End Class

''' <summary>
''' Monoslope roofs at 3 or less reuse A710_CC_Fig30_4_2a's zones unchanged, adding a warning and
''' new criteria.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_5a_LessThan3Deg
    Inherits A710_CC_Fig30_4_2a

    Public Sub New()
        Warnings.Add("Slope ≤ 3°", "Per Note 5 of Fig 30.4-5A for Slope ≤ 3° then Fig 30.4-2A shall be used.", False)

        '********************************************************************************
        'Methods
        '********************************************************************************

        '********************************************************************************
        'Building Criteria
        '********************************************************************************
        Dim Criteria As New ClsMethodCriteria
        ' Unlike the other figures in this file, the replacement criteria set no zone list. Slopes
        ' are allowed only up to 3, so a slope of 3 passes and 3.5 fails.
        With Criteria
            .ValidStructureTypes = New String() {"Building"}
            .ValidBuildingTypes = New String() {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = New String() {"Monoslope"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
            .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 3)}
        End With
        Me.Criteria = Criteria

    End Sub
End Class

''' <summary>
''' Identical to its A716 base apart from the reference string.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_5b
    Inherits A716_CC_Fig30_3_5b

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-5B", Ref.Fig)
    End Sub
End Class

''' <summary>
''' Keeps the A716 figure but points the base's first two special criteria at the A710 versions of
''' Fig 30.4-2A and 30.4-2B.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_6
    Inherits A716_CC_Fig30_3_6

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-6", Ref.Fig)
        ' SpecialNote0to7 and SpecialNote7to10 are base members, and they are read below only
        ' after these two reference strings have been set.
        RefGabled0to7Deg = "30.4-2A"
        RefGabled7to10Deg = "30.4-2B"
        ' Indexes 0 and 1 must already exist in the base's list, or the indexing throws. Going by
        ' the note names, index 0 pairs with the 0 to 7 figure and index 1 with the 7 to 10
        ' figure.
        SpecialCriteria(0).AlternateClass = New A710_CC_Fig30_4_2a
        SpecialCriteria(0).AlternateNotes = SpecialNote0to7
        SpecialCriteria(1).AlternateClass = New A710_CC_Fig30_4_2b
        SpecialCriteria(1).AlternateNotes = SpecialNote7to10

    End Sub
End Class


''' <summary>
''' Identical to its A716 base apart from the reference string.
''' </summary>
<Serializable()> _
Public Class A710_CC_Fig30_4_7
    Inherits A716_CC_Fig30_3_7

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}30.4-7", Ref.Fig)
    End Sub
End Class

'****************************************************************************************************
'Arched
'****************************************************************************************************
<Serializable()> _
Public Class A710_CC_Arched
    Inherits A722_CC_Fig30_3_8

    ''' <summary>
    ''' Arched roofs reuse A722_CC_Fig30_3_8 with a 27.3-3 reference; the slope-band subclasses
    ''' below run this first and then call ArchModifications.
    ''' </summary>
    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.3-3", Ref.Fig)
    End Sub

End Class

''' <summary>
''' The arched classes differ in the figure handed to ArchModifications and in the two slope
''' numbers: 0 and 7 with 30.4-2A, 7 and 27 with 30.4-2B, 27 and 45 with 30.4-2C, and 45 and 90
''' again with 30.4-2C. Each has an _OH twin that uses the overhang figure.
''' </summary>
<Serializable()> _
Public Class A710_CC_Arched_LessThan7Deg
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.3-3", Ref.Fig)
        ImageName = "A705_Fig6_8_LessThan7Deg"

        ' The zone arrays use the plain names 2, 3 and 1, matching the zone names of the
        ' non-overhang figures.
        ArchModifications(New A710_CC_Fig30_4_2a, 0, 7, {"2", "3"}, {""}, {"1"})

    End Sub
End Class

<Serializable()> _
Public Class A710_CC_Arched_LessThan7Deg_OH
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.3-3", Ref.Fig)
        ImageName = "A705_Fig6_8_LessThan7Deg"

        ' The overhang call lists the _OH and _OHS names in place of the plain ones, and its last
        ' array adds the primed names 1'_OH and 1'_OHS.
        ArchModifications(New A710_CC_Fig30_4_2a_OH, 0, 7, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1_OHS", "1'_OH", "1'_OHS"})

    End Sub
End Class

<Serializable()> _
Public Class A710_CC_Arched_7to27Deg
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' The bounds 7 and 27 match the slope range that A710_CC_Fig30_4_2b sets for itself.
        ArchModifications(New A710_CC_Fig30_4_2b, 7, 27, {"2", "3"}, {""}, {"1"})
    End Sub

End Class

<Serializable()> _
Public Class A710_CC_Arched_7to27Deg_OH
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' Same zone arrays as the other overhang arched classes; only the figure and the slope
        ' bounds change.
        ArchModifications(New A710_CC_Fig30_4_2b_OH, 7, 27, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1_OHS", "1'_OH", "1'_OHS"})
    End Sub

End Class

<Serializable()> _
Public Class A710_CC_Arched_27to45Deg
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' The bounds 27 and 45 match the slope range set in A710_CC_Fig30_4_2c.
        ArchModifications(New A710_CC_Fig30_4_2c, 27, 45, {"2", "3"}, {""}, {"1"})
    End Sub

End Class

<Serializable()> _
Public Class A710_CC_Arched_27to45Deg_OH
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' Overhang twin of the class above, with A710_CC_Fig30_4_2c_OH and the overhang zone
        ' names.
        ArchModifications(New A710_CC_Fig30_4_2c_OH, 27, 45, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1_OHS", "1'_OH", "1'_OHS"})
    End Sub

End Class

<Serializable()> _
Public Class A710_CC_Arched_45to90Deg
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' No roof figure in this file covers slopes above 45, so 30.4-2C is passed again, this
        ' time with bounds 45 and 90.
        ArchModifications(New A710_CC_Fig30_4_2c, 45, 90, {"2", "3"}, {""}, {"1"})
    End Sub

End Class

<Serializable()> _
Public Class A710_CC_Arched_45to90Deg_OH
    Inherits A710_CC_Arched

    Public Sub New()
        '********************************************************************************
        'Properties
        '********************************************************************************
        Reference = String.Format("{0}27.4-3", Ref.Fig)
        ImageName = "A705_Fig6_8_7to45Deg"
        ' Twin of the class above, using the overhang figure and zone names.
        ArchModifications(New A710_CC_Fig30_4_2c_OH, 45, 90, {"2_OH", "3_OH", "2_OHS", "3_OHS"}, {""}, {"1_OH", "1_OHS", "1'_OH", "1'_OHS"})
    End Sub

End Class
