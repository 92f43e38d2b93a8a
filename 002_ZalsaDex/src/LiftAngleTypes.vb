' Lift angle options coded 1 to 4: horizontal, then 45, 10 and 5 degree increments.
Partial Module PublicConst
    Structure LiftAngleTypes

        Public Const Horiz As Integer = 1
        Public Const Inc45Deg As Integer = 2
        Public Const Inc10Deg As Integer = 3
        Public Const Inc5Deg As Integer = 4

    End Structure
End Module
