' Defines the appurtenance method (Ch 30 Pt 6) with its canopy figure, a module of four shared
' bin, silo and tank criteria, and the Ch 30 Pt 7 method built from them. The Pt 6 method accepts
' either rooftop equipment or a canopy of height ≤ 60. Its appurtenance figures come from a Pt 1
' or Pt 3 instance, chosen by building height each time they are read. The canopy figure gives
' fixed GCp lines for the upper and lower surfaces. For the combined surfaces, its negative values
' come from two step functions of CanopyHcHe. The Pt 7 method combines the four module criteria so
' that any one of them can qualify a structure.
Imports ZalsaDex

<Serializable> Public Class A716_CC_Ch30Pt6
 Inherits CC_Ch30Pt6Base

#Region " Fields "
 ''' <summary>
 ''' The initializer runs before the constructor body, so the figure exists when it is added to
 ''' Figures.
 ''' </summary>
 Public Property Fig30_11_1AB As New A716_CC_Fig30_11_1AB
 ''' <summary>
 ''' Both part instances are created for every Pt 6 object, and AppurtenanceFigures only chooses
 ''' between them.
 ''' </summary>
 Private ReadOnly A716CCCh30Pt1 As New A716_CC_Ch30Pt1
 Private ReadOnly A716CCCh30Pt3 As New A716_CC_Ch30Pt3
#End Region

#Region " Properties "
 Public Overrides ReadOnly Property AppurtenanceFigures As CC_PartFigureBase
 Get
 ' Re-evaluated on every read. A building height of 60 gives the Pt 1 figures, and 61 gives the Pt
 ' 3 figures.
 Return If(MainMenuGlobal.ASCE.Building.Ht(Nothing) <= 60, A716CCCh30Pt1, A716CCCh30Pt3)
 End Get
 End Property
#End Region

#Region " Constructor "
 Sub New()
 MyBase.New()

#Region " Figures "
 Figures.Add(Fig30_11_1AB)
#End Region

#Region " Method  "
 ' Criteria 1 checks only the structure type, so rooftop equipment matches at any height.
 Dim Criteria1 As New ClsMethodCriteria With {.Description = "Criteria 1",
                                              .ValidStructureTypes = {"Rooftop Equipment"}}
 Dim Criteria2 As New ClsMethodCriteria With {.Description = "Criteria 2",
                                              .ValidStructureTypes = {"Canopy"},
                                              .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}}
 Dim CriteriaCol As New ClsMethodCriteriaCollection From {Criteria1, Criteria2}
 ' Turning off AllCriteriaMustBeMet lets a structure qualify by meeting either Criteria 1 or
 ' Criteria 2 instead of both.
 CriteriaCol.AllCriteriaMustBeMet = False

 Method = New ClsMethod With {.Name = "Ch 30 Pt 6",
        .ToolTip = "Applies to building appurtenances such as roof overhangs, parapets and Canopies.",
        .MethodCriteriaCol = CriteriaCol}
#End Region

 ' The special exposure B criteria are switched off for this method.
 SpecialExposureBCriteria = False
 End Sub
#End Region

End Class

''' <summary>
''' The canopy figure applies to canopies with height ≤ 60, the same limit as Criteria 2 of the Pt 6
''' method.
''' </summary>
<Serializable> Public Class A716_CC_Fig30_11_1AB
 Inherits CCFigureBase

#Region " Constructor "
 Sub New()
 MyBase.New()

 Reference = Ref.Fig & "30.11-1A/B"
 ImageName = "A716_Fig30_11_1_CC"

 ' The single CPI object is the positive line for both the upper and the lower surface, so both
 ' zones refer to the same instance.
 Dim CPI = New CCZoneLines(10, 100, 0.8, 0.6)
 Zones.Add(New CCZones(Me) With {.Zones = {"Upper Surface"}, .GCpPositive = CPI, .GCpNegative = New CCZoneLines(10, 100, -1.15, -0.75)})
 Zones.Add(New CCZones(Me) With {.Zones = {"Lower Surface"}, .GCpPositive = CPI, .GCpNegative = New CCZoneLines(10, 100, -0.8, -0.65)})
 ' The combined-surface negative line passes its bounds and values as delegates, so its values
 ' come from LowerGCp and UpperGCp and follow CanopyHcHe.
 Zones.Add(New CCZones(Me) With {.Zones = {"Upr & Lwr Surf"}, .GCpPositive = New CCZoneLines(10, 100, 0.9, 0.65), .GCpNegative = New CCZoneLines(Function() 10, Function() 100, AddressOf LowerGCp, AddressOf UpperGCp)})

 Criteria = New ClsMethodCriteria With {.ValidStructureTypes = {"Canopy"},
                                        .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}}

 ' Two custom areas are set, 20 and 50.
 CustomAreas = {20, 50}
 End Sub
#End Region

#Region " Properties "
 ''' <summary>
 ''' A step function with no interpolation. CanopyHcHe ≤ 0.5 gives -0.6, ≥ 0.9 gives -1.4, and
 ''' anything between gives -0.9; for example, 0.7 gives -0.9.
 ''' </summary>
 Private Function LowerGCp() As Double
 Select Case CanopyHcHe
  Case Is <= 0.5 : Return -0.6
  Case Is >= 0.9 : Return -1.4
  Case Else : Return -0.9
 End Select
 End Function

 ''' <summary>
 ''' Uses the same breakpoints as LowerGCp with different steps: ≤ 0.5 gives -0.5, ≥ 0.9 gives -1.1,
 ''' and values between, such as 0.7, give -0.65.
 ''' </summary>
 Private Function UpperGCp() As Double
 Select Case CanopyHcHe
  Case Is <= 0.5 : Return -0.5
  Case Is >= 0.9 : Return -1.1
  Case Else : Return -0.65
 End Select
 End Function
#End Region

End Class

''' <summary>
''' Module fields are shared, so every Pt 7 method instance refers to these same four criteria
''' objects. All four require height ≤ 120, diameter &lt; 120 and slenderness strictly between 0.25
''' and 4. They differ in isolated or grouped placement, slope range and roof type.
''' </summary>
Public Module A716_Ch30P7_Criteria
 Public Criteria_BinIsolatedA As New ClsMethodCriteria With {.Description = "Bin Option 1 - Isolated, θ<10°, Roof is [Flat, Conical, Domed]",
                                                                          .ValidStructureTypes = {"Bin", "Silo", "Tank"},
                                                                          .ValidBinRoofTypes = {"Flat", "Conical", "Domed"},
                                                                          .BinMustBeIsolated = True,
                                                                          .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 10)},
                                                                          .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 120)},
                                                                          .DiameterCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 120)},
                                                                          .SlendernessCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 0.25, "<", 4)}}

 ''' <summary>
 ''' Slope must be between 10 and 30 inclusive. A conical roof at exactly 10 fails Option 1 (&lt;
 ''' 10) and passes here, while a slope of 31 passes no option.
 ''' </summary>
 Public Criteria_BinIsolatedB As New ClsMethodCriteria With {.Description = "Bin Option 2 - Isolated, Slope ≥ 10°, Conical Roof",
                                                                          .ValidStructureTypes = {"Bin", "Silo", "Tank"},
                                                                          .ValidBinRoofTypes = {"Conical"},
                                                                          .BinMustBeIsolated = True,
                                                                          .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 10, "<=", 30)},
                                                                          .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 120)},
                                                                          .DiameterCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 120)},
                                                                          .SlendernessCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 0.25, "<", 4)}}

 ''' <summary>
 ''' The same limits as Option 1, but for bins that must be grouped instead of isolated.
 ''' </summary>
 Public Criteria_BinGroupedA As New ClsMethodCriteria With {.Description = "Bin Option 3 - Grouped, θ < 10°, Roof is [Flat, Conical, Domed]",
                                                                         .ValidStructureTypes = {"Bin", "Silo", "Tank"},
                                                                         .ValidBinRoofTypes = {"Flat", "Conical", "Domed"},
                                                                         .BinMustBeGroup = True,
                                                                         .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 10)},
                                                                         .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 120)},
                                                                         .DiameterCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 120)},
                                                                         .SlendernessCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 0.25, "<", 4)}}

 ''' <summary>
 ''' The same limits as Option 2, but for grouped bins.
 ''' </summary>
 Public Criteria_BinGroupedB As New ClsMethodCriteria With {.Description = "Bin Option 4 - Grouped, θ ≥ 10°, Conical Roof",
                                                                         .ValidStructureTypes = {"Bin", "Silo", "Tank"},
                                                                         .ValidBinRoofTypes = {"Conical"},
                                                                         .BinMustBeGroup = True,
                                                                         .SlopeCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">=", 10, "<=", 30)},
                                                                         .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 120)},
                                                                         .DiameterCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<", 120)},
                                                                         .SlendernessCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 0.25, "<", 4)}}

End Module


<Serializable> Public Class A716_CC_Ch30Pt7
 Inherits CC_Ch30Pt7Base

#Region " Fields "
 ''' <summary>
 ''' Five figures are created per instance, and the constructor adds them in declaration order.
 ''' </summary>
 Public Property Fig30_12_2A As New A716_CC_Fig30_12_2A
 Public Property Fig30_12_2B As New A716_CC_Fig30_12_2B
 Public Property Fig30_12_3A As New A716_CC_Fig30_12_3A
 Public Property Fig30_12_3B As New A716_CC_Fig30_12_3B
 Public Property Fig30_12_4 As New A716_CC_Fig30_12_4
#End Region

#Region " Constructor "
 Sub New()
 MyBase.New()

#Region " Figures "
 Figures.Add(Fig30_12_2A)
 Figures.Add(Fig30_12_2B)
 Figures.Add(Fig30_12_3A)
 Figures.Add(Fig30_12_3B)
 Figures.Add(Fig30_12_4)
#End Region

#Region " Method  "
 Dim CriteriaCol As New ClsMethodCriteriaCollection From {Criteria_BinIsolatedA, Criteria_BinIsolatedB,
                                                          Criteria_BinGroupedA, Criteria_BinGroupedB}
 ' With AllCriteriaMustBeMet off, meeting any one of the four bin options qualifies the structure.
 CriteriaCol.AllCriteriaMustBeMet = False

 Method = New ClsMethod With {.Name = "Ch 30 Pt 7",
        .ToolTip = "Circular Bins, Silos and Tanks with height and diameter ≤ 120 ft [36.6 m]",
        .MethodCriteriaCol = CriteriaCol}

#End Region

 End Sub
#End Region

#Region " Properties "
 Private Shared Function RefCCEqn() As String
 ' With tornado loads on, this takes the Ch 32 bin equation reference, otherwise the Ch 30 one;
 ' the chosen text is passed through Brackets.
 Return If(MainMenuGlobal.ASCE.Standard.UseTornadoLoads, Ref.Ch32.CCBin.Equation, Ref.Ch30.Bin.Equation).Brackets
 End Function

 Private Shared Function TornadoDesc() As String
 ' Gives the suffix _Tornado only when tornado loads are on, and no suffix otherwise.
 Return If(Not MainMenuGlobal.ASCE.Standard.UseTornadoLoads, "", "_Tornado")
 End Function
#End Region

End Class
