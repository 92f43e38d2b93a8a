Imports ZalsaDex

#Region "Gabled/Monoslope"

''' <summary>
''' GCp Fig 30.3-2A Overhang.  Includes all the necessary information to implement the Figure
''' This data object, processor and related classes are serialized for making the ResourceFile 
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2a_OH : Inherits A716_CC_Fig30_3_2a_OH
    ''' <summary>
    ''' The A716 base constructor runs first and supplies the zones and criteria. This adds only
    ''' the parapet rules for the corner overhang zones.
    ''' </summary>
    Public Sub New()
        ' Figure 30.3-2A: Next, Add the Criteria specific to this particular figure . . .
        Dim vc3 = New ClsValueCriteriaCollection From {
            New ClsValueCriteria(">=", 3)
        }
        ' With a parapet of 3 or more, a "3_OH" zone takes the "2_OH" values. This applies to
        ' negative values only, since ValidPositive is False.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OH", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3_OH"}, .ValidPositive = False, .ParapetCriteria = vc3})
        ' This is the same rule for the "OHS" zones. Keep the two lines in step.
        SpecialCriteria.Add(New CCSpecialCriteria With {.AlternateClass = Me, .AlternateZone = "2_OHS", .AlternateNotes = NoteSpecial, .ValidZoneTypes = {"3_OHS"}, .ValidPositive = False, .ParapetCriteria = vc3})
    End Sub
End Class

''' <summary>
''' GCp Fig 30.3-2A Floor
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2a_Floor : Inherits A722_CC_Fig30_3_2a
    ''' <summary>
    ''' Zones.Add appends "4+" after any zones the base constructor made, but Criteria is
    ''' replaced outright, so only floor roofs match.
    ''' </summary>
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2A"
        ' The floor takes its wall reference from Figure 30.3-1.
        RefWallFig = "30.3-1"       ' 30.3-2 note
        ImageName = "A722_Fig30_3_1A"
        ' Both negative values are 0, so this floor zone has no suction coefficient, only the
        ' positive line.
        Zones.Add(New CCZones(Me) With {.Zones = {"4+"}, .GCpPositive = New CCZoneLines(10, 500, 1, 0.7), .GCpNegative = New CCZoneLines(10, 500, 0, 0)})
        ' Enclosed/Partially Enclosed/Partially Open only . . .
        Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open"},
                    .ValidRoofTypes = {"Floor"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}}
    End Sub
End Class

''' <summary>
''' A722 Figure 30.3-2b
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2b : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2B"
        ImageName = "A722_Fig30_3_2B"     ' The image to use as a backgroundimage if OMA

        ' This one instance is shared by all three zones, so changing it changes the positive
        ' line of every zone.
        Dim pos As New CCZoneLines(10, 200, 0.6, 0.3)
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 300, -2, -0.5), .DelegateGeometries = Function(x) A722CC.Gabled2BZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 200, -2.7, -1), .DelegateGeometries = Function(x) A722CC.Gabled2BZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 100, -3.6, -1.8), .DelegateGeometries = Function(x) A722CC.Gabled2BZone3(x)})

        'Next, Add the Criteria specific to this particular figure . . .
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 20)}}

        ' Only an area of 50 may be entered by hand for this figure.
        CustomAreas = {50}          ' The Areas we will allow custom entry in the GUI 
    End Sub

End Class
<Serializable()> Public Class A722_CC_Fig30_3_2b_OH : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2B"
        ImageName = "A722_Fig30_3_2B"     ' The image to use as a backgroundimage if OMA

        Dim c2b = New A722_CC_Fig30_3_2b
        Zones.AddRange(Overhang.OH_Zones(Me))

        ' This assigns the same object as c2b.Criteria, not a copy, so the two edits below
        ' change c2b's criteria as well. c2b is not used again after this.
        Criteria = c2b.Criteria                                     ' copy Criteria from Figure 30.3-2b
        ' Monoslope is left out here, while the 2C and 2D overhang figures include it.
        Criteria.ValidRoofTypes = {"Gabled", "Mansard"}        ' Applies to gable and mansard roofs (not monoslope)
        Criteria.ValidZoneTypes = {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}
        CustomAreas = {50}          ' The Areas we will allow custom entry in the GUI 

        ' A fresh 2B instance is passed so its criteria keep the plain zones "1", "2", "3"
        ' rather than the overhang zone list set above.
        SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2b))       ' Special Criteria to deal with OH zones

    End Sub
End Class

''' <summary>
''' A722 Figure 30.3-2c
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2c : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2C"
        ImageName = "A722_Fig30_3_2C"     ' The image to use as a backgroundimage if OMA

        ' This positive line is shared by all three zones.
        Dim pos As New CCZoneLines(10, 200, 0.6, 0.3)
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 200, -1.5, -0.8), .DelegateGeometries = Function(x) A722CC.Gabled2BZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 100, -2.5, -1.2), .DelegateGeometries = Function(x) A722CC.Gabled2BZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 100, -3, -1.4), .DelegateGeometries = Function(x) A722CC.Gabled2BZone3(x)})

        'Next, Add the Criteria specific to this particular figure . . .
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 20), New ClsValueCriteria("<=", 27)}}
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_2c_OH : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2C"
        ImageName = "A722_Fig30_3_2C"     ' The image to use as a backgroundimage if OMA

        Dim c2c = New A722_CC_Fig30_3_2c
        Zones.AddRange(Overhang.OH_Zones(Me))

        Criteria = c2c.Criteria                                           ' copy Criteria from Figure 30.3-2c
        Criteria.ValidRoofTypes = {"Gabled", "Monoslope", "Mansard"}    ' Gable, Monoslope or Mansard roofs
        Criteria.ValidZoneTypes = {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}

        SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2c))       ' Special Criteria to deal with OH zones

    End Sub
End Class

''' <summary>
''' A722 Figure 30.3-2d
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2d : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2D"
        ImageName = "A722_Fig30_3_2D"     ' The image to use as a backgroundimage if OMA

        ' This positive line is shared by all three zones and is higher than on the flatter
        ' figures.
        Dim pos As New CCZoneLines(10, 200, 0.9, 0.5)
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 100, -1.8, -0.8), .DelegateGeometries = Function(x) A722CC.Gabled2DZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 200, -2, -1), .DelegateGeometries = Function(x) A722CC.Gabled2DZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = pos, .GCpNegative = New CCZoneLines(10, 200, -2.5, -1), .DelegateGeometries = Function(x) A722CC.Gabled2DZone3(x)})

        'Next, Add the Criteria specific to this particular figure . . .
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Gabled"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 27), New ClsValueCriteria("<=", 45)}}

        ' Areas of 20 and 50 may be entered by hand here.
        CustomAreas = {20, 50}          ' The Areas we will allow custom entry in the GUI 
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_2d_OH : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2D"
        ImageName = "A722_Fig30_3_2D"     ' The image to use as a backgroundimage if OMA

        Dim c2d = New A722_CC_Fig30_3_2d
        Zones.AddRange(Overhang.OH_Zones(Me))

        Criteria = c2d.Criteria                                           ' copy Criteria from Figure 30.3-2d
        Criteria.ValidRoofTypes = {"Gabled", "Monoslope", "Mansard"}    ' Gable, Monoslope or Mansard roofs
        Criteria.ValidZoneTypes = {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}
        CustomAreas = {20, 50}          ' The Areas we will allow custom entry in the GUI 
        SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2d))       ' Special Criteria to deal with OH zones

    End Sub
End Class

#End Region

#Region "Hipped"
''' <summary>
''' A722 Figure 30.3-2e applied to hipped roofs with Slope &lt;= 7 Deg
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2e_LessThan7Deg : Inherits A722_CC_Fig30_3_2e
    Public Sub New()
        ' The base constructor has already built Criteria. This replaces only its slope rule,
        ' so height, building and zone rules stay those of 2E.
        Criteria.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}
        Dim note = {"A hipped roof with Slope < 7 Deg has been specified, but Fig 30.3-2E covers hipped roofs",
            "and it is only applicable 7 < Slope <= 20 Deg.  The values below are still based upon", "Fig 30.3-2E since it is the best criteria available in the ASCE 7 standard."}.ToList()
        ' The note keeps the 2E coefficients in use for flatter hipped roofs and tells the
        ' user why.
        Warnings.Add("Fig 30.3-2E Hipped < 7 Deg", note, True)
    End Sub
End Class

''' <summary>
''' A722 Figure 30.3-2e
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2e : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2E"
        ImageName = "A722_Fig30_3_2E"     ' The image to use as a backgroundimage if OMA

        ' The three hipped zones share this positive line.
        Dim gcpPos As New CCZoneLines(10, 100, 0.7, 0.3)
        ' Zone 1 reuses the A716 hipped geometry, while zones 2 and 3 use the A722 shapes.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = gcpPos, .GCpNegative = New CCZoneLines(10, 200, -1.8, -0.8), .DelegateGeometries = Function(x) A716CC.HippedZone1(x, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .GCpPositive = gcpPos, .GCpNegative = New CCZoneLines(10, 200, -2.4, -1.3), .DelegateGeometries = Function(x) A722CC.Hipped2EZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .GCpPositive = gcpPos, .GCpNegative = New CCZoneLines(10, 200, -2.6, -1.4), .DelegateGeometries = Function(x) A722CC.Hipped2EZone3(x)})

        'Next, Add the Criteria specific to this particular figure . . .
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 20)}}

        CustomAreas = {50}          ' The Areas we will allow custom entry in the GUI 
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_2e_OH : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2E"
        ImageName = "A722_Fig30_3_2E"     ' The image to use as a backgroundimage if OMA

        Zones.AddRange(Overhang.OH_Zones(Me))           ' Add the OH zones
        ' This is built fresh rather than copied from 2E, so it must be kept in step with the
        ' 2E slope and height rules by hand.
        Dim notSpecial As New ClsMethodCriteria With {            ' Add the Criteria to apply
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 20)}}
        Criteria = notSpecial
        CustomAreas = {50}          ' The Areas we will allow custom entry in the GUI 
        ' A new 2E instance is passed so its own zone list is the one the overhang rules refer
        ' to.
        SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2e))       ' Special Criteria to deal with OH zones

    End Sub
End Class

''' <summary>
''' A722 Figure 30.3-2f
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_2f : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2F"
        ' 2F has no image of its own, so it uses the 2E image.
        ImageName = "A722_Fig30_3_2E"     ' The image to use as a backgroundimage if OMA [use E image for this]

        Dim gcpPos As New CCZoneLines(10, 100, 0.7, 0.3)
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .GCpPositive = gcpPos, .GCpNegative = New CCZoneLines(10, 100, -1.4, -0.8), .DelegateGeometries = Function(x) A716CC.HippedZone1(x, Nothing)})
        ' Zones 2 and 3 share one entry, so both get the same negative line and geometry.
        Zones.Add(New CCZones(Me) With {.Zones = {"2", "3"}, .GCpPositive = gcpPos, .GCpNegative = New CCZoneLines(10, 100, -2, -1), .DelegateGeometries = Function(x) A722CC.Hipped2FZone2_3(x)})

        'Next, Add the Criteria specific to this particular figure . . .
        Criteria = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1", "2", "3"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 20), New ClsValueCriteria("<=", 27)}}

        CustomAreas = {20, 50}          ' The Areas we will allow custom entry in the GUI 
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_2f_OH : Inherits CCFigureBase
    Public Sub New()
        Reference = $"{Ref.Fig}30.3-2F"
        ImageName = "A722_Fig30_3_2E"     ' The image to use as a backgroundimage if OMA (use 32e)

        Zones.AddRange(Overhang.OH_Zones(Me))           ' Add the OH zones
        ' Like the 2E overhang criteria, this is built here and must match the 2F slope range
        ' of >20–27.
        Dim notSpecial As New ClsMethodCriteria With {         ' Add the Criteria to apply
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"}, .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Hipped"}, .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)},
            .ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}, .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 20), New ClsValueCriteria("<=", 27)}}
        Criteria = notSpecial
        CustomAreas = {20, 50}          ' The Areas we will allow custom entry in the GUI 
        SpecialCriteria.AddRange(Overhang.A722_OH_SpecialCriteria_Gabled(New A722_CC_Fig30_3_2f))       ' Special Criteria to deal with OH zones

    End Sub
End Class
#End Region
