''' <summary>
''' Builds the "Ch 30 Pt 3a" method definition: it holds one instance of each Pt3a-specific figure
''' class as a private auto property. The constructor registers each of these 23 figures in the
''' inherited Figures collection. It then describes, in a single criteria object, which buildings
''' the method applies to, and assigns the result to MyBase.Method. The figures and the method are
''' both fixed at construction, so a newly created instance is complete and needs no further setup
''' calls.
''' </summary>
<Serializable()> Public Class A710_CC_Ch30Pt3a
    Inherits CC_Ch30Pt3aBase

#Region "Figures"

    ''' <summary>
    ''' Each figure is created by its property initializer, which runs before the constructor body,
    ''' so every figure already exists when it is added to Figures.
    ''' </summary>
    Private Property Fig30_4_1_Pt3a As New A710_CC_Fig30_4_1_Pt3a

    Private Property Fig30_4_2a_Pt3a As New A710_CC_Fig30_4_2a_Pt3a

    Private Property Fig30_4_2a_Pt3a_OH As New A710_CC_Fig30_4_2a_Pt3a_OH

    Private Property Fig30_4_2b_Pt3a As New A710_CC_Fig30_4_2b_Pt3a

    Private Property Fig30_4_2b_Pt3a_OH As New A710_CC_Fig30_4_2b_Pt3a_OH

    Private Property Fig30_4_2c_Pt3a As New A710_CC_Fig30_4_2c_Pt3a

    Private Property Fig30_4_2c_Pt3a_OH As New A710_CC_Fig30_4_2c_Pt3a_OH

    Private Property Fig30_4_3_Pt3a As New A710_CC_Fig30_4_3_Pt3a

    Private Property Fig30_4_4_10to30Deg_Pt3a As New A710_CC_Fig30_4_4_10to30Deg_Pt3a

    Private Property Fig30_4_4_30to45Deg_Pt3a As New A710_CC_Fig30_4_4_30to45Deg_Pt3a

    Private Property Fig30_4_5a_Pt3a As New A710_CC_Fig30_4_5a_Pt3a

    Private Property Fig30_4_5a_LessThan3Deg_Pt3a As New A710_CC_Fig30_4_5a_LessThan3Deg_Pt3a

    Private Property Fig30_4_5b_Pt3a As New A710_CC_Fig30_4_5b_Pt3a

    Private Property Fig30_4_6_Pt3a As New A710_CC_Fig30_4_6_Pt3a

    Private Property Fig30_4_7 As New A710_CC_Fig30_4_7

    Private Property Arched_LessThan7Deg As New A710_CC_Arched_LessThan7Deg

    Private Property Arched_7to27Deg As New A710_CC_Arched_7to27Deg

    Private Property Arched_27to45Deg As New A710_CC_Arched_27to45Deg

    Private Property Arched_45to90Deg As New A710_CC_Arched_45to90Deg

    Private Property Arched_LessThan7Deg_OH As New A710_CC_Arched_LessThan7Deg_OH

    Private Property Arched_7to27Deg_OH As New A710_CC_Arched_7to27Deg_OH

    Private Property Arched_27to45Deg_OH As New A710_CC_Arched_27to45Deg_OH

    Private Property Arched_45to90Deg_OH As New A710_CC_Arched_45to90Deg_OH

#End Region 'Figures

    Public Sub New()

        ' The underscore names are the backing fields Visual Basic creates for the auto
        ' properties, so the same instances held by the properties are the ones shared through
        ' Figures; the add order sets their order in the collection.
        Figures.Add(_Fig30_4_1_Pt3a)
        Figures.Add(_Fig30_4_2a_Pt3a)
        Figures.Add(_Fig30_4_2a_Pt3a_OH)
        Figures.Add(_Fig30_4_2b_Pt3a)
        Figures.Add(_Fig30_4_2b_Pt3a_OH)
        Figures.Add(_Fig30_4_2c_Pt3a)
        Figures.Add(_Fig30_4_2c_Pt3a_OH)
        Figures.Add(_Fig30_4_3_Pt3a)
        Figures.Add(_Fig30_4_4_10to30Deg_Pt3a)
        Figures.Add(_Fig30_4_4_30to45Deg_Pt3a)
        Figures.Add(_Fig30_4_5a_Pt3a)
        Figures.Add(_Fig30_4_5a_LessThan3Deg_Pt3a)
        Figures.Add(_Fig30_4_5b_Pt3a)
        Figures.Add(_Fig30_4_6_Pt3a)
        Figures.Add(_Fig30_4_7)
        Figures.Add(_Arched_LessThan7Deg)
        Figures.Add(_Arched_7to27Deg)
        Figures.Add(_Arched_27to45Deg)
        Figures.Add(_Arched_45to90Deg)
        Figures.Add(_Arched_LessThan7Deg_OH)
        Figures.Add(_Arched_7to27Deg_OH)
        Figures.Add(_Arched_27to45Deg_OH)
        Figures.Add(_Arched_45to90Deg_OH)

        'Criteria
        Dim MyCriteria As New ClsMethodCriteria
        ' One criteria object carries every applicability rule; string lists limit structure,
        ' building and roof types.
        With MyCriteria
            .ValidStructureTypes = {"Building"}
            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope", "Arched", "Domed", "Stepped", "MultiGabled", "Sawtooth", "L-Shaped"}
            ' The height bounds are two operator and value pairs, ">" 60 and "<" 90, evaluated by
            ' ClsValueCriteria.
            .HtCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria(">", 60, "<", 90)
                }
            ' A single "<=" 1 pair for the ratio: for example, a height of 80 against a width of
            ' 100 gives 0.8, which is within the limit, while a width of 70 gives about 1.14,
            ' which is not.
            .HeightToWidthCriteria = New ClsValueCriteriaCollection From {
                New ClsValueCriteria("<=", 1)
                }
            .MustNotBeCustomRoof = True
        End With

        ' The method takes a collection of criteria sets, here holding just the one built above.
        Dim MyMethodCriteriaCol As New ClsMethodCriteriaCollection
        With MyMethodCriteriaCol
            .Add(MyCriteria)
        End With

        ' Name and ToolTip are plain text shown for the method; the applicability check comes from
        ' MethodCriteriaCol alone.
        MyBase.Method = New ClsMethod With {.Name = "Ch 30 Pt 3a",
                                            .ToolTip = "A special exception to Ch 30 Pt 3 that applies to buildings with a mean roof height 60 ft [18.3m] <= h <= 90 ft [27.4 m], and the height to width ratio is 1.0 or less.",
                                            .MethodCriteriaCol = MyMethodCriteriaCol}

    End Sub

End Class
