''' <summary>
''' Serializable list of ClsVariable_STS results that can be reported as a summary table, reduced to
''' a single worst case, or printed to the console. TableCreate emits one row per entry whose z1 and
''' z2 elevations are both positive, with column headers taken from the matching parameters of the
''' supplied ClsVortex_STS16. WorstCase picks the entry with the largest absolute Ahat.
''' </summary>
<Serializable> Public Class ClsVariable_STS_Collection : Inherits List(Of ClsVariable_STS)
#Region "New"
#End Region 'New

#Region "Functions"

    Public Function TableCreate(Description As String, Vortex As ClsVortex_STS16) As ClsOutput_Collection
        Dim Table As New Reports.Add.ClsTableData(Me, 2, $"Variable Dia Summary {Description}",
                                                  $"ASME STS-1 Variable Diameter Summary {Description}",
                                                  $"Evaluate all {Vortex.Z1Elev.Parameter} to {Vortex.Z2Elev.Parameter} ranges that are approx 1/3 of Stack Ht to find worst case")

        ' Each column repeats the same filter over the same list order, so rows stay aligned only
        ' while every column uses an identical predicate.
        With Table.Cols
            ' Entries with a zero or negative z1 or z2 are left out of every column.
            .AddDouble(Vortex.Z1Elev.Parameter, "", PublicUnits.Unit.Elevation.Places3, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.El_z1).ToList)
            .AddDouble(Vortex.Z2Elev.Parameter, "", PublicUnits.Unit.Elevation.Places3, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.El_z2).ToList)
            .AddDouble(Vortex.Dm.Parameter, "", PublicUnits.Unit.Length.Ft_m_3places, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Dm).ToList)
            .AddDouble(Vortex.Mr.Parameter, "", PublicUnits.Unit.None.Places1, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Mr).ToList)
            .AddDouble(Vortex.MrBs.Parameter, "", PublicUnits.Unit.None.Places2, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.MrBs).ToList)
            .AddDouble(Vortex.C2.Parameter, "", PublicUnits.Unit.None.Places2, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.C2).ToList)
            .AddDouble(Vortex.Cm.Parameter, "", PublicUnits.Unit.None.Places3, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Cm).ToList)
            .AddDouble(Vortex.Lambda.Parameter, "", PublicUnits.Unit.None.Places2, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Lambda).ToList)
            .AddDouble(Vortex.R.Parameter, "", PublicUnits.Unit.None.Places3, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.R).ToList)
            .AddDouble(Vortex.A1.Parameter, "", PublicUnits.Unit.None.Places4, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.A1).ToList)
            .AddDouble(Vortex.A2.Parameter, "", PublicUnits.Unit.None.Places4, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.A2).ToList)
            .AddDouble(Vortex.Am.Parameter, "", PublicUnits.Unit.None.Places4, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Am).ToList)
            .AddDouble(Vortex.Gh.Parameter, "", PublicUnits.Unit.None.Places2, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Gh).ToList)
            ' The Ah column is filled from each entry's Ahat value.
            .AddDouble(Vortex.Ah.Parameter, "", PublicUnits.Unit.None.Places4, Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Ahat).ToList)
            ' AddStrings takes the values first and the header second, the reverse of the
            ' AddDouble calls above.
            .AddStrings(Me.Where(Function(x) x.El_z1 > 0 AndAlso x.El_z2 > 0).Select(Function(x) x.Comment), "Comment")
        End With

        Return Table.Output()

    End Function

    Public Function WorstCase() As ClsVariable_STS

        ' An empty list yields a new default entry rather than Nothing, so callers can read
        ' members without a null check.
        If Not Me.HasItems Then Return New ClsVariable_STS

        ' Comparison is on magnitude, so with Ahat values 0.02 and -0.05, WC_Ahat is 0.05 and the
        ' -0.05 entry wins; the elevation filter from TableCreate is not applied here.
        Dim WC_Ahat = Me.Max(Function(x) Math.Abs(x.Ahat))
        ' On a tie, the first matching entry in list order is returned.
        Return Me.FirstOrDefault(Function(x) Math.Abs(x.Ahat) = WC_Ahat, New ClsVariable_STS)

    End Function


    ''' <summary>
    ''' Writes each entry in list order by delegating to its own ConsoleWriteline.
    ''' </summary>
    Sub ConsoleWriteline()
        For Each Item As ClsVariable_STS In Me
            Item.ConsoleWriteline()
        Next
    End Sub

#End Region 'Functions

End Class
