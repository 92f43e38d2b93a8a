' Sets up the figure objects and the method definition for "Ch 30 Pt 2". Five small subclasses of
' A722_CC_Fig30_3_8 each set a reference label and image, then call ArchModifications with a base
' figure, a pair of range bounds and three string arrays. A722_CC_Ch30Pt2 creates one instance of
' every figure it uses and gives the Fig30_3 ones a height-criteria collection built in its
' constructor. It adds all of them to Figures, then builds a ClsMethod whose criteria limit
' structure, building and roof types and require a height above 60.0. The last two classes reuse
' A716 figures under a 30.4-1 reference and widen their building types.
Imports ZalsaDex

''' <summary>
''' The 20.0 to 27.0 variant draws on A722_CC_Fig30_3_2c_OH and reuses the image named for the 7 to
''' 27 range.
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_8_20to27Deg_OH
    Inherits A722_CC_Fig30_3_8
    Public Sub New()
        Me.Reference = Ref.Fig & "30.3-8"
        Me.ImageName = "A722_Fig30_3_8_7to27Deg"
        ' The _OH variants pass six keys in the first array, the plain and OHS forms of 1 to 3,
        ' and two primed keys in the last. The plain variants pass only "1", "2", "3" and "1'".
        ' The middle array is the same {""} in every class here.
        Me.ArchModifications(New A722_CC_Fig30_3_2c_OH, 20.0, 27.0, {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}, {""}, {"1'_OH", "1'_OHS"})
    End Sub
End Class
''' <summary>
''' The 27.0 to 45.0 range switches the base figure from the 30.3-2c family to the 30.3-2d family.
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_8_27to45Deg
    Inherits A722_CC_Fig30_3_8
    Public Sub New()
        Me.Reference = Ref.Fig & "30.3-8"
        Me.ImageName = "A722_Fig30_3_8_27to45deg"
        Me.ArchModifications(New A722_CC_Fig30_3_2d, 27.0, 45.0, {"1", "2", "3"}, {""}, {"1'"})
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_8_27to45Deg_OH
    Inherits A722_CC_Fig30_3_8
    Public Sub New()
        Me.Reference = Ref.Fig & "30.3-8"
        Me.ImageName = "A722_Fig30_3_8_27to45deg"
        Me.ArchModifications(New A722_CC_Fig30_3_2d_OH, 27.0, 45.0, {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}, {""}, {"1'_OH", "1'_OHS"})
    End Sub
End Class
''' <summary>
''' The 45.0 to 90.0 range keeps the 30.3-2d base figure and the 27 to 45 image, so only the bounds
''' differ from the class above.
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_3_8_45to90Deg
    Inherits A722_CC_Fig30_3_8
    Public Sub New()
        Me.Reference = Ref.Fig & "30.3-8"
        Me.ImageName = "A722_Fig30_3_8_27to45deg"
        Me.ArchModifications(New A722_CC_Fig30_3_2d, 45.0, 90.0, {"1", "2", "3"}, {""}, {"1'"})
    End Sub
End Class
<Serializable()> Public Class A722_CC_Fig30_3_8_45to90Deg_OH
    Inherits A722_CC_Fig30_3_8
    Public Sub New()
        Me.Reference = Ref.Fig & "30.3-8"
        Me.ImageName = "A722_Fig30_3_8_27to45deg"
        Me.ArchModifications(New A722_CC_Fig30_3_2d_OH, 45.0, 90.0, {"1_OH", "2_OH", "3_OH", "1_OHS", "2_OHS", "3_OHS"}, {""}, {"1'_OH", "1'_OHS"})
    End Sub
End Class
''' <summary>
''' Holds every figure the method can draw on and the ClsMethod rules that decide when the method
''' applies.
''' </summary>
<Serializable()> Public Class A722_CC_Ch30Pt2
    Inherits CC_Ch30Pt3Base
    ''' <summary>
    ''' Only the three 30.4-1 figures are public properties. They are added to Figures first and
    ''' never receive the height-criteria collection assigned in the constructor.
    ''' </summary>
    Public Property Fig30_4_1 As New A722_CC_Fig30_4_1
    Public Property Fig30_4_1_Walls As New A722_CC_Fig30_4_1_Walls
    Public Property Fig30_4_1_Floor As New A722_CC_Fig30_4_1_Floor
    ''' <summary>
    ''' The remaining figures are private, so other code can reach them only through Figures after
    ''' the constructor has run.
    ''' </summary>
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
    Private Property Fig30_3_5a As New A722_CC_Fig30_3_5a
    Private Property Fig30_3_5a_OH As New A722_CC_Fig30_3_5a_OH
    Private Property Fig30_3_5a_LessThan3Deg As New A722_CC_Fig30_3_5a_LessThan3Deg
    Private Property Fig30_3_5b As New A722_CC_Fig30_3_5b
    Private Property Fig30_3_5b_OH As New A722_CC_Fig30_3_5b_OH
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
    Public Sub New()
        ' Set before any figure is added, so the flag is already in place while Figures is filled.
        Me.UseElevationOnWalls = True
        Me.Figures.Add(Me.Fig30_4_1)
        Me.Figures.Add(Me.Fig30_4_1_Walls)
        Me.Figures.Add(Me.Fig30_4_1_Floor)

        ' One collection is created here, with nothing added to it. Each Fig30_3 figure below gets
        ' it as HtCriteria, so the height limit on the method further down is not copied onto the
        ' figures.
        Dim criteria As New ClsValueCriteriaCollection
        Me.Fig30_3_2a.Criteria.HtCriteria = criteria
        Me.Fig30_3_2a_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2a_Floor.Criteria.HtCriteria = criteria
        Me.Fig30_3_2b.Criteria.HtCriteria = criteria
        Me.Fig30_3_2b_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2c.Criteria.HtCriteria = criteria
        Me.Fig30_3_2c_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2d.Criteria.HtCriteria = criteria
        Me.Fig30_3_2d_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2e.Criteria.HtCriteria = criteria
        Me.Fig30_3_2e_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2e_LessThan7Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_2f.Criteria.HtCriteria = criteria
        Me.Fig30_3_2f_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_2g.Criteria.HtCriteria = criteria
        Me.Fig30_3_2g_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_5a.Criteria.HtCriteria = criteria
        Me.Fig30_3_5a_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_5a_LessThan3Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_5b.Criteria.HtCriteria = criteria
        Me.Fig30_3_5b_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_7.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_LessThan7Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_LessThan7Deg_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_7to20Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_7to20Deg_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_20to27Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_20to27Deg_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_27to45Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_27to45Deg_OH.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_45to90Deg.Criteria.HtCriteria = criteria
        Me.Fig30_3_8_45to90Deg_OH.Criteria.HtCriteria = criteria
        ' Order of addition is fixed: the three 30.4-1 figures, then 30.3-2a to 2g, 30.3-5a and
        ' 5b, 30.3-7, and the six 30.3-8 pairs in rising angle order. Anything that walks Figures
        ' sees them in that order.
        Me.Figures.Add(Me.Fig30_3_2a)
        Me.Figures.Add(Me.Fig30_3_2a_OH)
        Me.Figures.Add(Me.Fig30_3_2a_Floor)
        Me.Figures.Add(Me.Fig30_3_2b)
        Me.Figures.Add(Me.Fig30_3_2b_OH)
        Me.Figures.Add(Me.Fig30_3_2c)
        Me.Figures.Add(Me.Fig30_3_2c_OH)
        Me.Figures.Add(Me.Fig30_3_2d)
        Me.Figures.Add(Me.Fig30_3_2d_OH)
        Me.Figures.Add(Me.Fig30_3_2e)
        Me.Figures.Add(Me.Fig30_3_2e_OH)
        Me.Figures.Add(Me.Fig30_3_2e_LessThan7Deg)
        Me.Figures.Add(Me.Fig30_3_2f)
        Me.Figures.Add(Me.Fig30_3_2f_OH)
        Me.Figures.Add(Me.Fig30_3_2g)
        Me.Figures.Add(Me.Fig30_3_2g_OH)
        Me.Figures.Add(Me.Fig30_3_5a)
        Me.Figures.Add(Me.Fig30_3_5a_OH)
        Me.Figures.Add(Me.Fig30_3_5a_LessThan3Deg)
        Me.Figures.Add(Me.Fig30_3_5b)
        Me.Figures.Add(Me.Fig30_3_5b_OH)
        Me.Figures.Add(Me.Fig30_3_7)
        Me.Figures.Add(Me.Fig30_3_8_LessThan7Deg)
        Me.Figures.Add(Me.Fig30_3_8_LessThan7Deg_OH)
        Me.Figures.Add(Me.Fig30_3_8_7to20Deg)
        Me.Figures.Add(Me.Fig30_3_8_7to20Deg_OH)
        Me.Figures.Add(Me.Fig30_3_8_20to27Deg)
        Me.Figures.Add(Me.Fig30_3_8_20to27Deg_OH)
        Me.Figures.Add(Me.Fig30_3_8_27to45Deg)
        Me.Figures.Add(Me.Fig30_3_8_27to45Deg_OH)
        Me.Figures.Add(Me.Fig30_3_8_45to90Deg)
        Me.Figures.Add(Me.Fig30_3_8_45to90Deg_OH)
        ' A single ClsMethodCriteria carries every rule: two structure types, four building types,
        ' nine roof names including "Floor", and one height rule. For example, a "Building" that
        ' is "Enclosed" with a "Gabled" roof and height 75.0 meets each list. A height of 60.0
        ' does not meet the strict ">" against 60.0, which matches the h > 60 ft in the tooltip.
        Me.Method = New ClsMethod With {
            .Name = "Ch 30 Pt 2",
            .ToolTip = "The building must be enclosed or partially enclosed with a mean roof height h > 60 ft [18.3 m], with a flat roof, pitched roof, gable roof, hip roof, mansard roof (no figure for mansard provided?), arched roof or domed roof. A user note indicates that Part 2 can be used for buildings with h ≤ 60 ft [18.3 m]; however for roof types such as Mansard they don't provide any figure to utilize.",
            .MethodCriteriaCol = New ClsMethodCriteriaCollection From {
            New ClsMethodCriteria With {
            .ValidStructureTypes = {"Building", "Solar Panels on Roof"},
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"},
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Mansard", "Arched", "Domed", "L-Shaped", "Floor"},
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", 60.0)
                }
            }}}
    End Sub
    ''' <summary>
    ''' Builds its string from the Part 3 equation reference and the high-rise equation reference of
    ''' chapter 32, both passed to the inherited GetReference.
    ''' </summary>
    Private Function ReferenceEqn() As String
        Return GetReference(Ref.Ch30.Part3.Equation, Ref.Ch32.CCHiRise.Equation)
    End Function
End Class

''' <summary>
''' Wraps the A716 Fig30_5_1 figure under the 30.4-1 label. It keeps the A716 image and replaces the
''' valid building types with the same four names the method accepts.
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_4_1
    Inherits A716_CC_Fig30_5_1
    Sub New()
        Me.Reference = Ref.Fig & "30.4-1"
        Me.ImageName = "A716_Fig30_5_1"
        Me.Criteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped", "Partially Open"}
    End Sub
End Class
''' <summary>
''' Does the same for the wall variant. It shares the 30.4-1 label and the A716 image with the class
''' above and sets the same four building types.
''' </summary>
<Serializable()> Public Class A722_CC_Fig30_4_1_Walls
    Inherits A716_CC_Fig30_5_1_Walls
    Sub New()
        Me.Reference = Ref.Fig & "30.4-1"
        Me.ImageName = "A716_Fig30_5_1"
        Me.Criteria.ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "L Shaped", "Partially Open"}
    End Sub
End Class
