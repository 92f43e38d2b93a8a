' Registers the Figure 30.5-1 components-and-cladding figures for this chapter part, and loads the
' pressure table and wind-speed list that go with them. Each figure class sets its reference text,
' its image name and a ClsMethodCriteria that states which structures it applies to. The criteria
' cover building and roof type, zone names, a mean height of at most 60 and, for gabled roofs, a
' slope range. Flat and hipped figures bind zone names to geometry delegates here. Gabled figures
' and the wall figure add no zones and take them from their inherited constructors.
Imports ZalsaDex

<Serializable()>
Public Class A710_CC_Ch30Pt2
    Inherits CC_Ch30Pt2Base

    Sub New()
        'Determination of Design Wind Loads

        Figures.Add(Fig30_5_1_Walls)
        Figures.Add(Fig30_5_1_Flat)
        Figures.Add(Fig30_5_1_Flat_OH)
        Figures.Add(Fig30_5_1_Hipped)
        Figures.Add(Fig30_5_1_Hipped_OH)
        Figures.Add(Fig30_5_1_Gabled_Less7)
        Figures.Add(Fig30_5_1_Gabled_Less7_OH)
        Figures.Add(Fig30_5_1_Gabled_Greater7)
        Figures.Add(Fig30_5_1_Gabled_Greater7_OH)

        ' Takes the "Calc_Press" table from the embedded A710_Fig30_5_1 XML resource.
        TablePressure = XMLResources.GetTable(My.Resources.A710_Fig30_5_1, "Calc_Press")
        ' Nine ascending speeds, not evenly spaced: steps of 5, then 10, then 20.
        WindSpeed = {110, 115, 120, 130, 140, 150, 160, 180, 200}
    End Sub

    ''' <summary>
    ''' Each chapter instance builds its own figure objects, and every figure class below is marked
    ''' Serializable like this class.
    ''' </summary>
    Private Property Fig30_5_1_Walls As New A710_CC_Fig30_5_1_Walls

    Private Property Fig30_5_1_Flat As New A710_CC_Fig30_5_1_Flat

    Private Property Fig30_5_1_Flat_OH As New A710_CC_Fig30_5_1_Flat_OH

    Private Property Fig30_5_1_Hipped As New A710_CC_Fig30_5_1_Hipped

    Private Property Fig30_5_1_Hipped_OH As New A710_CC_Fig30_5_1_Hipped_OH

    Private Property Fig30_5_1_Gabled_Less7 As New A710_CC_Fig30_5_1_Gabled_Less7

    Private Property Fig30_5_1_Gabled_Less7_OH As New A710_CC_Fig30_5_1_Gabled_Less7_OH

    Private Property Fig30_5_1_Gabled_Greater7 As New A710_CC_Fig30_5_1_Gabled_Greater7

    Private Property Fig30_5_1_Gabled_Greater7_OH As New A710_CC_Fig30_5_1_Gabled_Greater7_OH


End Class

#Region "Figures"


#Region "Walls"

<Serializable()>
Public Class A710_CC_Fig30_5_1_Walls
    Inherits A716_CC_Fig30_3_1


    ''' <summary>
    ''' Adds no zones, so any zone list comes from the inherited constructor. Only the reference,
    ''' image and criteria are replaced after the base constructor has run.
    ''' </summary>
    Sub New()

        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Walls"


        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Flat", "Gabled", "Hipped"}
        m.ValidZoneTypes = {"4", "5"}

        ' The single "<=" entry means a height of exactly 60 passes and 60.5 does not.
        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}

        m.MustNotBeCustomRoof = True
        Criteria = m

    End Sub


End Class
#End Region

#Region "Flat"

<Serializable()>
Public Class A710_CC_Fig30_5_1_Flat
    Inherits CCFigureBase


    Sub New()

        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Flat"


        ' The lambda defers the geometry call until the zone's geometry is asked for, passing its
        ' argument straight to the shared A710CC routine.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone3(x)})

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Flat"}
        m.ValidZoneTypes = {"1", "2", "3"}

        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}

        m.MustNotBeCustomRoof = True
        Criteria = m

    End Sub


End Class

<Serializable()>
Public Class A710_CC_Fig30_5_1_Flat_OH
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ' Reuses the plain flat-roof image, so the overhang figure differs only in its zone names.
        ImageName = "A710_Fig30_5_1_Flat"

        ' Both the "_OH" and "_OHS" names of a zone share the geometry routine of the plain zone,
        ' so the overhang zone takes the same outline as zone 1.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone1(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"}, .DelegateGeometries = Function(x) A710CC.Part2FlatZone3(x)})

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Flat"}
        ' Lists exactly the six names bound in Zones above.
        m.ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}

        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub

End Class

#End Region

#Region "Hipped"

<Serializable()>
Public Class A710_CC_Fig30_5_1_Hipped
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Hipped"

        ' Zones 1 and 3 reuse the A716CC hipped routines with Nothing as the second argument. Zone
        ' 2 uses the A710CC part-2 routine instead.
        Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = Function(x) A716CC.HippedZone1(x, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = Function(x) A710CC.Part2HippedZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = Function(x) A716CC.HippedZone3(x, Nothing)})

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Hipped"}
        m.ValidZoneTypes = {"1", "2", "3"}

        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}

        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Fig30_5_1_Hipped_OH
    Inherits CCFigureBase

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Hipped"

        ' Same geometry mix as the plain hipped figure, under the overhang zone names.
        Zones.Add(New CCZones(Me) With {.Zones = {"1_OH", "1_OHS"}, .DelegateGeometries = Function(x) A716CC.HippedZone1(x, Nothing)})
        Zones.Add(New CCZones(Me) With {.Zones = {"2_OH", "2_OHS"}, .DelegateGeometries = Function(x) A710CC.Part2HippedZone2(x)})
        Zones.Add(New CCZones(Me) With {.Zones = {"3_OH", "3_OHS"}, .DelegateGeometries = Function(x) A716CC.HippedZone3(x, Nothing)})

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Hipped"}
        m.ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}

        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub

End Class
#End Region

#Region "Gabled"

<Serializable()>
Public Class A710_CC_Fig30_5_1_Gabled_Less7
    Inherits A710_CC_Fig30_4_2a

    ''' <summary>
    ''' The zones come from A710_CC_Fig30_4_2a. These assignments run after its constructor, so they
    ''' override its reference, image and criteria.
    ''' </summary>
    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Gabled_Less7"
        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Gabled"}
        m.ValidZoneTypes = {"1", "2", "3"}

        ' A slope of exactly 7 satisfies this "<=" entry but fails the ">" 7 entry of the Greater7
        ' figures, so 7 lands only here and 7.1 only there.
        m.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}
        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub

End Class

<Serializable()>
Public Class A710_CC_Fig30_5_1_Gabled_Less7_OH
    Inherits A710_CC_Fig30_4_2a_OH

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ImageName = "A710_Fig30_5_1_Gabled_Less7"
        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Gabled"}
        ' Unlike the other overhang figures, this one also accepts the "1'_OH" and "1'_OHS" zone
        ' names.
        m.ValidZoneTypes = {"1_OH", "1_OHS", "1'_OH", "1'_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}

        m.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 7)}
        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub
End Class

<Serializable()>
Public Class A710_CC_Fig30_5_1_Gabled_Greater7
    Inherits A710_CC_Fig30_4_2b

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ' The image name uses "Great7" as written, shared by both Greater7 classes.
        ImageName = "A710_Fig30_5_1_Gabled_Great7"

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Gabled"}
        m.ValidZoneTypes = {"1", "2", "3"}


        ' Holds a lower bound of ">" 7 and an upper bound of "<=" 45. A slope of 46 fails the
        ' second entry.
        m.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m

    End Sub

End Class

<Serializable()>
Public Class A710_CC_Fig30_5_1_Gabled_Greater7_OH
    Inherits A710_CC_Fig30_4_2b_OH

    Sub New()
        Reference = Ref.Fig & "30.5-1"
        ' Shares the image of the non-overhang Greater7 figure.
        ImageName = "A710_Fig30_5_1_Gabled_Great7"

        Dim m As New ClsMethodCriteria
        m.ValidStructureTypes = {"Building"}
        m.ValidBuildingTypes = {"Enclosed"}
        m.ValidRoofTypes = {"Gabled"}
        ' No "1'" zone names here, in contrast to the Less7 overhang figure.
        m.ValidZoneTypes = {"1_OH", "1_OHS", "2_OH", "2_OHS", "3_OH", "3_OHS"}


        m.SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 7), New ClsValueCriteria("<=", 45)}
        m.HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        m.MustNotBeCustomRoof = True
        Criteria = m
    End Sub

End Class


#End Region

#End Region
