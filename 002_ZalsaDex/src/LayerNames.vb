' Layer name texts for stack parts, dimensions and wind pressure zones, plus a nested Elevation
' set. Each constant's text is the layer name itself, so two constants with the same text point to
' one layer.
Partial Module PublicConst
    Structure LayerNames
        Public Const DefaultName As String = "Default"
        Public Const Stack As String = "Stack Shell"
        Public Const Baseplate As String = "Baseplate"
        Public Const Dimensions As String = "Dimensions"
        Public Const DimensionsRoof As String = "Roof Dimensions"
        Public Const DimensionsWalls As String = "Wall Dimensions"
        Public Const Material As String = "Material"
        Public Const Text As String = "Text"
        Public Const Thickness As String = "Thickness"
        Public Const Flare As String = "Flare Tip"
        Public Const Jacket As String = "Jacket"
        Public Const StiffRing As String = "Stiffeners - Rings"
        Public Const StiffVertical As String = "Stiffeners - Vertical"
        Public Const Stiffeners As String = "Stiffeners" 'Used to select either Vertical or ring Stiffeners
        Public Const GuyWires As String = "Guy Wire"
        Public Const Damper As String = "Dampers & Strakes"

        Public Const Supports As String = "Supports"
        Public Const GuyLug As String = "Guy Lugs"

        Public Const StrucFlg As String = "Structural Flange"

        Public Const Ladder As String = "Ladder"
        Public Const Platform As String = "Platform"
        Public Const Breach As String = "Breach"
        Public Const Nozzle As String = "Nozzle"
        Public Const Liner As String = "Liner"


        Public Const Floor As String = "Floor"

        ''' <summary>
        ''' StackTransparent's text "Stack" differs from the Stack constant above ("Stack Shell"),
        ''' so the two name separate layers.
        ''' </summary>
        Public Const StackTransparent As String = "Stack"

        Public Const FEA As String = "FEA"


        ''' <summary>
        ''' Zone layers are named by the bare zone label, such as "1", "2e" or "3A". Prime variants
        ''' add an apostrophe and L variants a trailing L.
        ''' </summary>
        Public Const Zone1 As String = "1"
        Public Const Zone1Prime As String = "1'"
        Public Const Zone1L As String = "1L"

        Public Const Zone2 As String = "2"
        Public Const Zone2e As String = "2e" 'Low Rise
        Public Const Zone2n As String = "2n" 'Low Rise
        Public Const Zone2r As String = "2r" 'Low Rise
        Public Const Zone2Prime As String = "2'"
        Public Const Zone2L As String = "2L"

        Public Const Zone3 As String = "3"
        Public Const Zone3e As String = "3e" 'low Rise
        Public Const Zone3r As String = "3r" 'low Rise
        Public Const Zone3A As String = "3A" ' Ch 30 Pt 1
        Public Const Zone3BCD As String = "3BCD" 'Ch 30 Pt 1
        Public Const Zone3Prime As String = "3'"
        Public Const Zone3L As String = "3L"

        Public Const Zone4 As String = "4"
        Public Const Zone5 As String = "5"

        ''' <summary>
        ''' These differ from Zone4 only by a trailing + or *, while 4_P and 5_P below use an
        ''' underscore.
        ''' </summary>
        Public Const Zone4Plus As String = "4+"
        Public Const Zone4Star As String = "4*"


        Public Const Zone4P As String = "4_P"
        Public Const Zone5P As String = "5_P"

        Public Const ZoneA As String = "A" 'Ch 30 Pt 2
        Public Const ZoneB As String = "B" 'Ch 30 Pt 2

        ''' <summary>
        ''' Elevation layer names all start with "Elevation". Floor's text is the singular
        ''' "Elevation Floor", while the rest use "Elevations".
        ''' </summary>
        Structure Elevation
            Public Const Stack As String = "Elevations Stack"
            Public Const Stiffener As String = "Elevations Stiffeners"
            Public Const StrucFlg As String = "Elevations Struc Flanges"
            Public Const FieldWeld As String = "Elevations Field Welds"
            Public Const Platform As String = "Elevations Platforms"
            Public Const Floor As String = "Elevation Floor"
        End Structure


    End Structure


End Module
