' Defines the component-and-cladding method for Ch 30 Pt 1. A container class owns one instance of
' every figure it supports, publishes them through Figures, and describes when the method applies
' through a ClsMethod built from two criteria sets. Field initializers create every figure before
' the constructor body runs, so the Add calls never see an unset property. Two figure subclasses
' follow. One adds nothing to its base, and the other rewires its inherited special criteria to
' point at itself or at a fresh Fig30_3_1 object.
Imports ZalsaDex
Imports ZalsaDex.Ref

<Serializable>
Public Class A722_CC_Ch30Pt1
    Inherits CC_Ch30Pt1Base

    ''' <summary>
    ''' Each property is auto-initialized with its own figure instance. The same reference is later
    ''' placed in Figures, so state changed through either path is visible in both.
    ''' </summary>
    Private Property Fig30_3_1 As New A722_CC_Fig30_3_1
    Private Property Fig30_3_2a As New A722_CC_Fig30_3_2a
    Private Property Fig30_3_2a_OH As New A722_CC_Fig30_3_2a_OH
    Private Property Fig30_3_2a_Floor As New A722_CC_Fig30_3_2a_Floor
    Private Property Fig30_3_2b As New A722_CC_Fig30_3_2b
    Private Property Fig30_3_2b_OH As New A722_CC_Fig30_3_2b_OH
    Private Property Fig30_3_2c As New A722_CC_Fig30_3_2c
    Private Property Fig30_3_2c_OH As New A722_CC_Fig30_3_2c_OH
    Private Property Fig30_3_2d As New A722_CC_Fig30_3_2d
    Private Property Fig30_3_2d_OH As New A722_CC_Fig30_3_2d_OH
    Private Property Fig30_3_2e As New A722_CC_Fig30_3_2e
    Private Property Fig30_3_2e_OH As New A722_CC_Fig30_3_2e_OH
    Private Property Fig30_3_2e_LessThan7Deg As New A722_CC_Fig30_3_2e_LessThan7Deg
    Private Property Fig30_3_2f As New A722_CC_Fig30_3_2f
    Private Property Fig30_3_2f_OH As New A722_CC_Fig30_3_2f_OH
    Private Property Fig30_3_2g As New A722_CC_Fig30_3_2g
    Private Property Fig30_3_2g_OH As New A722_CC_Fig30_3_2g_OH
    Private Property Fig30_3_3 As New A722_CC_Fig30_3_3
    Private Property Fig30_3_4_10to30Deg As New A722_CC_Fig30_3_4_10to30Deg
    Private Property Fig30_3_4_30to45Deg As New A722_CC_Fig30_3_4_30to45Deg
    Private Property Fig30_3_5a As New A722_CC_Fig30_3_5a
    Private Property Fig30_3_5a_OH As New A722_CC_Fig30_3_5a_OH
    Private Property Fig30_3_5a_LessThan3Deg As New A722_CC_Fig30_3_5a_LessThan3Deg
    Private Property Fig30_3_5a_OH_LessThan3Deg As New A722_CC_Fig30_3_5a_OH_LessThan3Deg
    Private Property Fig30_3_5b As New A722_CC_Fig30_3_5b
    Private Property Fig30_3_5b_OH As New A722_CC_Fig30_3_5b_OH
    Private Property Fig30_3_6 As New A722_CC_Fig30_3_6
    Private Property Fig30_3_7 As New A722_CC_Fig30_3_7
    Private Property Fig30_3_8_LessThan7Deg As New A722_CC_Fig30_3_8_LessThan7Deg
    Private Property Fig30_3_8_LessThan7Deg_OH As New A722_CC_Fig30_3_8_LessThan7Deg_OH
    Private Property Fig30_3_8_7to20Deg As New A722_CC_Fig30_3_8_7to20Deg
    Private Property Fig30_3_8_7to20Deg_OH As New A722_CC_Fig30_3_8_7to20Deg_OH
    Private Property Fig30_3_8_20to27Deg As New A722_CC_Fig30_3_8_20to27Deg
    Private Property Fig30_3_8_20to27Deg_OH As New A722_CC_Fig30_3_8_20to27Deg_OH
    Private Property Fig30_3_8_27to45Deg As New A722_CC_Fig30_3_8_27to45Deg
    Private Property Fig30_3_8_27to45Deg_OH As New A722_CC_Fig30_3_8_27to45Deg_OH
    Private Property Fig30_3_8_45to90Deg As New A722_CC_Fig30_3_8_45to90Deg
    Private Property Fig30_3_8_45to90Deg_OH As New A722_CC_Fig30_3_8_45to90Deg_OH

    ''' <summary>
    ''' Overrides the base list and starts empty. It is filled only in the constructor, and any
    ''' caller enumerating Figures sees the figures in the order of the Add calls below.
    ''' </summary>
    Public Overrides Property Figures As New List(Of CCFigureBase)

    Public Sub New()

        Figures.Add(Fig30_3_1)
        Figures.Add(Fig30_3_2a)
        Figures.Add(Fig30_3_2a_OH)
        Figures.Add(Fig30_3_2a_Floor)
        Figures.Add(Fig30_3_2b)
        Figures.Add(Fig30_3_2b_OH)
        Figures.Add(Fig30_3_2c)
        Figures.Add(Fig30_3_2c_OH)
        Figures.Add(Fig30_3_2d)
        Figures.Add(Fig30_3_2d_OH)
        Figures.Add(Fig30_3_2e)
        Figures.Add(Fig30_3_2e_OH)
        Figures.Add(Fig30_3_2e_LessThan7Deg)
        Figures.Add(Fig30_3_2f)
        Figures.Add(Fig30_3_2f_OH)
        Figures.Add(Fig30_3_2g)
        Figures.Add(Fig30_3_2g_OH)
        Figures.Add(Fig30_3_3)
        Figures.Add(Fig30_3_4_10to30Deg)
        Figures.Add(Fig30_3_4_30to45Deg)
        Figures.Add(Fig30_3_5a)
        Figures.Add(Fig30_3_5a_OH)
        Figures.Add(Fig30_3_5a_LessThan3Deg)
        Figures.Add(Fig30_3_5a_OH_LessThan3Deg)
        Figures.Add(Fig30_3_5b)
        Figures.Add(Fig30_3_5b_OH)
        Figures.Add(Fig30_3_6)
        Figures.Add(Fig30_3_7)
        Figures.Add(Fig30_3_8_LessThan7Deg)
        Figures.Add(Fig30_3_8_LessThan7Deg_OH)
        Figures.Add(Fig30_3_8_7to20Deg)
        Figures.Add(Fig30_3_8_7to20Deg_OH)
        Figures.Add(Fig30_3_8_20to27Deg)
        Figures.Add(Fig30_3_8_20to27Deg_OH)
        Figures.Add(Fig30_3_8_27to45Deg)
        Figures.Add(Fig30_3_8_27to45Deg_OH)
        Figures.Add(Fig30_3_8_45to90Deg)
        Figures.Add(Fig30_3_8_45to90Deg_OH)

        ' Criteria1 caps the height at 60 with a single value test. Criteria2 repeats the same
        ' type lists and adds a test whose operator text names the least horizontal dimension,
        ' with 0 as its numeric argument.
        Dim Criteria1 As New ClsMethodCriteria() With {
            .Description = "Criteria 1",
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Domed", "Arched", "L-Shaped", "Floor"},
            .HtCriteria = New ClsValueCriteriaCollection _
                                From {
                                    New ClsValueCriteria("<=", 60)
                                    }
        }
        Dim Criteria2 As New ClsMethodCriteria() With {
            .Description = "Criteria 2",
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Stepped", "MultiGabled", "Monoslope", "Sawtooth", "Domed", "Arched", "L-Shaped", "Floor"},
            .HtCriteria = New ClsValueCriteriaCollection _
                                From {
                                    New ClsValueCriteria("<= Least Horizontal Dimension", 0),
                                    New ClsValueCriteria("<=", 60)
                                    }
        }

        ' The flag is turned off so the two sets are not both demanded. As built, Criteria2 holds
        ' the same 60 limit as Criteria1 plus one more test.
        Dim CriteriaCol As New ClsMethodCriteriaCollection From {Criteria1, Criteria2}
        CriteriaCol.AllCriteriaMustBeMet = False
        ' Method is assigned only after the criteria collection is complete, bundling the name,
        ' tooltip text and criteria into one object.
        Method = New ClsMethod() With {
                .Name = "Ch 30 Pt 1",
                .ToolTip = "Applies to Enclosed and Partially enclosed Low-rise buildings.  A low rise building is on in which is a building that has mean roof height h" & vbTab & "<= 60 ft [18 m] and the Mean roof height h does not exceed the least horizontal dimension.",
                .MethodCriteriaCol = CriteriaCol
            }

    End Sub

End Class
<Serializable>
Public Class A722_CC_Fig30_3_1
    Inherits A716_CC_Fig30_3_1

    ''' <summary>
    ''' Only the inherited constructor runs, so this figure keeps the zones, references and criteria
    ''' of its base unchanged.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
<Serializable>
Public Class A722_CC_Fig30_3_2a
    Inherits A716_CC_Fig30_3_2a
    ''' <summary>
    ''' The implicit base constructor runs first, so the assignments here replace whatever
    ''' Reference, RefWallFig and SpecialCriteria alternates it set.
    ''' </summary>
    Public Sub New()
        Reference = $"{Fig}30.3-2A"
        RefWallFig = "30.3-1"
        ' Indexes 0 to 2 require the inherited SpecialCriteria to already hold at least three
        ' entries. Entry 0 points back to this figure, while entries 1 and 2 each get a separate
        ' new Fig30_3_1, not the one owned by the container.
        SpecialCriteria(0).AlternateClass = Me
        SpecialCriteria(0).AlternateNotes = NoteSpecial
        SpecialCriteria(1).AlternateClass = New A722_CC_Fig30_3_1
        SpecialCriteria(1).AlternateNotes = NoteSpecial
        SpecialCriteria(2).AlternateClass = New A722_CC_Fig30_3_1
        SpecialCriteria(2).AlternateNotes = NoteSpecial
    End Sub
End Class
