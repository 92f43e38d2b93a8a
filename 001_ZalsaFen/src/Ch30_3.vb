''' <summary>
''' Sets up the Ch 30 Pt 3a method by registering a fixed set of figure objects into the inherited
''' Figures list, then attaching one set of conditions that limits when the method applies. Each
''' figure is created by its own property initializer before the constructor body adds it. The
''' figure subclasses below all follow one pattern: the base figure's constructor runs first, then
''' Pt3a_NewConstructor is called. Those subclasses differ from their base figures only by what that
''' call changes.
''' </summary>
<Serializable()> _
Public Class A716_CC_Ch30Pt3a
    Inherits CC_Ch30Pt3aBase

#Region "Figures"
    ''' <summary>
    ''' Each property is given its instance by its initializer, which VB runs after the base
    ''' constructor and before the body of New, so the Figures.Add calls below never receive
    ''' Nothing.
    ''' </summary>
    Private Property Fig30_3_1_Pt3a As New A716_CC_Fig30_3_1_Pt3a
    Private Property Fig30_3_2a_Pt3a As New A716_CC_Fig30_3_2a_Pt3a
    Private Property Fig30_3_2a_OH_Pt3a As New A716_CC_Fig30_3_2a_OH_Pt3a
    Private Property Fig30_3_2b_Pt3a As New A716_CC_Fig30_3_2b_Pt3a
    Private Property Fig30_3_2b_OH_Pt3a As New A716_CC_Fig30_3_2b_OH_Pt3a
    Private Property Fig30_3_2c_Pt3a As New A716_CC_Fig30_3_2c_Pt3a
    Private Property Fig30_3_2c_OH_Pt3a As New A716_CC_Fig30_3_2c_OH_Pt3a
    Private Property Fig30_3_2d_Pt3a As New A716_CC_Fig30_3_2d_Pt3a
    Private Property Fig30_3_2d_OH_Pt3a As New A716_CC_Fig30_3_2d_OH_Pt3a
    Private Property Fig30_3_2dAlt_Pt3a As New A716_CC_Fig30_3_2dAlt_Pt3a
    Private Property Fig30_3_2e_Pt3a As New A716_CC_Fig30_3_2e_Pt3a
    Private Property Fig30_3_2e_LessThan7Deg_Pt3a As New A716_CC_Fig30_3_2e_LessThan7Deg_Pt3a
    Private Property Fig30_3_2f_Pt3a As New A716_CC_Fig30_3_2f_Pt3a
    Private Property Fig30_3_2g_Pt3a As New A716_CC_Fig30_3_2g_Pt3a
    Private Property Fig30_3_2h_Pt3a As New A716_CC_Fig30_3_2h_Pt3a
    Private Property Fig30_3_2i_Pt3a As New A716_CC_Fig30_3_2i_Pt3a
    Private Property Fig30_3_3_Pt3a As New A716_CC_Fig30_3_3_Pt3a
    Private Property Fig30_3_4_10to30Deg_Pt3a As New A716_CC_Fig30_3_4_10to30Deg_Pt3a
    Private Property Fig30_3_4_30to45Deg_Pt3a As New A716_CC_Fig30_3_4_30to45Deg_Pt3a
    Private Property Fig30_3_5a_Pt3a As New A716_CC_Fig30_3_5a_Pt3a
    Private Property Fig30_3_5a_OH_Pt3a As New A716_CC_Fig30_3_5a_OH_Pt3a
    Private Property Fig30_3_5a_LessThan3Deg_Pt3a As New A716_CC_Fig30_3_5a_LessThan3Deg_Pt3a
    Private Property Fig30_3_5b_Pt3a As New A716_CC_Fig30_3_5b_Pt3a
    Private Property Fig30_3_5b_OH_Pt3a As New A716_CC_Fig30_3_5b_OH_Pt3a
    Private Property Fig30_3_6_Pt3a As New A716_CC_Fig30_3_6_Pt3a


    Private Property Fig30_3_7 As New A716_CC_Fig30_3_7

    ''' <summary>
    ''' Five arched-roof angle bands named by their endpoints, 7, 20, 27 and 45 degrees, each
    ''' mirrored by an _OH figure in the next group.
    ''' </summary>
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
#End Region

    Public Sub New()

        ' Adds the figures in declaration order, so the list order follows the sequence written
        ' here; a new figure property has no effect on the list until it is also added in this
        ' block.
        Figures.Add(Fig30_3_1_Pt3a)
        Figures.Add(Fig30_3_2a_Pt3a)
        Figures.Add(Fig30_3_2a_OH_Pt3a)
        Figures.Add(Fig30_3_2b_Pt3a)
        Figures.Add(Fig30_3_2b_OH_Pt3a)
        Figures.Add(Fig30_3_2c_Pt3a)
        Figures.Add(Fig30_3_2c_OH_Pt3a)
        Figures.Add(Fig30_3_2d_Pt3a)
        Figures.Add(Fig30_3_2d_OH_Pt3a)
        Figures.Add(Fig30_3_2dAlt_Pt3a)
        Figures.Add(Fig30_3_2e_Pt3a)
        Figures.Add(Fig30_3_2e_LessThan7Deg_Pt3a)
        Figures.Add(Fig30_3_2f_Pt3a)
        Figures.Add(Fig30_3_2g_Pt3a)
        Figures.Add(Fig30_3_2h_Pt3a)
        Figures.Add(Fig30_3_2i_Pt3a)
        Figures.Add(Fig30_3_3_Pt3a)
        Figures.Add(Fig30_3_4_10to30Deg_Pt3a)
        Figures.Add(Fig30_3_4_30to45Deg_Pt3a)
        Figures.Add(Fig30_3_5a_Pt3a)
        Figures.Add(Fig30_3_5a_OH_Pt3a)
        Figures.Add(Fig30_3_5a_LessThan3Deg_Pt3a)
        Figures.Add(Fig30_3_5b_Pt3a)
        Figures.Add(Fig30_3_5b_OH_Pt3a)
        Figures.Add(Fig30_3_6_Pt3a)


        Figures.Add(Fig30_3_7)

        Figures.Add(Arched_LessThan7Deg)
        Figures.Add(Arched_7to20Deg)
        Figures.Add(Arched_20to27Deg)
        Figures.Add(Arched_27to45Deg)
        Figures.Add(Arched_45to90Deg)

        Figures.Add(Arched_LessThan7Deg_OH)
        Figures.Add(Arched_7to20Deg_OH)
        Figures.Add(Arched_20to27Deg_OH)
        Figures.Add(Arched_27to45Deg_OH)
        Figures.Add(Arched_45to90Deg_OH)

        '************************************
        'Add the allowed Structure Conditions

        Dim MethodCriteria_0100 As New ClsMethodCriteria
        With MethodCriteria_0100
            ' The allowed values are plain string arrays, so a type renamed elsewhere stops
            ' matching unless these lists are changed with it.
            .ValidStructureTypes = {"Building"}

            .ValidBuildingTypes = {"Enclosed", "Partially Enclosed", "Partially Open", "L Shaped"}
            ' The roof list spells "L-Shaped" with a hyphen while the building list above uses "L
            ' Shaped"; keep each spelling as it is when editing.
            .ValidRoofTypes = {"Flat", "Gabled", "Hipped", "Monoslope",
            "Arched", "Domed", "Stepped", "MultiGabled", "Sawtooth", "L-Shaped"}

            ' Height window given as two operator/value pairs, read as h > 60 and h < 90: a mean
            ' roof height of 75 passes both, while exactly 60 or 90 fails a strict comparison.
            .HtCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria(">", 60, "<", 90)}


            ' Single pair allowing a ratio of at most 1: a building 80 high and 100 wide gives 0.8
            ' and passes, one 80 high and 60 wide gives about 1.33 and is excluded.
            .HeightToWidthCriteria = New ClsValueCriteriaCollection From {New ClsValueCriteria("<=", 1)}

            ' Excludes custom roofs whatever roof type string is set.
            .MustNotBeCustomRoof = True


        End With

        ' The collection holds only this one criteria set; another allowed set of conditions would
        ' be a further ClsMethodCriteria added to this initializer.
        Dim MethodCriteriaCollection As New ClsMethodCriteriaCollection From {MethodCriteria_0100}

        ' Assigns the inherited Method property a new ClsMethod named "Ch 30 Pt 3a" that carries
        ' the criteria collection built above.
        Method = New ClsMethod() With {.Name = "Ch 30 Pt 3a",
    .ToolTip = "A special exception to Ch 30 Pt 3 that applies to buildings with a mean roof height 60 ft [18.3m] <= h <= 90 ft [27.4 m], and the height to width ratio is 1.0 or less.",
    .MethodCriteriaCol = MethodCriteriaCollection}


    End Sub


End Class

''' <summary>
''' SerializableAttribute is not inherited, so each figure subclass needs its own marker for the
''' chapter object and every figure it holds to be serializable.
''' </summary>
<Serializable()> _
Public Class A716_CC_Fig30_3_1_Pt3a
    Inherits A716_CC_Fig30_3_1
    ''' <summary>
    ''' VB runs the base figure's parameterless constructor before this body, so Pt3a_NewConstructor
    ''' acts on a fully constructed figure and can overwrite values the base constructor set.
    ''' </summary>
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub
End Class


<Serializable()> _
Public Class A716_CC_Fig30_3_2a_Pt3a
    Inherits A716_CC_Fig30_3_2a
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub
End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2a_OH_Pt3a
    Inherits A716_CC_Fig30_3_2a_OH
    ''' <summary>
    ''' The _OH variant gets the same treatment as its plain counterpart above, through the same
    ''' call made after its own base constructor.
    ''' </summary>
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub
End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2b_Pt3a
    Inherits A716_CC_Fig30_3_2b
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub
End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2b_OH_Pt3a
    Inherits A716_CC_Fig30_3_2b_OH

    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2c_Pt3a
    Inherits A716_CC_Fig30_3_2c
    Public Sub New()

        Pt3a_NewConstructor()

    End Sub

End Class


<Serializable()> _
Public Class A716_CC_Fig30_3_2c_OH_Pt3a
    Inherits A716_CC_Fig30_3_2c_OH
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2d_Pt3a
    Inherits A716_CC_Fig30_3_2d
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2d_OH_Pt3a
    Inherits A716_CC_Fig30_3_2d_OH
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2dAlt_Pt3a
    Inherits A716_CC_Fig30_3_2dAlt
    Public Sub New()

        ' Built on the alternate 2d figure, which the chapter registers right after the regular 2d
        ' pair.
        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2e_Pt3a
    Inherits A716_CC_Fig30_3_2e
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2e_LessThan7Deg_Pt3a
    Inherits A716_CC_Fig30_3_2e_LessThan7Deg
    Public Sub New()

        ' Variant of 2e for angles below 7 degrees, added to Figures directly after the plain 2e
        ' figure.
        Pt3a_NewConstructor()
    End Sub


End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2f_Pt3a
    Inherits A716_CC_Fig30_3_2f
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub


End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2g_Pt3a
    Inherits A716_CC_Fig30_3_2g

    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2h_Pt3a
    Inherits A716_CC_Fig30_3_2h

    Public Sub New()

        ' Keep this call after the base construction; moving the work into a field initializer
        ' would run it before nothing else, but the base constructor would still run first anyway.
        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_2i_Pt3a
    Inherits A716_CC_Fig30_3_2i

    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_3_Pt3a
    Inherits A716_CC_Fig30_3_3

    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_4_10to30Deg_Pt3a
    Inherits A716_CC_Fig30_3_4_10to30Deg
    ''' <summary>
    ''' First of two angle-band variants of figure 30.3-4; each band has its own subclass and its
    ''' own entry in Figures.
    ''' </summary>
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub
End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_4_30to45Deg_Pt3a
    Inherits A716_CC_Fig30_3_4_30to45Deg
    Public Sub New()

        Pt3a_NewConstructor()
    End Sub

End Class

<Serializable()> _
Public Class A716_CC_Fig30_3_5a_Pt3a
    Inherits A716_CC_Fig30_3_5a
    Public Sub New()

        ' Same pattern as the figures above: base constructor first, then Pt3a_NewConstructor on
        ' the finished object.
        Pt3a_NewConstructor()
    End Sub


End Class
