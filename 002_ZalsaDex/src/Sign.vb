' Enum with three base values: Signed 0, UnSigned 1 and ScientificU 2. Every other member is an
' alias of UnSigned or Signed.
Partial Module PublicConst
    Enum Sign
        Signed
        UnSigned
        ScientificU
        Positive = UnSigned
        PositiveOnly = UnSigned
        Pos = UnSigned
        PosOnly = UnSigned
        Plus = UnSigned
        NonNegative = UnSigned
        Main_Structure = UnSigned
        None = Signed
        Any = Signed
        Arbitrary = Signed
    End Enum
End Module
