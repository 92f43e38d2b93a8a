' Orientation descriptions for structural shapes, with nested sets for angles, channels, I-beams
' and tees, each written as full descriptive text. None here is "Not Applicable", not "None".
Partial Module PublicConst
    Structure StrucShapeConfigTypes
        Public Const None As String = "Not Applicable"

        Structure Angle
            ''' <summary>
            ''' Angle choices combine unequal or equal legs with an inward or outward direction;
            ''' equal angles have just Leg_In and Leg_Out.
            ''' </summary>
            Public Const Long_In As String = "Unequal Angle w/ Long Leg Inward"
            Public Const Long_Out As String = "Unequal Angle w/ Long Leg Outward"
            Public Const Short_In As String = "Unequal Angle w/ Short Leg Inward"
            Public Const Short_Out As String = "Unequal Angle w/ Short Leg Outward"
            Public Const Leg_In As String = "Equal Angle w/ Leg Inward"
            Public Const Leg_Out As String = "Equal Angle w/ Leg Outward"
        End Structure

        ''' <summary>
        ''' Channel options cover rolling the hard or easy way and strong or weak direction. The
        ''' weak case is split by whether the web or the flanges are welded.
        ''' </summary>
        Structure Channel
            Public Const [Hard] As String = "Channel Rolled the Hard Way"
            Public Const Easy_In As String = "Channel Rolled Easy Way with Flanges Inward"
            Public Const Easy_Out As String = "Channel Rolled Easy Way with Flanges Outward"
            Public Const [Strong] As String = "Channel in Strong Direction"
            Public Const WeakWeb As String = "Channel in Weak Direction with web Welded"
            Public Const WeakFlg As String = "Channel in Weak Direction with Flanges Welded"
        End Structure

        Structure IBeam
            Public Const [Hard] As String = "IBeam Rolled the Hard Way"
            ''' <summary>
            ''' This text is "Ibeam Rolled the Easy way", in lower case, unlike the other IBeam
            ''' texts.
            ''' </summary>
            Public Const [Easy] As String = "Ibeam Rolled the Easy way"
            Public Const [Strong] As String = "IBeam Strong Direction"
            Public Const Weak As String = "IBeam Weak Direction"
        End Structure

        Structure Tee
            ''' <summary>
            ''' _In uses an underscore to avoid the keyword In, and Out is bracketed.
            ''' </summary>
            Public Const _In As String = "Tee with the Web Directed Inward"
            Public Const [Out] As String = "Tee with the Web Directed Outward"
        End Structure

    End Structure
End Module
