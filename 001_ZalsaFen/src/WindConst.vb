''' <summary>
''' Holds the fixed strings that name building enclosure types and roof shapes, grouped as constants
''' in nested structures so they read as BuildingTypes.Enclosed or RoofTypes.Open.Pitched. Two lists
''' then group the roof names into those for enclosed buildings and those for open ones.
''' </summary>
Public Module WindConst
    Public Structure BuildingTypes
        Const Enclosed As String = "Enclosed"
        Const Open As String = "Open"
        Const PartialEnclosed As String = "Partially Enclosed"
        Const PartialOpen As String = "Partially Open"
        Const OpenTopBin As String = "Open Top"
        ''' <summary>
        ''' The building value is "L Shaped", while the roof value below is "L-Shaped", so the two
        ''' do not compare equal.
        ''' </summary>
        Const LShaped As String = "L Shaped"
        Const Sealed As String = "Sealed"
    End Structure


    Public Structure RoofTypes
        Const Flat As String = "Flat"
        Const Monoslope As String = "Monoslope"
        Const Gabled As String = "Gabled"
        Const Hipped As String = "Hipped"
        Const Mansard As String = "Mansard"
        Const Arched As String = "Arched"
        Const Domed As String = "Domed"
        Const Sawtooth As String = "Sawtooth"
        Const Stepped As String = "Stepped"
        Const MultiGabled As String = "MultiGabled"
        Const LShaped As String = "L-Shaped"

        Const Floor As String = "Floor"
        ''' <summary>
        ''' The open roof names are distinct strings, so "Open Monoslope" never matches the enclosed
        ''' "Monoslope".
        ''' </summary>
        Structure Open
            Const Monoslope As String = "Open Monoslope"
            Const Pitched As String = "Pitched"
            Const Troughed As String = "Troughed"
        End Structure
    End Structure

    ''' <summary>
    ''' Lists every enclosed roof constant except Floor, which belongs to neither list.
    ''' </summary>
    Public RoofTypesAllEnclosed = {RoofTypes.Flat, RoofTypes.Monoslope, RoofTypes.Gabled, RoofTypes.Hipped, RoofTypes.Mansard, RoofTypes.Arched, RoofTypes.Domed,
                                      RoofTypes.Sawtooth, RoofTypes.Stepped, RoofTypes.MultiGabled, RoofTypes.LShaped}.ToList

    Public RoofTypesAllOpen = {RoofTypes.Open.Monoslope, RoofTypes.Open.Pitched, RoofTypes.Open.Troughed}.ToList
End Module
