' Internal pressure options: positive or negative GCPi, or a minimum pressure case.
Partial Module PublicConst
    Structure InternalPressureTypes
        Public Const PosGCPi = "+GCPi"
        Public Const NegGCPi = "-GCPi"
        Public Const Minimum = "Min Pressure"

    End Structure
End Module
