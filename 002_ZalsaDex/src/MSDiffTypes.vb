Partial Module PublicConst
    ''' <summary>
    ''' Dotted "Lift." keys. Tailing maps to the lower lift point and Lifting to the upper one.
    ''' </summary>
    Structure MSDiffTypes

        Public Const Tailing As String = "Lift.LiftLwr"
        Public Const Lifting As String = "Lift.LiftUpr"
        Public Const COG As String = "Lift.COG"
        ''' <summary>
        ''' The first four keys carry no update note, unlike the entries below.
        ''' </summary>
        Public Const Weight As String = "Lift.Wt"

        Public Const LiftOffset As String = "Lift.UprLongOffset" 'If changes, update Constants_Valretro_V109.vb and Project.vb
        Public Const LiftOD As String = "Lift.Lift_Dcyl" 'If changes, update Constants_Valretro_V109.vb and Project.vb
        Public Const LiftThk As String = "Lift.Lift_Tcyl" 'If changes, update Constants_Valretro_V109.vb and Project.vb
        Public Const TailOD As String = "Lift.Tail_Dcyl" 'If changes, update Constants_Valretro_V109.vb and Project.vb
        Public Const TailThk As String = "Lift.Tail_Tcyl" 'If changes, update Constants_Valretro_V109.vb and Project.vb
        Public Const TailOffset As String = "Lift.LwrRadOffset" 'If changes, update Constants_Valretro_V109.vb and Project.vb

    End Structure

End Module
