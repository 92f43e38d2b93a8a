' Wizard identifiers for lifting setups, each beginning with "Wiz_Lift". Lift2Pts and Lift4Pts
' split the setups by the point count in their names, and each entry names a crane and rigging
' arrangement.
Imports System

Partial Module PublicConst
    Structure LiftWizards
        Public Const Stack As String = "Wiz_Lift_Stack"

        Structure Lift2Pts
            Public Const Crane1Spreader As String = "Wiz_Lift2_Crane1Spreader"
            Public Const Crane1Point As String = "Wiz_Lift2_Crane1Point"
            ''' <summary>
            ''' The stored text spells "Assymetric", so any text matched against it must use that
            ''' spelling.
            ''' </summary>
            Public Const Crane1Point_Asymmetric As String = "Wiz_Lift2_Crane1Point_Assymetric"
        End Structure

        Structure Lift4Pts
            Public Const Crane2Point As String = "Wiz_Lift4_Crane2Point"
            Public Const Crane2Spreader As String = "Wiz_Lift4_Crane2Spreader"
            Public Const Crane1Point As String = "Wiz_Lift4_Crane1Point"
        End Structure

    End Structure


End Module
