' Holds a rectangular bolt group as a list of its bolts, along with the layout and the loads
' applied at the pattern centre. Either constructor sets the counts, spacings, forces and moments
' first and then calls PopulateBolts, which creates one bolt per row and column position; each
' bolt reads these shared values back. The summed inertias and the bolt count are rebuilt from the
' list on each access and feed every bolt's load formulas, while T and V scan the bolts for the
' largest loads. BuildTable gathers the inputs, the per-bolt results and the maximums into a
' report.
Imports ZalsaDex.Units
Imports ZalsaDex.Reports.Add
<Serializable>
Public Class BoltPatternRectangularCol
    Inherits List(Of BoltPatternRectangular)

    'Bolt Layout
    Public Property Nrow As Units.[Integer] = New Units.[Integer](Me, Html.Subscript("N", "row"), "Number of Bolt Rows", parameter:="Nrow") With {.ToolTip = "Number of Bolt Rows Horizontally"}
    Public Property Ncol As Units.[Integer] = New Units.[Integer](Me, Html.Subscript("N", "col"), "Number of Bolt Columns", parameter:="Ncol") With {.ToolTip = "Number of Bolt Columns Vertically"}
    Public Property Srow As Length = New Length(Me, Html.Subscript("S", "row"), "Spacing of Bolt Rows", parameter:="Srow") With {.ToolTip = "Spacing of Bolt Rows Horizontally"}
    Public Property Scol As Length = New Length(Me, Html.Subscript("S", "col"), "Spacing of Bolt Columns", parameter:="Scol") With {.ToolTip = "Spacing of Bolt Columns Vertically"}

    Public ReadOnly Property Frow As Force = New Force(Me, Html.Subscript("F", "row"), "Force Along Row Axis", parameter:="Frow")
    Public ReadOnly Property Fcol As Force = New Force(Me, Html.Subscript("F", "col"), "Force Along Column Axis", parameter:="Fcol")
    Public ReadOnly Property Fn As Force = New Force(Me, Html.Subscript("F", "n"), "Force Normal to Bolt Pattern", parameter:="Fn")

    Public ReadOnly Property Mrow As Moment = New Moment(Me, Html.Subscript("M", "row"), "Moment About Row Axis", parameter:="Mrow")
    Public ReadOnly Property Mcol As Moment = New Moment(Me, Html.Subscript("M", "col"), "Moment About Column Axis", parameter:="Mcol")
    Public ReadOnly Property Mn As Moment = New Moment(Me, Html.Subscript("M", "n"), "Moment About Axis Normal to Bolt Pattern", parameter:="Mn")

    'Default Bolt Used in Descriptions
    Private bolt0 As New BoltPatternRectangular

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Takes the layout entries and moments as the given objects. The three forces keep their own
    ''' entries, copy only the pound value and append the source's parameter name to their
    ''' description.
    ''' </summary>
    Public Sub New _
            (_NRow As Units.[Integer],
             _NCol As Units.[Integer],
             _Srow As Length,
             _Scol As Length,
             _Frow As Force,
             _Fcol As Force,
             _Fn As Force,
             _Mrow As Moment,
             _Mcol As Moment,
             _Mn As Moment)
        Nrow = _NRow
        Ncol = _NCol
        Srow = _Srow
        Scol = _Scol
        Frow.Pounds.Value = _Frow.Pounds
        Frow.Description += $": {_Frow.Parameter}"
        Fcol.Pounds.Value = _Fcol.Pounds
        Fcol.Description += $": {_Fcol.Parameter}"
        Fn.Pounds.Value = _Fn.Pounds
        Fn.Description += $": {_Fn.Parameter}"
        Mrow = _Mrow
        Mcol = _Mcol
        Mn = _Mn
        ' Must come last, because each bolt's constructor reads Nrow, Ncol, Srow and Scol to fix
        ' its offsets.
        PopulateBolts()
    End Sub
    'sender is angle or end plate
    Public Sub New _
        (_NRow As Integer,
         _NCol As Integer,
         _SrowInch As Double,
         _ScolInch As Double,
         _FrowLbs As Double,
         _FcolLbs As Double,
         _FnLbs As Double,
         _MrowLbIn As Double,
         _McolLbIn As Double,
         _MnLbIn As Double)
        Nrow.Value = _NRow
        Ncol.Value = _NCol
        Srow.Inches.Value = _SrowInch
        Scol.Inches.Value = _ScolInch
        Frow.Pounds.Value = _FrowLbs
        Fcol.Pounds.Value = _FcolLbs
        Fn.Pounds.Value = _FnLbs
        Mrow.PoundInch.Value = _MrowLbIn
        Mcol.PoundInch.Value = _McolLbIn
        Mn.PoundInch.Value = _MnLbIn
        PopulateBolts()
    End Sub

    Private Sub PopulateBolts()
        ' Clearing first keeps a rebuild from adding a second set of bolts.
        Clear()
        ' A zero count in either direction leaves the list empty, so the totals, T and V all stay
        ' at zero.
        If Nrow.Value.IsNotZero() AndAlso Ncol.Value.IsNotZero() Then
            For i = 0 To Nrow.Value - 1
                For j = 0 To Ncol.Value - 1
                    ' Row-major order: a 2×3 group adds (0,0), (0,1), (0,2), then (1,0), and so
                    ' on.
                    Add(New BoltPatternRectangular(Me, CInt(i), CInt(j)))
                Next
            Next
        End If
    End Sub
#Region "CALCULATIONS"

    Public ReadOnly Property Irow_tot As Area 'Sum of All Row Moments of Inertia About Neutral Axis
        Get
            Dim t = New Area(Me, Html.Subscript("I", "row"), $"Row Moment of Inertia: {bolt0.Drow.Superscript("2")}", parameter:="Irow_tot")
            t.SetDefaultValue = Area.From.SquareInches(0)
            ' Each bolt adds Drow². With Nrow = 3, Srow = 3 in and two columns, the rows give 9 +
            ' 0 + 9 per column, 36 in² in all.
            For Each b In Me
                t.SquareInches.Value += b.Irow.SquareInches
            Next
            Return t
        End Get
    End Property
    Public ReadOnly Property Icol_tot As Area ' Sum of All Col Moments of Inertia About Neutral Axis
        Get
            Dim t = New Area(Me, Html.Subscript("I", "col"), $"Col Moment of Inertia: {bolt0.Dcol.Superscript("2")}", parameter:="Icol_tot")
            t.SetDefaultValue = Area.From.SquareInches(0)
            ' Same sum with Dcol²; for example, Ncol = 2, Scol = 4 in and three rows give 6 × 4 =
            ' 24 in².
            For Each b In Me
                t.SquareInches.Value += b.Icol.SquareInches
            Next
            Return t
        End Get
    End Property
    Public ReadOnly Property In_tot As Area 'Sum of All Polar Moments of Inertia About Neutral Axis
        Get
            Dim t = New Area(Me, Html.Subscript("I", "n"), $"Polar Moment of Inertia:{bolt0.Drow.Superscript("2") + bolt0.Dcol.Superscript("2")}", parameter:="In_tot")
            t.SetDefaultValue = Area.From.SquareInches(0)
            ' Each bolt's polar term is Drow² + Dcol², so In_tot equals Irow_tot plus Icol_tot.
            For Each b In Me
                t.SquareInches.Value += b.In
            Next
            Return t
        End Get
    End Property

    'Number of Bolts for Even Loading. Must Divide Bolting Pattern by This to get Average
    Public ReadOnly Property Nb As Units.[Integer]
        Get
            Dim t = New Units.[Integer](Me, Html.Subscript("N", "b"), $"Number of Bolts:{Nrow}•{Ncol}", parameter:="Nb")
            ' Plain product of the counts, so 3 rows by 2 columns give 6. Each bolt divides its
            ' direct shares by this.
            t.SetDefaultValue = Units.[Integer].From.All(Nrow.Value * Ncol.Value)
            Return t
        End Get
    End Property

    Public Function BuildTable(TOCLevel As Integer, TOCentry As String, Title As String) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection()
        output.AddLine("Row = Axis of Horizontal Rows, Col = Axis for Vertical Columns, n = Normal to Bolt Pattern", System.Windows.Media.Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic)
        ' The comparison uses a 0.01 tolerance, so a count stored near 1 still triggers the
        ' two-bolt note.
        If Nb.Value.IsEqual(1, 0.01) Then
            output.AddLineMulti("ASME BTH-1 Sec 3-3.2 requires a minimum of 2 bolts in bolted connections.", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
        End If
        output.AddEntries2Col(New IEntry() {Frow, Mrow, Fcol, Mcol, Fn, Mn, Nb})
        Dim table As New ClsTableData(Me, TOCLevel, Nothing, Nothing, "", True, True, True)
        table.Cols.Add(New IEntry() {Me.Props.Row, Me.Props.Col, ColumnDivider, Me.Props.Drow, Me.Props.Dcol, Me.Props.Rc, ColumnDivider}, Nothing, False)
        ' Each inertia column also gets its sum over all bolts as a total.
        table.Cols.Add(Me.Props.Irow, Me.Sum(Function(x) x.Irow))
        table.Cols.Add(Me.Props.Icol, Me.Sum(Function(x) x.Icol))
        table.Cols.Add(Me.Props.In, Me.Sum(Function(x) x.In))
        table.Cols.Add(New IEntry() {ColumnDivider, Me.Props.Vrow, Me.Props.Vcol, Me.Props.V, ColumnDivider, Me.Props.Trow, Me.Props.Tcol, Me.Props.Tn, Me.Props.T}, Nothing, False)
        table.Notes.Add2Col(New Object() {
            Me.Props.Row, Me.Props.Col, Me.Props.Drow, Me.Props.Irow, Me.Props.Dcol, Me.Props.Icol, Me.Props.Rc, Me.Props.In, Me.Props.Vrow, Me.Props.Trow, Me.Props.Vcol, Me.Props.Tcol, Me.Props.V, Me.Props.Tn, Me.Props.Nb, Me.Props.T
        })
        output.AddRange(table.Output(Nothing, True))
        table = Nothing
        ' With a nonzero Mrow and one row, every Drow is zero, so Irow_tot is zero and each bolt's
        ' Trow comes out zero through its guard. This note flags that case.
        If Mrow.Value.IsNotZero AndAlso Nrow.Value.IsEqual(1, 0.01) Then
            output.AddLine($"Only 1 Row of bolts was specified and the resistance of {Mrow} would involve prying action. These calculations do not handle this situation, increase {Nrow} to 2.", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            output.AddBlank()
        End If
        ' Same check for Mcol against a single column, where Dcol is zero at every bolt.
        If Mcol.Value.IsNotZero AndAlso Ncol.Value.IsEqual(1, 0.01) Then
            output.AddLine($"Only 1 Column of bolts was specified and the resistance of {Mcol} would involve prying action. These calculations do not handle this situation, increase {Ncol} to 2", System.Windows.Media.Colors.Red, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            output.AddBlank()
        End If
        output.AddLine("Maximum Bolt Loads", System.Windows.Media.Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        output.AddEntries2Col(New IEntry() {V, T})
        Return output
    End Function

#End Region

#Region "FORCES"

    'Maximum Bolt Tension
    Public ReadOnly Property T As Force
        Get
            Dim tension = New Force(Me, "T", "Max Bolt Tension", parameter:="T")
            tension.SetDefaultValue = Force.From.Pounds(0)
            For Each boltij In Me
                ' Starts at zero and keeps the largest bolt tension. Bolt T is never negative, so
                ' an empty list gives zero.
                If boltij.T.Pounds > tension.Pounds Then tension.Pounds.Value = boltij.T.Pounds
            Next
            Return tension
        End Get
    End Property

    'Maximum Shear in the Bolt
    Public ReadOnly Property V As Force
        Get
            Dim t = New Force(Me, "V", "Max Bolt Shear", parameter:="V")
            t.SetDefaultValue = Force.From.Pounds(0)
            For Each boltij In Me
                ' Same scan for shear. Each bolt's V rebuilds In_tot over the whole list, so one
                ' access costs work that grows with the square of the bolt count.
                If boltij.V.Pounds > t.Pounds Then t.Pounds.Value = boltij.V.Pounds
            Next
            Return t
        End Get
    End Property
#End Region

End Class
