' Holds the settings, input check and built-in lookup tables of the Vortex_CICIND10 class, which
' inherits VortexBase and implements IVortexStandard. The title and Use_Full flag are plain
' properties, and UIEntries lists them in a fixed order with the other entries. Validate clears
' earlier errors and requires at least two vortex modes, using DisableValidation so it cannot run
' again while it is running. The shared tables hold a row of turbulence intensities Iv and a
' column of 122 velocity ratios Vr. A Kao grid is computed from both, so its rows line up with Vr
' rows and its columns with Iv columns.
Imports ClosedXML.Excel
Imports MathNet.Numerics
Imports MathNet.Numerics.LinearAlgebra.Double
Imports MathNet.Numerics.LinearRegression
Imports ZalsaDex.Units
Imports System.ComponentModel

<Serializable>
Partial Public Class Vortex_CICIND10
    Inherits VortexBase
    Implements IVortexStandard

    Private _Title As String
    Private _TitleUI As UIEntry
    Private _Use_Full As Units.Boolean
    Private _Acceleration, _AirDens, _Aln, _C1n, _C2n, _Can, _Cln, _F1, _Fn, _IntegralUnSquared, _IvTop, _KaMaxN, _Kan, _Kpn, _Mon, _Mred, _Re, _Scn, _St, _Syn, _Vc, _Vcr, _Vlimit, _Vlwr, _Vupr, _Zcr As Parameter
    Private _FullBz, _FullC1n, _FullC2n, _FullKpn, _FullCan, _FullFn, _FullFs, _FullIntegralGn, _FullIv, _FullKan, _FullKao, _FullKarn, _FullKarnDen, _FullKarnNum, _FullVb, _FullVr, _FullYn, _Full_V As DenseMatrix
    Private _Vzero As DenseVector
    Private _DynMode1 As ClsDynMode
    Private _IntegralMUnSquared As Double?

    Public Property Title As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    Public Property TitleUI As UIEntry
        Get
            Return _TitleUI
        End Get
        Set(value As UIEntry)
            _TitleUI = value
        End Set
    End Property
    Public Property Use_Full As Units.Boolean
        Get
            Return _Use_Full
        End Get
        Set(value As Units.Boolean)
            _Use_Full = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new array on each read, mixing this class's TitleUI and Use_Full with the other
    ''' entries; the array order is the order callers receive them in.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {TitleUI, ArrangementUI, SpacingUI, Custom_SUI, Use_Full, NumOfModes_VortexUI, ShowAllCases}
        End Get
    End Property

#Region "Validation"

    Public Overrides Sub Validate()

        ' A call made while validation is already running returns here at once, so raising or
        ' clearing errors cannot recurse into another full pass.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ClearErrorsAll()
        ' The only rule checked here is that NumOfModes_Vortex is at least 2; any errors from an
        ' earlier pass were already cleared above.
        ValueMeets(NameOf(NumOfModes_Vortex), NumOfModes_Vortex, ">=", 2, PublicUnits.Unit.None.Places0, Header, "", True, True, 0.01)

        ' The flag is reset before notifying, so a property change handled after this point can
        ' start a fresh validation.
        DisableValidation = False
        IEntryHelper.RaisePropertyChangedAll(Me)

    End Sub

#End Region

#Region "Data Tables"

    ''' <summary>
    ''' Seven intensities from 0 to 0.4 in one row; the column index j is shared with the columns of
    ''' Kao_table. Each read returns a new matrix, so a caller may change its copy without affecting
    ''' others.
    ''' </summary>
    Public Shared ReadOnly Property Iv_table As DenseMatrix
        Get
            Dim Iv As New DenseMatrix(1, 7)
            With Iv
                .Item(0, 0) = 0
                .Item(0, 1) = 0.025
                .Item(0, 2) = 0.05
                .Item(0, 3) = 0.1
                .Item(0, 4) = 0.2
                .Item(0, 5) = 0.3
                .Item(0, 6) = 0.4
            End With
            Return Iv
        End Get
    End Property

    ''' <summary>
    ''' Velocity ratios in one column, rising in even steps of about 0.01326 from 0.49061 (row 0) to
    ''' 2.095 (row 121), so row i is close to 0.49061 + 0.01326•i.
    ''' </summary>
    Public Shared ReadOnly Property Vr_table As DenseMatrix
        Get
            Dim Vr As New DenseMatrix(122, 1)
            With Vr
                .Item(0, 0) = 0.49061
                .Item(1, 0) = 0.50387
                .Item(2, 0) = 0.51713
                .Item(3, 0) = 0.53039
                .Item(4, 0) = 0.54365
                .Item(5, 0) = 0.55691
                .Item(6, 0) = 0.57017
                .Item(7, 0) = 0.58343
                .Item(8, 0) = 0.59669
                .Item(9, 0) = 0.60994
                .Item(10, 0) = 0.6232
                .Item(11, 0) = 0.63646
                .Item(12, 0) = 0.64972
                .Item(13, 0) = 0.66298
                .Item(14, 0) = 0.67624
                .Item(15, 0) = 0.6895
                .Item(16, 0) = 0.70276
                .Item(17, 0) = 0.71602
                .Item(18, 0) = 0.72928
                .Item(19, 0) = 0.74254
                .Item(20, 0) = 0.7558
                .Item(21, 0) = 0.76906
                .Item(22, 0) = 0.78232
                .Item(23, 0) = 0.79558
                .Item(24, 0) = 0.80884
                .Item(25, 0) = 0.8221
                .Item(26, 0) = 0.83536
                .Item(27, 0) = 0.84862
                .Item(28, 0) = 0.86188
                .Item(29, 0) = 0.87514
                .Item(30, 0) = 0.8884
                .Item(31, 0) = 0.90166
                .Item(32, 0) = 0.91492
                .Item(33, 0) = 0.92818
                .Item(34, 0) = 0.94144
                .Item(35, 0) = 0.9547
                .Item(36, 0) = 0.96796
                .Item(37, 0) = 0.98122
                .Item(38, 0) = 0.99448
                ' No row equals 1 exactly: row 38 (0.99448) and row 39 (1.0077) straddle it. From
                ' this row on the values carry four decimals instead of five.
                .Item(39, 0) = 1.0077
                .Item(40, 0) = 1.021
                .Item(41, 0) = 1.0343
                .Item(42, 0) = 1.0475
                .Item(43, 0) = 1.0608
                .Item(44, 0) = 1.074
                .Item(45, 0) = 1.0873
                .Item(46, 0) = 1.1006
                .Item(47, 0) = 1.1138
                .Item(48, 0) = 1.1271
                .Item(49, 0) = 1.1403
                .Item(50, 0) = 1.1536
                .Item(51, 0) = 1.1669
                .Item(52, 0) = 1.1801
                .Item(53, 0) = 1.1934
                .Item(54, 0) = 1.2066
                .Item(55, 0) = 1.2199
                .Item(56, 0) = 1.2331
                .Item(57, 0) = 1.2464
                .Item(58, 0) = 1.2597
                .Item(59, 0) = 1.2729
                .Item(60, 0) = 1.2862
                .Item(61, 0) = 1.2994
                .Item(62, 0) = 1.3127
                .Item(63, 0) = 1.326
                .Item(64, 0) = 1.3392
                .Item(65, 0) = 1.3525
                .Item(66, 0) = 1.3657
                .Item(67, 0) = 1.379
                .Item(68, 0) = 1.3923
                .Item(69, 0) = 1.4055
                .Item(70, 0) = 1.4188
                .Item(71, 0) = 1.432
                .Item(72, 0) = 1.4453
                .Item(73, 0) = 1.4586
                .Item(74, 0) = 1.4718
                .Item(75, 0) = 1.4851
                .Item(76, 0) = 1.4983
                .Item(77, 0) = 1.5116
                .Item(78, 0) = 1.5249
                .Item(79, 0) = 1.5381
                .Item(80, 0) = 1.5514
                .Item(81, 0) = 1.5646
                .Item(82, 0) = 1.5779
                .Item(83, 0) = 1.5912
                .Item(84, 0) = 1.6044
                .Item(85, 0) = 1.6177
                .Item(86, 0) = 1.6309
                .Item(87, 0) = 1.6442
                .Item(88, 0) = 1.6575
                .Item(89, 0) = 1.6707
                .Item(90, 0) = 1.684
                .Item(91, 0) = 1.6972
                .Item(92, 0) = 1.7105
                .Item(93, 0) = 1.7238
                .Item(94, 0) = 1.737
                .Item(95, 0) = 1.7503
                .Item(96, 0) = 1.7635
                .Item(97, 0) = 1.7768
                .Item(98, 0) = 1.7901
                .Item(99, 0) = 1.8033
                .Item(100, 0) = 1.8166
                .Item(101, 0) = 1.8298
                .Item(102, 0) = 1.8431
                .Item(103, 0) = 1.8564
                .Item(104, 0) = 1.8696
                .Item(105, 0) = 1.8829
                .Item(106, 0) = 1.8961
                .Item(107, 0) = 1.9094
                .Item(108, 0) = 1.9227
                .Item(109, 0) = 1.9359
                .Item(110, 0) = 1.9492
                .Item(111, 0) = 1.9624
                .Item(112, 0) = 1.9757
                .Item(113, 0) = 1.989
                .Item(114, 0) = 2.0022
                .Item(115, 0) = 2.0155
                .Item(116, 0) = 2.0287
                .Item(117, 0) = 2.042
                .Item(118, 0) = 2.0552
                .Item(119, 0) = 2.0685
                .Item(120, 0) = 2.0818
                .Item(121, 0) = 2.095
            End With
            Return Vr
        End Get
    End Property

    ''' <summary>
    ''' Ka/Ka_max of Fig C3.3.4: one row per Vr_table row (V/Vcr) and one column per Iv_table
    ''' column. These values are not read off the chart. Each column is a smooth-flow peak at
    ''' V/Vcr = 1 (width 0.1386) spread by wind speed turbulence of Iv, so the peak height
    ''' follows Eqn 7.36 (1 - 3•Iv) for small Iv. They are to be checked against the chart.
    ''' </summary>
    Public Shared ReadOnly Property Kao_table As DenseMatrix
        Get
            ' With Iv = 0 the spread term vanishes, so w2 = B² and the peak at V/Vcr = 1 is B/B =
            ' 1; B therefore sets the smooth-flow width.
            Const B As Double = 0.1386
            ' The tables are read once into locals, because each property read builds a new matrix
            ' and reading them inside the loops would rebuild them 854 times.
            Dim Vr = Vr_table, Iv = Iv_table
            Dim Kao As New DenseMatrix(Vr.RowCount, Iv.ColumnCount)
            For i = 0 To Vr.RowCount - 1
                For j = 0 To Iv.ColumnCount - 1
                    ' The squared width adds the spread 2•(Iv•Vr)² to B², so it grows with both
                    ' turbulence and speed ratio. For example, Iv = 0.1 at Vr = 1 gives w2 =
                    ' 0.01921 + 0.02 = 0.03921.
                    Dim w2 As Double = B ^ 2 + 2 * (Iv(0, j) * Vr(i, 0)) ^ 2
                    ' The factor B/√w2 keeps the peak height falling as the spread grows.
                    ' Continuing the example, 0.1386/0.19802 ≈ 0.70, which matches 1 − 3•0.1. Far
                    ' from the peak, as at row 0 with Iv = 0, the exponent is about −13.5 and the
                    ' value is near zero.
                    Kao(i, j) = B / Math.Sqrt(w2) * Math.Exp(-(Vr(i, 0) - 1) ^ 2 / w2)
                Next
            Next
            ' Each read recomputes the full 122 × 7 grid, so callers that need it repeatedly
            ' should keep their own copy.
            Return Kao
        End Get
    End Property

#End Region

End Class
