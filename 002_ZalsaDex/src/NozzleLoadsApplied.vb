' Where a nozzle load is applied: nozzle end, nozzle-shell junction, or stack centerline.
Partial Module PublicConst
    Structure NozzleLoadsApplied

        Public Const EndOfNozzle = "End of Nozzle"
        Public Const NozShell = "Nozzle-Shell Junction"
        Public Const CtrStack = "Centerline of Stack"

    End Structure

End Module
