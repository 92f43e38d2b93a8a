''' <summary>
''' Builds a method as a fixed list of figure objects plus the criteria and tooltip attached to it.
''' Each figure is created once by its property initializer, and the constructor appends every
''' instance to Figures: the 27 Fig30_3 figures in declaration order, then the five arched figures,
''' then their five _OH counterparts, so the private properties and the list point to the same 37
''' objects. The two criteria entries share structure, building and roof lists, but only the second
''' pairs a "&lt;= Least Horizontal Dimension" check with the 60 height limit, and
''' AllCriteriaMustBeMet is set to False on the collection.
''' </summary>
<Serializable()> Public Class A716_CC_Ch30Pt1
    Inherits CC_Ch30Pt1Base

    Private Property Fig30_3_1 As A716_CC_Fig30_3_1 = New A716_CC_Fig30_3_1
    Private Property Fig30_3_2a As A716_CC_Fig30_3_2a = New A716_CC_Fig30_3_2a
    Private Property Fig30_3_2a_OH As A716_CC_Fig30_3_2a_OH = New A716_CC_Fig30_3_2a_OH
    Private Property Fig30_3_2b As A716_CC_Fig30_3_2b = New A716_CC_Fig30_3_2b
    Private Property Fig30_3_2b_OH As A716_CC_Fig30_3_2b_OH = New A716_CC_Fig30_3_2b_OH
    Private Property Fig30_3_2c As A716_CC_Fig30_3_2c = New A716_CC_Fig30_3_2c
    Private Property Fig30_3_2c_OH As A716_CC_Fig30_3_2c_OH = New A716_CC_Fig30_3_2c_OH
    Private Property Fig30_3_2d As A716_CC_Fig30_3_2d = New A716_CC_Fig30_3_2d
    Private Property Fig30_3_2d_OH As A716_CC_Fig30_3_2d_OH = New A716_CC_Fig30_3_2d_OH
    Private Property Fig30_3_2dAlt As A716_CC_Fig30_3_2dAlt = New A716_CC_Fig30_3_2dAlt
    Private Property Fig30_3_2e As A716_CC_Fig30_3_2e = New A716_CC_Fig30_3_2e
    Private Property Fig30_3_2e_LessThan7Deg As A716_CC_Fig30_3_2e_LessThan7Deg = New A716_CC_Fig30_3_2e_LessThan7Deg
    Private Property Fig30_3_2f As A716_CC_Fig30_3_2f = New A716_CC_Fig30_3_2f
    Private Property Fig30_3_2g As A716_CC_Fig30_3_2g = New A716_CC_Fig30_3_2g
    Private Property Fig30_3_2h As A716_CC_Fig30_3_2h = New A716_CC_Fig30_3_2h
    Private Property Fig30_3_2i As A716_CC_Fig30_3_2i = New A716_CC_Fig30_3_2i
    Private Property Fig30_3_3 As A716_CC_Fig30_3_3 = New A716_CC_Fig30_3_3
    Private Property Fig30_3_4_10to30Deg As A716_CC_Fig30_3_4_10to30Deg = New A716_CC_Fig30_3_4_10to30Deg
    Private Property Fig30_3_4_30to45Deg As A716_CC_Fig30_3_4_30to45Deg = New A716_CC_Fig30_3_4_30to45Deg
    Private Property Fig30_3_5a As A716_CC_Fig30_3_5a = New A716_CC_Fig30_3_5a
    Private Property Fig30_3_5a_OH As A716_CC_Fig30_3_5a_OH = New A716_CC_Fig30_3_5a_OH
    Private Property Fig30_3_5a_LessThan3Deg As A716_CC_Fig30_3_5a_LessThan3Deg = New A716_CC_Fig30_3_5a_LessThan3Deg
    Private Property Fig30_3_5a_OH_LessThan3Deg As A716_CC_Fig30_3_5a_OH_LessThan3Deg = New A716_CC_Fig30_3_5a_OH_LessThan3Deg
    Private Property Fig30_3_5b As A716_CC_Fig30_3_5b = New A716_CC_Fig30_3_5b
    Private Property Fig30_3_5b_OH As A716_CC_Fig30_3_5b_OH = New A716_CC_Fig30_3_5b_OH
    Private Property Fig30_3_6 As A716_CC_Fig30_3_6 = New A716_CC_Fig30_3_6
    Private Property Fig30_3_7 As A716_CC_Fig30_3_7 = New A716_CC_Fig30_3_7

    Public Overrides Property Figures As New List(Of CCFigureBase)

    Private Property Arched_LessThan7Deg As New A716_CC_Arched_LessThan7Deg
    Private Property Arched_7to20Deg As New A716_CC_Arched_7to20Deg
    Private Property Arched_20to27Deg As New A716_CC_Arched_20to27Deg
    Private Property Arched_27to45Deg As New A716_CC_Arched_27to45Deg
    Private Property Arched_45to90Deg As New A716_CC_Arched_45to90Deg

    Private Property Arched_LessThan7Deg_OH As New A716_CC_Arched_LessThan7Deg_OH
    Private Property Arched_7to20Deg_OH As New A716_CC_Arched_7to20Deg_OH
    Private Property Arched_20to27Deg_OH As New A716_CC_Arched_20to27Deg_OH
    Private Property Arched_27to45Deg_OH As New A716_CC_Arched_27to45Deg_OH
    Private Property Arched_45to90Deg_OH As New A716_CC_Arched_45to90Deg_OH

    Public Sub New()

        Me.Figures.Add(Fig30_3_1)
        Me.Figures.Add(Fig30_3_2a)
        Me.Figures.Add(Fig30_3_2a_OH)
        Me.Figures.Add(Fig30_3_2b)
        Me.Figures.Add(Fig30_3_2b_OH)
        Me.Figures.Add(Fig30_3_2c)
        Me.Figures.Add(Fig30_3_2c_OH)
        Me.Figures.Add(Fig30_3_2d)
        Me.Figures.Add(Fig30_3_2d_OH)
        Me.Figures.Add(Fig30_3_2dAlt)
        Me.Figures.Add(Fig30_3_2e)
        Me.Figures.Add(Fig30_3_2e_LessThan7Deg)
        Me.Figures.Add(Fig30_3_2f)
        Me.Figures.Add(Fig30_3_2g)
        Me.Figures.Add(Fig30_3_2h)
        Me.Figures.Add(Fig30_3_2i)
        Me.Figures.Add(Fig30_3_3)
        Me.Figures.Add(Fig30_3_4_10to30Deg)
        Me.Figures.Add(Fig30_3_4_30to45Deg)
        Me.Figures.Add(Fig30_3_5a)
        Me.Figures.Add(Fig30_3_5a_OH)
        Me.Figures.Add(Fig30_3_5a_LessThan3Deg)
        Me.Figures.Add(Fig30_3_5a_OH_LessThan3Deg)
        Me.Figures.Add(Fig30_3_5b)
        Me.Figures.Add(Fig30_3_5b_OH)
        Me.Figures.Add(Fig30_3_6)
        Me.Figures.Add(Fig30_3_7)

        Me.Figures.Add(Arched_LessThan7Deg)
        Me.Figures.Add(Arched_7to20Deg)
        Me.Figures.Add(Arched_20to27Deg)
        Me.Figures.Add(Arched_27to45Deg)
        Me.Figures.Add(Arched_45to90Deg)

        Me.Figures.Add(Arched_LessThan7Deg_OH)
        Me.Figures.Add(Arched_7to20Deg_OH)
        Me.Figures.Add(Arched_20to27Deg_OH)
        Me.Figures.Add(Arched_27to45Deg_OH)
        Me.Figures.Add(Arched_45to90Deg_OH)

        Dim criteriaCol = New ClsMethodCriteriaCollection From {
        New ClsMethodCriteria With {.Description = "Criteria 1",
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"},
            .HtCriteria = New ClsValueCriteriaCollection From {
               New ClsValueCriteria("<=", 60)
               }
                             },
            New ClsMethodCriteria With {.Description = "Criteria 2",
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Arched", "L-Shaped", "Domed"},
            .HtCriteria = New ClsValueCriteriaCollection From {
               New ClsValueCriteria("<= Least Horizontal Dimension", 0),
               New ClsValueCriteria("<=", 60)
               }
                             }
        }
        criteriaCol.AllCriteriaMustBeMet = False

        Me.Method = New ClsMethod With {.Name = "Ch 30 Pt 1",
            .ToolTip = "Applies to Enclosed and Partially enclosed Low-rise buildings.  A low rise building is on in which is a " &
            "building that has mean roof height h" & vbTab & "<= 60 ft [18 m] and the Mean roof height h does not exceed " &
            "the least horizontal dimension.",
            .MethodCriteriaCol = criteriaCol
        }

    End Sub

End Class
