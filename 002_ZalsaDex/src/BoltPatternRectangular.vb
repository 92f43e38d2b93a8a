' Models one bolt of a rectangular bolt group and the load it carries. The owning
' BoltPatternRectangularCol creates each bolt with a row and column index, and the constructor
' turns those indices into signed offsets from the pattern centre using the parent's counts and
' spacings. Each load getter reads the parent's applied loads and summed inertias and builds a new
' unit entry on every access, so the results follow the parent's current values.
Imports ZalsaDex.Units

<Serializable>
Public Class BoltPatternRectangular ' Assumes Distances Measured From Center of Bolt Pattern, NOT a Single Bolt. All Dimensions Positive for Single Bolt
    ''' <summary>
    ''' Set only by the indexed constructor, and every getter that reads loads or totals goes
    ''' through it.
    ''' </summary>
    Private _boltPattern As BoltPatternRectangularCol

    'Distances Individual Bolt to Neutral Axis (Center of Bolt Pattern)
    Public Property Row As Units.[Integer] = New Units.[Integer](Me, "Row", "Row Number", parameter:="Row")
    Public Property Col As Units.[Integer] = New Units.[Integer](Me, "Col", "Column Number", parameter:="Col")
    Public Property Drow As Length = New Length(Me, Html.Subscript("D", "row"), "Row Distance to Neutral Axis", parameter:="Drow")
    Public Property Dcol As Length = New Length(Me, Html.Subscript("D", "col"), "Column Distance to Neutral Axis", parameter:="Dcol")

    ''' <summary>
    ''' Leaves the parent unset; the collection keeps one such bolt only to borrow its Drow and Dcol
    ''' labels.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(BoltPattern As BoltPatternRectangularCol, _Row As Integer, _Col As Integer) ' 0 Based From Lower Left
        _boltPattern = BoltPattern
        Row.Value = _Row
        Col.Value = _Col
        ' Offset from the centre: with Nrow = 3 and Srow = 3 in, rows 0, 1 and 2 get Drow = 3, 0
        ' and −3.
        Drow.Inches.Value = _boltPattern.Srow.Inches * ((_boltPattern.Nrow.Value - 1) / 2 - Row.Value)
        ' The column sign runs the other way: with Ncol = 2 and Scol = 4 in, columns 0 and 1 get
        ' Dcol = −2 and 2. An odd count puts the middle column at zero.
        Dcol.Inches.Value = _boltPattern.Scol.Inches * (Col.Value - (_boltPattern.Ncol.Value - 1) / 2)
    End Sub

    Private Function Frow() As Force
        Return _boltPattern.Frow
    End Function

    Private Function Fcol() As Force
        Return _boltPattern.Fcol
    End Function

    Private Function Fn() As Force
        Return _boltPattern.Fn
    End Function

    'Moment Measured About Center of Bolt Pattern
    Private Function Mrow() As Moment
        Return _boltPattern.Mrow
    End Function

    Private Function Mcol() As Moment
        Return _boltPattern.Mcol
    End Function

    Private Function Mn() As Moment
        Return _boltPattern.Mn
    End Function

#Region "Calculations"

    'Number of Bolts for Even Loading. Must Divide Bolting Pattern by This to get Average
    Public ReadOnly Property Nb As Units.[Integer]
        Get
            ' Passes the parent's bolt count through CopyTo with this bolt and the name Nb, so the
            ' divisions below use the group total.
            Return DirectCast(_boltPattern.Nb.CopyTo(Me, "Nb"), Units.[Integer])
        End Get
    End Property

    Private Function In_tot() As Area
        Return _boltPattern.In_tot
    End Function

    Private Function Irow_tot() As Area
        Return _boltPattern.Irow_tot
    End Function
    Private Function Icol_tot() As Area
        Return _boltPattern.Icol_tot
    End Function

    Public ReadOnly Property Rc As Length
        Get
            Dim t = New Length(Me, Html.Subscript("R", "c"), "Radius to Bolt Pattern Centroid", parameter:="Rc")
            ' Straight-line distance from the centre; for example, Drow = 1.5 and Dcol = 2 give
            ' 2.5 in.
            t.SetDefaultValue = Length.From.Inches(Math.Sqrt(Drow.Inches.Value ^ 2 + Dcol.Inches.Value ^ 2))
            Return t
        End Get
    End Property

    'TABLE 8.4.3-1 Properties Of Compact Rectangular Bolt Patterns Subjected To In Plane
    Public ReadOnly Property Irow As Area
        Get
            Dim t = New Area(Me, Html.Subscript("I", "row"), $"Row Moment of Inertia: {Drow.Superscript("2")}", parameter:="Irow")
            t.SetDefaultValue = Area.From.SquareInches(Drow.Inches ^ 2)
            Return t
        End Get
    End Property
    Public ReadOnly Property Icol As Area
        Get
            Dim t = New Area(Me, Html.Subscript("I", "col"), $"Col Moment of Inertia: {Dcol.Superscript("2")}", parameter:="Icol")
            t.SetDefaultValue = Area.From.SquareInches(Dcol.Inches ^ 2)
            Return t
        End Get
    End Property
    Public ReadOnly Property [In] As Area
        Get
            Dim t = New Area(Me, Html.Subscript("I", "n"), $"Polar Moment of Inertia:{Drow.Superscript("2")}+{Dcol.Superscript("2")}", parameter:="In")
            t.SetDefaultValue = Area.From.SquareInches(Drow.Inches ^ 2 + Dcol.Inches ^ 2)
            Return t
        End Get
    End Property


#End Region

#Region "Forces"

    'Total Shear in the Bolt from Both Shear Components
    Public ReadOnly Property V As Force
        Get
            Dim t = New Force(Me, "V", $"Total Shear:({Vrow.Squared()}+{Vcol.Squared()}){Extensions.SquareRoot("")}", parameter:="V")
            ' Vector sum of the two perpendicular shears; for example, 370 and 160 lb give about
            ' 403 lb.
            t.SetDefaultValue = Force.From.Pounds((Vrow.Pounds ^ 2 + Vcol.Pounds ^ 2) ^ 0.5)
            Return t
        End Get
    End Property

    Public ReadOnly Property Vrow As Force
        Get
            Dim t = New Force(Me, Html.Subscript("V", "row"), $"Shear Along Row Axis: {Frow()}/{Nb}+{Mn()}•{Drow}/{In_tot()}", parameter:="Vrow")
            ' Direct share plus torsional share. The guard gives no torsion when In_tot is zero,
            ' as with one bolt at the centre. In a 2×2 group with Srow = 3 and Scol = 4, In_tot =
            ' 4 × 6.25 = 25, so Frow = 1000 lb, Mn = 2000 lb-in and Drow = 1.5 give 250 + 120 =
            ' 370 lb.
            t.SetDefaultValue = Force.From.Pounds(Frow.Pounds / Nb.Value + If(In_tot.Value > 0, Mn.PoundInch * Drow.Inches / In_tot.SquareInches, 0))
            Return t
        End Get
    End Property

    Public ReadOnly Property Vcol As Force
        Get
            Dim t = New Force(Me, Html.Subscript("V", "col"), $"Shear Along Column Axis: {Fcol()}/{Nb}+{Mn()}•{Dcol}/{In_tot()}", parameter:="Vcol")
            ' Same form as Vrow with Fcol and Dcol. In the 2×2 example with Fcol = 0 this gives
            ' 2000 × 2 / 25 = 160 lb.
            t.SetDefaultValue = Force.From.Pounds(Fcol.Pounds / Nb.Value + If(In_tot.Value > 0, Mn.PoundInch * Dcol.Inches / In_tot.SquareInches, 0))
            Return t
        End Get
    End Property

    Public ReadOnly Property T As Force
        Get
            Dim tension = New Force(Me, "T", $"Total Tension: Max(0, {Trow}+{Tcol}+{Tn})", parameter:="T")
            ' A negative sum means net compression at this bolt and is clipped to zero.
            tension.SetDefaultValue = Force.From.Pounds(Math.Max(0, Trow.Pounds + Tcol.Pounds + Tn.Pounds))
            Return tension
        End Get
    End Property

    Public ReadOnly Property Tn As Force
        Get
            Dim t = New Force(Me, Html.Subscript("T", "n"), $"Tension due to {Fn()}: {Fn()}/{Nb}", parameter:="Tn")
            ' Even share of the normal force. Nb is at least 1 here, because bolts are only
            ' created when both counts give at least one row and one column.
            t.SetDefaultValue = Force.From.Pounds(Fn.Pounds / Nb.Value)
            Return t
        End Get
    End Property
    Public ReadOnly Property Trow As Force
        Get
            Dim t = New Force(Me, Html.Subscript("T", "row"), $"Tension due to {Mrow()}: {Mrow()}•{Drow}/{Irow}", parameter:="Trow")
            ' Bending share, moment × offset / summed inertia. It is zero with a single row, where
            ' every Drow is zero.
            t.SetDefaultValue = Force.From.Pounds(If(Irow_tot.SquareInches > 0, Mrow.PoundInch * Drow.Inches / Irow_tot.SquareInches, 0))
            Return t
        End Get
    End Property

    Public ReadOnly Property Tcol As Force
        Get
            Dim t = New Force(Me, Html.Subscript("T", "col"), $"Tension due to {Mcol()}: {Mcol()}•{Dcol}/{Icol}", parameter:="Tcol")
            ' Same bending form about the other axis, using Dcol and Icol_tot.
            t.SetDefaultValue = Force.From.Pounds(If(Icol_tot.SquareInches > 0, Mcol.PoundInch * Dcol.Inches / Icol_tot.SquareInches, 0))
            Return t
        End Get
    End Property

#End Region

End Class
