' Assembles the figures and the applicability rules for the Ch 30 Pt 1 method. Each figure object
' is created by a property initializer and handed to the inherited Figures collection in a fixed
' order. Two alternative criteria sets are then bundled into the ClsMethod stored in Method. The
' properties and Figures hold the same instances, so a change made through one is seen through the
' other.
Imports ZalsaDex

<Serializable()>
Public Class A705_CC_Ch30Pt1 : Inherits CC_Ch30Pt1Base

    ''' <summary>
    ''' The Fig6_11 properties are public, so outside code can reach these particular instances. The
    ''' figures declared as private below can be reached only through Figures.
    ''' </summary>
    Property Fig6_11A As A705_CC_Fig6_11A = New A705_CC_Fig6_11A
    Property Fig6_11B As A705_CC_Fig6_11B = New A705_CC_Fig6_11B
    Property Fig6_11B_OH As A705_CC_Fig6_11B_OH = New A705_CC_Fig6_11B_OH
    Property Fig6_11C As A705_CC_Fig6_11C = New A705_CC_Fig6_11C
    Property Fig6_11C_OH As A705_CC_Fig6_11C_OH = New A705_CC_Fig6_11C_OH
    Property Fig6_11D As A705_CC_Fig6_11D = New A705_CC_Fig6_11D
    Property Fig6_11D_OH As A705_CC_Fig6_11D_OH = New A705_CC_Fig6_11D_OH
    Private Property Fig6_12 As A705_CC_Fig6_12 = New A705_CC_Fig6_12
    Private Property Fig6_13_10to30Deg As A705_CC_Fig6_13_10to30Deg = New A705_CC_Fig6_13_10to30Deg
    Private Property Fig6_13_30to45Deg As A705_CC_Fig6_13_30to45Deg = New A705_CC_Fig6_13_30to45Deg
    Private Property Fig6_14A As A705_CC_Fig6_14a = New A705_CC_Fig6_14a
    Private Property Fig6_14a_LessThan3Deg As A705_CC_Fig6_14a_LessThan3Deg = New A705_CC_Fig6_14a_LessThan3Deg
    Private Property Fig6_14b As A705_CC_Fig6_14b = New A705_CC_Fig6_14b
    Private Property Fig6_15 As A705_CC_Fig6_15 = New A705_CC_Fig6_15
    Private Property Fig6_16 As A705_CC_Fig6_16 = New A705_CC_Fig6_16
    Private Property Arched_LessThan7Deg As A705_CC_Arched_LessThan7Deg = New A705_CC_Arched_LessThan7Deg
    Private Property Arched_7to27Deg As A705_CC_Arched_7to27Deg = New A705_CC_Arched_7to27Deg
    Private Property Arched_27to45Deg As A705_CC_Arched_27to45Deg = New A705_CC_Arched_27to45Deg
    Private Property Arched_45to90Deg As A705_CC_Arched_45to90Deg = New A705_CC_Arched_45to90Deg

    Sub New()
        ' Property initializers run before the body of Sub New, so every Add below receives an
        ' already built object rather than Nothing. The figures enter Figures in the order of
        ' these calls.
        Figures.Add(Fig6_11A)
        Figures.Add(Fig6_11B)
        Figures.Add(Fig6_11B_OH)
        Figures.Add(Fig6_11C)
        Figures.Add(Fig6_11C_OH)
        Figures.Add(Fig6_11D)
        Figures.Add(Fig6_11D_OH)
        Figures.Add(Fig6_12)
        Figures.Add(Fig6_13_10to30Deg)
        Figures.Add(Fig6_13_30to45Deg)
        Figures.Add(Fig6_14A)
        Figures.Add(Fig6_14a_LessThan3Deg)
        Figures.Add(Fig6_14b)
        Figures.Add(Fig6_15)
        Figures.Add(Fig6_16)
        Figures.Add(Arched_LessThan7Deg)
        Figures.Add(Arched_7to27Deg)
        Figures.Add(Arched_27to45Deg)
        Figures.Add(Arched_45to90Deg)

        'Either criteria may be met:
        ' Criteria 1: Mean roof height h <= 60 ft [18 m]
        ' Criteria 2: h <= least horizontal dimension and h <= 60 ft [18 m]

        Dim Criteria1 As New ClsMethodCriteria
        ' Criteria 1 checks only the height limit of 60. It uses the same structure, building and
        ' roof type lists as Criteria 2.
        With Criteria1
            .Description = "Criteria 1"
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"}
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 60)}
        End With

        Dim Criteria2 As New ClsMethodCriteria
        With Criteria2
            .Description = "Criteria 2"
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped"}
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"}
            ' Criteria 2 adds a check against the least horizontal dimension to the same 60 limit.
            ' Its type lists match Criteria 1 entry for entry.
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<= Least Horizontal Dimension", 0),
                                                               New ClsValueCriteria("<=", 60)}
        End With

        Dim MethCriteriaCol As New ClsMethodCriteriaCollection From {Criteria1, Criteria2}
        ' With AllCriteriaMustBeMet False, passing either set is enough. Example: h = 50 with a
        ' least horizontal dimension of 40 fails the first check of Criteria 2 but passes Criteria
        ' 1, so the method still qualifies.
        MethCriteriaCol.AllCriteriaMustBeMet = False
        ' Method carries the name, the tooltip text and the criteria collection together, so
        ' whatever reads Method gets the either-or test built above.
        Method = New ClsMethod With {.Name = "Ch 30 Pt 1",
                                             .ToolTip = "Applies to Enclosed and Partially enclosed Low-rise buildings." &
                                                         "  A low rise building is on in which is a building that has mean roof height h" & vbTab & "<= 60 ft [18 m] and the Mean roof height h does not exceed the least horizontal dimension.",
                                             .MethodCriteriaCol = MethCriteriaCol}
    End Sub

End Class
