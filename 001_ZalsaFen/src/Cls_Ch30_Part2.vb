' Sets up the A705 component-and-cladding wind calculations for two height ranges by filling in
' figure lists, lookup tables and selection criteria on inherited base classes. A705_CC_Ch30Pt2
' loads a pressure table, registers nine figures and limits itself to enclosed buildings up to 60
' ft; its Pressure builds both a display equation and a lazily evaluated WindPress.
' A705_CC_Ch30Pt3 attaches one shared height criterion to seven figures and accepts buildings over
' 60 ft. The Figure 6-17 classes reuse inherited figure logic, retitle it, and for roofs redirect
' zone 3 to zone 2 under a parapet and slope condition.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports ZalsaDex.Ref

#Region "A705 Version"

#Region "Figure 6-3"
<Serializable>
Public Class A705_CC_Ch30Pt2
    Inherits CC_Ch30Pt2Base

#Region "Figures"

    ''' <summary>
    ''' Property initializers run before the constructor body, so these nine instances already exist
    ''' when New adds them to Figures.
    ''' </summary>
    Private Property Fig6_3_Walls As A710_CC_Fig30_5_1_Walls = New A710_CC_Fig30_5_1_Walls
    Private Property Fig6_3_Flat As A710_CC_Fig30_5_1_Flat = New A710_CC_Fig30_5_1_Flat
    Private Property Fig6_3_Flat_OH As A710_CC_Fig30_5_1_Flat_OH = New A710_CC_Fig30_5_1_Flat_OH
    Private Property Fig6_3_Hipped As A710_CC_Fig30_5_1_Hipped = New A710_CC_Fig30_5_1_Hipped
    Private Property Fig6_3_Hipped_OH As A710_CC_Fig30_5_1_Hipped_OH = New A710_CC_Fig30_5_1_Hipped_OH
    Private Property Fig6_3_Gabled_Less7 As A710_CC_Fig30_5_1_Gabled_Less7 = New A710_CC_Fig30_5_1_Gabled_Less7
    Private Property Fig6_3_Gabled_Less7_OH As A710_CC_Fig30_5_1_Gabled_Less7_OH = New A710_CC_Fig30_5_1_Gabled_Less7_OH
    Private Property Fig6_3_Gabled_Greater7 As A710_CC_Fig30_5_1_Gabled_Greater7 = New A710_CC_Fig30_5_1_Gabled_Greater7
    Private Property Fig6_3_Gabled_Greater7_OH As A710_CC_Fig30_5_1_Gabled_Greater7_OH = New A710_CC_Fig30_5_1_Gabled_Greater7_OH

#End Region

    Public Sub New
        Figures.Add(Fig6_3_Walls)
        Figures.Add(Fig6_3_Flat)
        Figures.Add(Fig6_3_Flat_OH)
        Figures.Add(Fig6_3_Hipped)
        Figures.Add(Fig6_3_Hipped_OH)
        Figures.Add(Fig6_3_Gabled_Less7)
        Figures.Add(Fig6_3_Gabled_Less7_OH)
        Figures.Add(Fig6_3_Gabled_Greater7)
        Figures.Add(Fig6_3_Gabled_Greater7_OH)

        ' The "Calc_Press" table is read from the embedded A705_Fig6_3 XML resource once, at
        ' construction.
        TablePressure = XMLResources.GetTable(My.Resources.A705_Fig6_3, "Calc_Press")
        ' Twelve wind speeds in ascending order; WindSpeed receives this integer array as it
        ' stands.
        Dim Lows = {85, 90, 100, 105, 110, 120, 125, 130, 140, 145, 150, 170}
        WindSpeed = Lows

        ' Each roof collection pairs a name with a roof type and passes comparison strings and
        ' numbers to ClsRoofCriteria; how the entries combine is decided by those classes.
        Dim RoofCrit_Flat As New ClsRoofCriteriaCollection("A705 Method 1 Flat", "Flat") From {
            New ClsRoofCriteria(">=", 0)
        }

        Dim RoofCrit_Gabled As New ClsRoofCriteriaCollection("A705 Method 1 Gabled", "Gabled") From {
            New ClsRoofCriteria(">=", 0),
            New ClsRoofCriteria(">", 45, 0)
        }

        Dim RoofCrit_Hipped As New ClsRoofCriteriaCollection("A705 Method 1 Hipped", "Hipped") From {
            New ClsRoofCriteria(">=", 0, 0),
            New ClsRoofCriteria(">", 7),
            New ClsRoofCriteria(">", 27, 0)
        }

        ' A building qualifies only if it is an enclosed "Building" with height at or below 60,
        ' matches one of the three roof collections and does not use a custom roof.
        Dim Crit4 = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed"},
            .RoofCriteria = New List(Of ClsRoofCriteriaCollection) From {
                RoofCrit_Flat, RoofCrit_Gabled, RoofCrit_Hipped},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 60)},
            .MustNotBeCustomRoof = True
        }

        ' Crit4 is the only entry, so every condition in it applies to this "Simplified" method.
        Method = New ClsMethod With {
            .Name = "Simplified",
            .ToolTip = "Section 6.4.1.2 which Applies to a special class of buildings designated as enclosed simple diaphragm buildings, with h<= 60 ft [18.3 m].  The building is regular-shaped and confirms to the wind-borne debris provisions of Section 6.5.9.3.  The building has either a flat roof, a gable roof with Slope <= 45 Deg or a Hipped roof with Slope <= 27 Deg.",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection From {
                Crit4
            }
        }

    End Sub

    Public Overrides Function Pressure(ByVal CC As ClsCC, IsUplift As Boolean) As Units.WindPress
        ' The uplift flag picks between Pun30 and Pdn30, and that single choice feeds both the
        ' equation text and the computed value.
        Dim Nom = If(IsUplift, Pun30(CC), Pdn30(CC))
        ' The text joins the five factors with "•" in the same order they are multiplied below,
        ' followed by the chapter subscript.
        Dim Eq As String = String.Format("{0}•{1}•{2}•{3}•{4} {5}",
                                         Lambda(0),
                                         Kzt,
                                         I,
                                         Nom,
                                         LF,
                                         Ref.Ch30.Part2.Equation.Subscript)
        Dim W As New WindPress(Me, "P", Eq,,, "Pressure") With {
            .BaseOverrideGet = Function(x As A705_CC_Ch30Pt2) x.Lambda(0).Value * x.Kzt.Value * x.I.Value * Nom.Value * x.LF.Value,
            .SetDefaultPsfKPa = True,
            .ToolTip = "Pressure on surface where positive (+) values are acting TOWARD the surface and negative (-) are acting away from the surface."}
        Return W
    End Function

End Class
#End Region

#End Region

#Region "Part 3 Version"
<Serializable>
Public Class A705_CC_Ch30Pt3
    Inherits CC_Ch30Pt3Base

#Region "Figures"

    Public Property Fig6_17 As A705_CC_Fig6_17 = New A705_CC_Fig6_17
    Public Property Fig6_17_Walls As A705_CC_Fig6_17_Walls = New A705_CC_Fig6_17_Walls
    Private Property Fig6_11B As A705_CC_Fig6_11B = New A705_CC_Fig6_11B
    Private Property Fig6_11C As A705_CC_Fig6_11C = New A705_CC_Fig6_11C
    Private Property Fig6_11D As A705_CC_Fig6_11D = New A705_CC_Fig6_11D
    Private Property Fig6_11B_OH As A705_CC_Fig6_11B_OH = New A705_CC_Fig6_11B_OH
    Private Property Fig6_11C_OH As A705_CC_Fig6_11C_OH = New A705_CC_Fig6_11C_OH
    Private Property Fig6_11D_OH As A705_CC_Fig6_11D_OH = New A705_CC_Fig6_11D_OH
    Private Property Fig6_14B As A705_CC_Fig6_14b = New A705_CC_Fig6_14b
    Public Property Fig6_8_LessThan7Deg As New A705_CC_Arched_LessThan7Deg
    Public Property Fig6_8_7to27Deg As New A705_CC_Arched_7to27Deg
    Public Property Fig6_8_27to45Deg As New A705_CC_Arched_27to45Deg
    Public Property Fig6_8_45to90Deg As New A705_CC_Arched_45to90Deg

#End Region

    Public Sub New
        ' Set before any figures are added, so every figure registered below is added after this
        ' flag is already on.
        UseElevationOnWalls = True

        ' The two Figure 6-17 objects go into Figures ahead of the other eleven.
        Figures.Add(Fig6_17)
        Figures.Add(Fig6_17_Walls)

        ' A single collection instance is assigned to all seven figures, so changing it later
        ' changes the height limit for every one of them.
        Dim AreaCrit As New ClsValueCriteriaCollection From {
               New ClsValueCriteria("<", 160)}
        Fig6_11B.Criteria.HtCriteria = AreaCrit
        Fig6_11C.Criteria.HtCriteria = AreaCrit
        Fig6_11D.Criteria.HtCriteria = AreaCrit
        Fig6_11B_OH.Criteria.HtCriteria = AreaCrit
        Fig6_11C_OH.Criteria.HtCriteria = AreaCrit
        Fig6_11D_OH.Criteria.HtCriteria = AreaCrit
        Fig6_14B.Criteria.HtCriteria = AreaCrit

        Figures.Add(Fig6_11B)
        Figures.Add(Fig6_11C)
        Figures.Add(Fig6_11D)
        Figures.Add(Fig6_11B_OH)
        Figures.Add(Fig6_11C_OH)
        Figures.Add(Fig6_11D_OH)
        Figures.Add(Fig6_14B)
        Figures.Add(Fig6_8_LessThan7Deg)
        Figures.Add(Fig6_8_7to27Deg)
        Figures.Add(Fig6_8_27to45Deg)
        Figures.Add(Fig6_8_45to90Deg)

        ' No roof or custom-roof conditions apply here, only structure type, three building types
        ' and a height strictly above 60.
        Dim Crit16 = New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", 60)}
        }

        ' Crit16 is the only criteria entry, and the alias is an extra name for this method.
        Method = New ClsMethod With {
            .Name = "Analytical",
            .Aliases = New List(Of String) From {"> 60 ft [18.3m]"},
            .ToolTip = "The broad analytical method in Section 6.5.12.4.2 that applies to enclosed buildings with h > 60 ft [18.3 m].  This criteria applies to buildings that are regular-shaped, and are not flexible or have response characteristics making it subject to across wind loading, vortex shedding, instability due to galloping or flutter.  It does not have a site location for which channeling effects or buffeting in the wake of upwind obstructions warrant special considerations. ",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection From {Crit16}
        }

    End Sub

End Class

#Region "Figure 6-17"
''' <summary>
''' Reuses the inherited roof figure under the 6-17 reference, with a narrower slope limit and one
''' replacement special rule.
''' </summary>
<Serializable>
Public Class A705_CC_Fig6_17
    Inherits A710_CC_Fig30_6_1
    Public Sub New
        Reference = Ref.Fig & "6-17"
        ' This replaces the inherited slope criteria, so the figure is limited to slopes of 10 or
        ' less.
        Criteria.SlopeCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria("<=", 10)}

        Dim Note = "Figure 6-17: Note 7: Since parapet ≥ 3 ft (0.9 m) & θ ≤ 10°, then Zone 3 treated as Zone 2."
        ' The note is split into a list with a width argument of 130 before it is attached as
        ' alternate notes.
        Dim Notes = ValretroFunctions.Split_Into_List(Note, 130)
        Dim ParCrit = New ClsValueCriteriaCollection From {
            New ClsValueCriteria(">=", 3)}
        ' The base constructor runs before this body, so clearing here drops any special criteria
        ' it added and leaves only the rule below.
        SpecialCriteria.Clear()
        ' When zone 3 has slope ≤ 10 and parapet ≥ 3, this same figure is used with zone 2
        ' instead. A parapet of 4 at slope 8 switches zone 3 to zone 2, while slope 12 or a
        ' parapet of 2 keeps zone 3.
        SpecialCriteria.Add(New CCSpecialCriteria With {
                          .AlternateClass = Me,
                          .AlternateZone = "2",
                          .AlternateNotes = Notes,
                          .ValidZoneTypes = {"3"},
                          .SlopeCriteria = New ClsValueCriteriaCollection From {
                                New ClsValueCriteria("<=", 10)},
                          .ParapetCriteria = ParCrit
                      })

    End Sub

End Class

''' <summary>
''' Keeps the inherited wall figure unchanged apart from its reference.
''' </summary>
<Serializable>
Public Class A705_CC_Fig6_17_Walls
    Inherits A710_CC_Fig30_6_1_Walls
    Public Sub New
        Reference = Ref.Fig & "6-17"
    End Sub
End Class
#End Region
#End Region
