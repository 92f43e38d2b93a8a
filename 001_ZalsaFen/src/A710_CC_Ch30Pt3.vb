' Sets up the components-and-cladding figures for this edition. The chapter class creates each
' figure object and gives the enclosed and partially enclosed roof and parapet figures one shared
' height limit. It then adds every figure to the inherited Figures collection. The two small
' figure classes reuse figure classes from another edition and change only the reference and
' image. The roof class also replaces the inherited slope limit and special criteria with a single
' parapet rule that treats Zone 3 as Zone 2.
Option Strict Off

Imports ZalsaDex

''' <summary>
''' Edition-dependent class for C&amp;C design guide
''' </summary>
<Serializable()>
Public Class A710_CC_Ch30Pt3
    Inherits CC_Ch30Pt3Base

#Region "Figures"

    ''' <summary>
    ''' Shadows hides base members of the same name, so code holding this object as CC_Ch30Pt3Base
    ''' still reaches the base properties, not these.
    ''' </summary>
    Public Shadows Property Fig30_6_1 As New A710_CC_Fig30_6_1
    Public Shadows Property Fig30_6_1_Walls As New A710_CC_Fig30_6_1_Walls
    Public Shadows Property Fig30_4_7 As New A710_CC_Fig30_4_7

    ''' <summary>
    ''' These private figures can be reached from outside only through the Figures collection once
    ''' the constructor has added them.
    ''' </summary>
    Private Shadows Property Fig30_4_2a As New A710_CC_Fig30_4_2a
    Private Shadows Property Fig30_4_2b As New A710_CC_Fig30_4_2b
    Private Shadows Property Fig30_4_2b_Hipped27to45 As New A710_CC_Fig30_4_2b_Hipped27to45
    Private Shadows Property Fig30_4_2c As New A710_CC_Fig30_4_2c

    Private Shadows Property Fig30_4_2a_OH As New A710_CC_Fig30_4_2a_OH
    Private Shadows Property Fig30_4_2b_OH As New A710_CC_Fig30_4_2b_OH
    Private Shadows Property Fig30_4_2b_Hipped27to45_OH As New A710_CC_Fig30_4_2b_Hipped27to45_OH
    Private Shadows Property Fig30_4_2c_OH As New A710_CC_Fig30_4_2c_OH

    Private Shadows Property Fig30_4_5B As New A710_CC_Fig30_4_5b

    Private Shadows Property Fig27_3_3_LessThan7Deg As New A710_CC_Arched_LessThan7Deg
    Private Shadows Property Fig27_3_3_7to27Deg As New A710_CC_Arched_7to27Deg
    Private Shadows Property Fig27_3_3_27to45Deg As New A710_CC_Arched_27to45Deg
    Private Shadows Property Fig27_3_3_45to90Deg As New A710_CC_Arched_45to90Deg

    Private Shadows Property Fig27_3_3_LessThan7Deg_OH As New A710_CC_Arched_LessThan7Deg_OH
    Private Shadows Property Fig27_3_3_7to27Deg_OH As New A710_CC_Arched_7to27Deg_OH
    Private Shadows Property Fig27_3_3_27to45Deg_OH As New A710_CC_Arched_27to45Deg_OH
    Private Shadows Property Fig27_3_3_45to90Deg_OH As New A710_CC_Arched_45to90Deg_OH

#End Region ' Figures

    ''' <summary>
    ''' VB runs the property initializers after MyBase.New and before this body, so every figure
    ''' object already exists when its criteria are set below.
    ''' </summary>
    Sub New()
        MyBase.New

        'Use Elevations on walls for ASCE 7-16. See Figure 30.3-1 in ASCE 7-16
        UseElevationOnWalls = True

        'Add Roof Figures
        Figures.Add(Fig30_6_1)

        'Add Wall Figures
        Figures.Add(Fig30_6_1_Walls)

        'Add Parapet Figures
        Figures.Add(Fig30_4_7)

        '//// Enclosed and Partially Enclosed Buildings ////

        'Start by setting all Hts to 90 ft
        Dim HtCrit__90ft As New ClsValueCriteriaCollection
        ' Each figure gets a reference to this one collection, not a copy, so changing it through
        ' any figure changes it for all of them. Its single criterion lets a height of 90 pass and
        ' 90.5 fail. Fig30_6_1 and its wall figure are not given this limit.
        HtCrit__90ft.Add(New ClsValueCriteria("<=", 90))
        Fig30_4_2a.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2b.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2b_Hipped27to45.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2c.Criteria.HtCriteria = HtCrit__90ft

        Fig30_4_2a_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2b_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2b_Hipped27to45_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig30_4_2c_OH.Criteria.HtCriteria = HtCrit__90ft

        Fig30_4_5B.Criteria.HtCriteria = HtCrit__90ft
        ' Fig30_4_7 was added to Figures earlier, but the collection holds the same object, so the
        ' limit set here still applies to it.
        Fig30_4_7.Criteria.HtCriteria = HtCrit__90ft

        Fig27_3_3_LessThan7Deg.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_7to27Deg.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_27to45Deg.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_45to90Deg.Criteria.HtCriteria = HtCrit__90ft

        Fig27_3_3_LessThan7Deg_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_7to27Deg_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_27to45Deg_OH.Criteria.HtCriteria = HtCrit__90ft
        Fig27_3_3_45to90Deg_OH.Criteria.HtCriteria = HtCrit__90ft

        'Enclosed
        Figures.Add(Fig30_4_2a)
        Figures.Add(Fig30_4_2b)
        Figures.Add(Fig30_4_2b_Hipped27to45)
        Figures.Add(Fig30_4_2c)

        'Partially Enclosed
        Figures.Add(Fig30_4_2a_OH)
        Figures.Add(Fig30_4_2b_OH)
        Figures.Add(Fig30_4_2b_Hipped27to45_OH)
        Figures.Add(Fig30_4_2c_OH)


        Figures.Add(Fig30_4_5B)

        'Enclosed
        Figures.Add(Fig27_3_3_LessThan7Deg)
        Figures.Add(Fig27_3_3_7to27Deg)
        Figures.Add(Fig27_3_3_27to45Deg)
        Figures.Add(Fig27_3_3_45to90Deg)

        'Partially Enclosed
        Figures.Add(Fig27_3_3_LessThan7Deg_OH)
        Figures.Add(Fig27_3_3_7to27Deg_OH)
        Figures.Add(Fig27_3_3_27to45Deg_OH)
        Figures.Add(Fig27_3_3_45to90Deg_OH)

    End Sub


End Class

<Serializable()>
Public Class A710_CC_Fig30_6_1
    Inherits A716_CC_Fig30_5_1

    Sub New()
        MyBase.New()

        ' The base constructor has already run, so these assignments replace the reference and
        ' image it set. The image name is the one from the base figure.
        Reference = REF.Fig & "30.6-1"
        ImageName = "A716_Fig30_5_1"

        ' This replaces the inherited slope criteria with a single limit: a slope of 10 passes and
        ' 12 fails.
        Criteria.SlopeCriteria = New ClsValueCriteriaCollection From {
            New ClsValueCriteria("<=", 10)
        }

        ' Clearing removes any special criteria the base constructor added, so only the rule below
        ' applies to this figure.
        SpecialCriteria.Clear()

        'Special criteria for ASCE 7-10
        Dim NoteText_Fig30_6_1_7 As List(Of String) = ValretroFunctions.Split_Into_List("Figure 30.6-1: Note 7: Since parapet ≥ 3 ft (0.9 m) & θ ≤ 10°, then Zone 3 treated as Zone 2", 130)
        ' The operator is ">=", so a parapet of exactly 3 passes despite the GT in the name.
        Dim ParapetCriteria_GT_3 As New ClsValueCriteriaCollection From {
            New ClsValueCriteria(">=", 3)
        }
        ' Inside this figure, a Zone 3 case whose slope is at most 10 and whose parapet is at
        ' least 3 uses Zone 2 instead and attaches the note lines.
        SpecialCriteria.Add(New CCSpecialCriteria With {
                                            .AlternateClass = Me,
                                            .AlternateZone = "2",
                                            .AlternateNotes = NoteText_Fig30_6_1_7,
                                            .ValidZoneTypes = {"3"},
                                            .SlopeCriteria = New ClsValueCriteriaCollection From {
                                                New ClsValueCriteria("<=", 10)
                                                },
                                            .ParapetCriteria = ParapetCriteria_GT_3
                                            })

    End Sub

End Class

<Serializable()>
Public Class A710_CC_Fig30_6_1_Walls
    Inherits A716_CC_Fig30_5_1_Walls

    ''' <summary>
    ''' Only the reference and image change; all criteria come unchanged from the base wall figure.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Reference = REF.Fig & "30.6-1"
        ImageName = "A716_Fig30_5_1"

    End Sub

End Class
