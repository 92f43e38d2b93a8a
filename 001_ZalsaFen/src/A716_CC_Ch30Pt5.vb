' Defines the component-and-cladding figures and method for two roof groups. The first is a
' mansard-roof table figure for enclosed buildings. The second is the Ch 30 Pt 5 method for open
' buildings, which owns three figures: monoslope, pitched and troughed. Each figure constructor
' sets a reference label and an image name, registers zone labels bound to geometry delegates on
' A716CC, and sets the criteria that decide where it applies. The method class adds its figure
' fields to Figures in its constructor. It also reports the zone labels and picks a diagram from
' the current roof type.
Imports ZalsaDex

<Serializable> Public Class A716_CC_Tbl30_6_2_Mansard
 Inherits CCFigureBase

#Region " Constructor "
 ''' <summary>
 ''' Every setting is made here, after the base constructor, so nothing about the table changes
 ''' after construction.
 ''' </summary>
 Sub New()
 MyBase.New()

 ' The reference text is the shared table prefix followed by the table number.
 Reference = Ref.Tbl & "30.6-2"
 ImageName = "A716_Table30_6_2_Mansard"

 ' Each zone label gets its own CCZones entry tied to this figure through Me, so the primed zone
 ' 1' is separate from zone 1 and has its own geometry.
 Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone1})
 Zones.Add(New CCZones(Me) With {.Zones = {"1'"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone1Prime})
 Zones.Add(New CCZones(Me) With {.Zones = {"2e"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone2e})
 Zones.Add(New CCZones(Me) With {.Zones = {"2n"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone2n})
 Zones.Add(New CCZones(Me) With {.Zones = {"2r"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone2r})
 Zones.Add(New CCZones(Me) With {.Zones = {"3r"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone3r})
 Zones.Add(New CCZones(Me) With {.Zones = {"3e"}, .DelegateGeometries = AddressOf A716CC.Part4MansardZone3e})

 ' Enclosed buildings, height ≤ 160 ft, roof slope > 7° to ≤ 45°
 Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                        .ValidBuildingTypes = {"Enclosed"},
                                        .ValidRoofTypes = {"Mansard"},
                                        .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 160)},
                                        .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 45), New ClsValueCriteria(">", 7)},
                                        .MustNotBeCustomRoof = True}

 End Sub
#End Region

End Class

''' <summary>
''' Holds the open-building method; its criteria accept only open, non-custom roofs of the troughed,
''' pitched or open monoslope types.
''' </summary>
<Serializable> Public Class A716_CC_Ch30Pt5
 Inherits CC_Ch30Pt5Base

#Region " Constructor "
 ''' <summary>
 ''' The figure fields below are initialized right after MyBase.New returns, so they already exist
 ''' when this body adds them to Figures.
 ''' </summary>
 Sub New()
 MyBase.New()

#Region " Figures "
 ' ===========================================================
 ' Add Figures
 ' ===========================================================
 Figures.Add(Fig30_7_1)
 ' Figures keep the order they are added: monoslope, then pitched, then troughed.
 Figures.Add(Fig30_7_2)
 Figures.Add(Fig30_7_3)

#End Region

#Region " Method  "
 ' ====================================================================================================
 ' Method Description
 ' ====================================================================================================
 Method = New ClsMethod With {.Name = "Ch 30 Pt 5",
        .ToolTip = "Applies to Open buildings of all heights that has a pitched free roof, monoslope free roof or troughed free roof.",
        .MethodCriteriaCol = New ClsMethodCriteriaCollection _
                                    From {New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                                                      .ValidBuildingTypes = {"Open"},
                                                                      .ValidRoofTypes = {"Troughed", "Pitched", "Open Monoslope"},
                                                                      .MustNotBeCustomRoof = True}}}

#End Region

 End Sub
#End Region

#Region " Figure Fields "
 ''' <summary>
 ''' Each method instance creates its own three figure objects.
 ''' </summary>
 Private Fig30_7_1 As New A716_CC_Fig30_7_1
 Private Fig30_7_2 As New A716_CC_Fig30_7_2
 Private Fig30_7_3 As New A716_CC_Fig30_7_3
#End Region

 ''' <summary>
 ''' The fixed labels 1, 2 and 3 match the zones that each of the three figures below registers.
 ''' </summary>
 Public Overrides Function GetZones() As IEnumerable(Of String)
 Return {"1", "2", "3"}
 End Function

 Public Overrides Function CC_Image() As System.Drawing.Image
 ' Picks the diagram from the current roof type name. Any name other than Troughed or Pitched,
 ' such as Open Monoslope, falls through to the Fig30_8_1 resource.
 Select Case MainMenuGlobal.ASCE.Standard.Building.CurrentRoofType.RoofTypeName
  Case "Troughed" : Return My.Resources.A710_Fig30_8_3
  Case "Pitched" : Return My.Resources.A710_Fig30_8_2
  Case Else : Return My.Resources.A710_Fig30_8_1
 End Select
 End Function
End Class

<Serializable> Public Class A716_CC_Fig30_7_1
 Inherits CCFigureBase

#Region " Constructor "
 Sub New()
 MyBase.New()

 Reference = Ref.Fig & "30.7-1"
 ImageName = ""

 ' The three zone labels use the open monoslope geometry delegates.
 Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = AddressOf A716CC.OpenMonoslopeZone1})
 Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = AddressOf A716CC.OpenMonoslopeZone2})
 Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = AddressOf A716CC.OpenMonoslopeZone3})

 Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                        .ValidBuildingTypes = {"Open"},
                                        .ValidRoofTypes = {"Open Monoslope"},
                                        .MustNotBeCustomRoof = True}
 ' Only one custom area, 50, is set for this figure.
 CustomAreas = {50.0}
 End Sub
#End Region

End Class

<Serializable> Public Class A716_CC_Fig30_7_2
 Inherits CCFigureBase

#Region " Constructor "
 Sub New()
 MyBase.New()

 Reference = Ref.Fig & "30.7-2"
 ImageName = ""

 Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone1})
 Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone2})
 Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone3})

 Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                        .ValidBuildingTypes = {"Open"},
                                        .ValidRoofTypes = {"Pitched"},
                                        .MustNotBeCustomRoof = True}
 CustomAreas = {50.0}
 End Sub
#End Region

End Class

<Serializable> Public Class A716_CC_Fig30_7_3
 Inherits CCFigureBase

#Region " Constructor "
 Sub New()
 MyBase.New()

 Reference = Ref.Fig & "30.7-3"
 ImageName = ""

 ' Uses the same pitched-roof zone delegates as Fig30_7_2; the two figures differ only in
 ' reference and accepted roof type.
 Zones.Add(New CCZones(Me) With {.Zones = {"1"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone1})
 Zones.Add(New CCZones(Me) With {.Zones = {"2"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone2})
 Zones.Add(New CCZones(Me) With {.Zones = {"3"}, .DelegateGeometries = AddressOf A716CC.OpenPitchedZone3})

 ' Matches only troughed roofs, so only one of the three figures accepts a given roof type.
 Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Building"},
                                        .ValidBuildingTypes = {"Open"},
                                        .ValidRoofTypes = {"Troughed"},
                                        .MustNotBeCustomRoof = True}
 CustomAreas = {50.0}
 End Sub
#End Region

End Class
