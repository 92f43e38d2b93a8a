' Enum of entry kinds valued 0 to 18 in the listed order. The later members are aliases; most
' equal DoubleU, so Text and Length are both 1. Int and IntU equal Integer (6) and IntegerU (7).
Partial Module PublicConst
    Enum UITypes
        [Double]
        DoubleU
        [Single]
        SingleU
        Scientific
        ScientificU
        [Integer]
        IntegerU
        [String]
        StringD
        StringDU
        StringI
        StringIU
        StringCenter
        Title
        Description
        CheckBox
        DropDown
        Button
        Number = DoubleU
        Numeric = DoubleU
        Text = DoubleU
        TextBox = DoubleU
        Txt_Entry = DoubleU
        TypeName = DoubleU
        Velocity = DoubleU
        Length = DoubleU
        Output = DoubleU
        Int = [Integer]
        IntU = IntegerU

    End Enum

End Module
