' Shared composite format for left-aligned joint text rows, widths 10, 15, 15, 15.
Imports MathNet.Numerics.LinearAlgebra

Module JointModule
    Public JointFormat = "{0,-10} {1,-15} {2,-15} {3,-15}"

End Module
