' Finds a correlation length and an average width for one elevation by fixed-point iteration. The
' length Lj is a multiple of the width b chosen by the ratio Yf/b; a window of height Lj is then
' placed around the elevation and clamped to the stack height, and b is averaged again over that
' window. Setting Yf, or the private TopElev, reruns Solve, which repeats these steps until b
' settles and logs each pass in CorrelationIterations. The collection builds one instance per
' antinode elevation and pushes a new Yf into all of them.
Imports ZalsaDex.PublicUnits

<Serializable>
Partial Public Class CorrelationLength
    Private _Yf As Double = Nothing
    Public Property Yf As Double
        Get
            Return _Yf
        End Get
        Set(value As Double)
            _Yf = value
            Solve()
        End Set
    End Property

    Private _TopElev As Double
    Private Property TopElev As Double
        Get
            Return _TopElev
        End Get
        Set(value As Double)
            _TopElev = value
            Solve()
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(_yf As Double, _Elev As Double, Optional _BTopManual As Double = 0.0, Optional _BBotManual As Double = 0.0, Optional _Overrideh As Double = 0.0)
        ' Solve is suppressed while the five inputs are assigned so it never runs on half-set
        ' values, and the backing fields are cleared so that Solve's seeding branch runs on the
        ' single call at the end.
        DisableSolve = True
        ClearBackingFields()
        Yf = _yf
        TopElev = _Elev
        BTopManual = _BTopManual
        BBotManual = _BBotManual
        Overrideh = _Overrideh
        DisableSolve = False
        Solve()
    End Sub

    Private _Lj As Parameter
    Private _b As Parameter

    Public Property Lj_Top As Parameter
    Public Property Lj_Bot As Parameter

    Public Property Zcr As Parameter

    Public Function Lj(Optional ForceRecalculate As Boolean = False) As Parameter
        If _Lj Is Nothing Or ForceRecalculate Then
            ' Parameter values are used directly in arithmetic here, so Yf / _b is a plain Double;
            ' _b must already have been set by B before this runs.
            Dim Cond1 = New Parameter("Ratio", $"{Html.Subscript("y", "f")}/{_b.Parameter}", Yf / _b, Unit.None.Places3, "NONE")
            Dim LjSymbol As String = Html.Subscript("L", "j")
            ' Example: Yf=0.3 and b=1.5 give a ratio of 0.2, which falls in the middle band, so
            ' Lj=(4.8+12·0.2)·1.5=10.8.
            Select Case Yf / _b
                Case Is < 0.1
                    _Lj = New Parameter(LjSymbol, $"Since {Cond1} < 0.1: 6•{_b}", 6.0 * _b, Unit.Length.Ft_m_3places, "METRIC")
                Case Is > 0.6
                    _Lj = New Parameter(LjSymbol, $"Since {Cond1} > 0.6: 12•{_b}", 12.0 * _b, Unit.Length.Ft_m_3places, "METRIC")
                Case Else
                    _Lj = New Parameter(LjSymbol, $"Since 0.1 > {Cond1} > 0.6: (4.8+12•{Cond1})•{_b}", (4.8 + 12.0 * Yf / _b) * _b, Unit.Length.Ft_m_3places, "METRIC")
            End Select
            ' Attaches the Yf/b ratio to the Lj parameter's OutputPre so the ratio is shown ahead
            ' of it.
            _Lj.OutputPre.Add(Cond1)
        End If

        ' The window is rebuilt on every call, even when the cached _Lj is reused.
        Lj_Top = New Parameter(Html.Subscript("L", "jt"), "Correlation Length Top Elev", 0.0, Unit.Length.Ft_m_3places, "METRIC")
        Lj_Bot = New Parameter(Html.Subscript("L", "jb"), "Correlation Length Bottom Elev", 0.0, Unit.Length.Ft_m_3places, "METRIC")
        Dim StackHt As Double = H()

        ' Near the top, the window is pinned to the stack top; for example, H=50, Lj=10.8 and
        ' TopElev=45 give 45≥39.2, so the window is 39.2..50.
        If TopElev >= (StackHt - _Lj) Then
            Lj_Top.Value = StackHt
            Lj_Bot.Value = StackHt - _Lj
        ElseIf TopElev <= _Lj Then
            Lj_Top.Value = _Lj
            Lj_Bot.Value = 0.0
        Else
            ' Otherwise the window is centred on TopElev, so TopElev=20 and Lj=10.8 give
            ' 14.6..25.4.
            Lj_Top.Value = TopElev + (_Lj / 2.0)
            Lj_Bot.Value = TopElev - (_Lj / 2.0)
        End If

        Zcr = New Parameter(Html.Subscript("Z", "cr"), $"Center of Correlation Length: 0.5•({Lj_Top}+{Lj_Bot})", 0.5 * (Lj_Top + Lj_Bot), Unit.Length.Ft_m_3places, "METRIC")
        Return _Lj
    End Function

    Private Property BTopManual As Double = 0.0

    Private Property BBotManual As Double = 0.0

    ''' <summary>
    ''' The value is cached in _b and only recomputed when it is empty or ForceRecalculate is set.
    ''' </summary>
    Public ReadOnly Property B(Optional ForceRecalculate As Boolean = False) As Parameter
        Get
            If _b Is Nothing Or ForceRecalculate Then
                Dim Value As Double
                ' Manual widths are used only when both are nonzero; otherwise the width comes
                ' from the riser's WindOD averaged by AvgODRange.
                If BTopManual.IsNotZero AndAlso BBotManual.IsNotZero Then
                    If Lj_Top IsNot Nothing AndAlso Lj_Top.Value.IsNotZero AndAlso Lj_Bot.Value.IsNotZero AndAlso Lj_Top.Value > Lj_Bot.Value Then
                        ' With a valid window (both ends nonzero and top above bottom), passes 0,
                        ' the window midpoint and H together with the bottom and top manual widths
                        ' to Interpolate_LinLin, so the width depends on where the window sits.
                        Value = ValretroFunctions.Interpolate_LinLin(0.0, (Lj_Bot.Value + Lj_Top.Value) * 0.5, H(), BBotManual, BTopManual, True)
                    Else
                        Value = 0.5 * (BTopManual + BBotManual)
                    End If
                Else
                    ' And binds tighter than Or, so this reads as (both ends near zero) Or (top is
                    ' NaN); in that case the whole stack height is averaged instead of the window.
                    If Lj_Top.Value.IsZero((0.0001)) And Lj_Bot.Value.IsZero(0.0001) Or Double.IsNaN(Lj_Top) Then
                        Value = GlobalValretroStack.StackSys.Riser.RisElems.AvgODRange(ElevationHelper.StackHtGlobal, 0.0, "WindOD") * 0.304801
                    Else
                        ' The window ends are multiplied by 3.280829131138021 before AvgODRange
                        ' and the result by 0.304801.
                        Value = GlobalValretroStack.StackSys.Riser.RisElems.AvgODRange(Lj_Top * 3.280829131138021, Lj_Bot * 3.280829131138021, "WindOD") * 0.304801
                    End If
                End If
                _b = New Parameter("b", $"Average Width", Value, Unit.Length.Ft_m_3places, "METRIC")
            End If
            Return _b
        End Get
    End Property

    Private Property Overrideh As Double = 0.0
    Private Function H() As Double
        ' A nonzero Overrideh replaces the height taken from ElevationHelper.StackHtGlobal.
        Return If(Overrideh.IsNotZero, Overrideh, ElevationHelper.StackHtGlobal * 0.304801)
    End Function

    Public Property CorrelationIterations As New GenericCollection(Of CorrelationIteration)


    ''' <summary>
    ''' Read through late binding as a Boolean; only the parameterised constructor toggles it.
    ''' </summary>
    Private ReadOnly DisableSolve As Object = False
    Private Sub Solve()
        If DisableSolve Then Exit Sub

        ' Seeds a window from 0 to TopElev, with Lj equal to that span, because B's fallback
        ' branch reads Lj_Top and Lj_Bot and would fail on Nothing.
        If Lj_Top Is Nothing Then
            Lj_Top = New Parameter("Ljtop", "", TopElev, Unit.Elevation.Flex3, "METRIC")
            Lj_Bot = New Parameter("Ljbot", "", 0.0, Unit.Elevation.Flex3, "METRIC")
            _Lj = New Parameter("Lj", "", (Lj_Top - Lj_Bot), Unit.Length.Ft_m_3places, "ENGLISH")
        End If

        _b = B()
        Dim Counter As Integer
        Dim i As Double

        ' Each pass recomputes Lj and the window from the current b, logs the state, then
        ' re-averages b over the new window.
        Do
            Lj(True)
            IterationAdd("")

            Dim OldB As Parameter = _b
            Dim NewB As Parameter = B(True)
            ' Stops when b changes by 0.001 or less, or after 20 passes, whichever comes first.
            i = Math.Abs(NewB - OldB)
            Counter += 1

        Loop Until i <= 0.001 Or Counter = 20
        ' Logs the state again after the loop, so the last entry carries the final b alongside the
        ' Lj computed from the previous b. CorrelationIterations is never cleared here, so entries
        ' build up across repeated Solve calls.
        IterationAdd("")

    End Sub

    ''' <summary>
    ''' Clears the cached Lj and b and the window parameters, which forces Solve to seed again and B
    ''' to recompute.
    ''' </summary>
    Private Sub ClearBackingFields()
        _Lj = Nothing
        _b = Nothing
        _Lj_Top = Nothing
        _Lj_Bot = Nothing
    End Sub

#Region "Iterations"


    Public Sub IterationAdd(ByVal Description As String)

        ' Needs _b, _Lj and Lj_Top to be non-Nothing, which Solve ensures before calling it.
        CorrelationIterations.Add(New CorrelationIteration(Description, _b.Value, _Yf, _Lj.Value, Lj_Top.Value, Lj_Bot.Value))
    End Sub


#End Region

End Class

<Serializable>
Public Class CorrelationLengthCollection
    Inherits List(Of CorrelationLength)
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates one CorrelationLength per antinode elevation, each solved on construction with the
    ''' shared yf.
    ''' </summary>
    Public Sub New(ByVal Antinodes As List(Of Double), ByVal yf As Double, ByVal Riser As ClsRiser)
        For i As Integer = 0 To Antinodes.Count - 1
            Add(New CorrelationLength(yf, Antinodes(i)))
        Next
    End Sub

    ''' <summary>
    ''' Each assignment triggers a full Solve on that member.
    ''' </summary>
    Public Sub Update_yf(ByVal Yf As Double)
        For i As Integer = 0 To Count - 1
            Item(i).Yf = Yf
        Next
    End Sub

End Class

<Serializable>
Public Class CorrelationIteration

    ''' <summary>
    ''' An immutable-style snapshot of one iteration step, holding plain values rather than
    ''' Parameter references.
    ''' </summary>
    Public Sub New(_Description As String, _b As Double, _Yf As Double, _Lj As Double, _Ljt As Double, _Ljb As Double)
        Description = _Description
        b = _b
        Yf = _Yf
        Lj = _Lj
        Ljt = _Ljt
        Ljb = _Ljb
    End Sub

    Public Description As String
    Public b As Double
    Public Yf As Double
    Public Lj As Double
    Public Ljt As Double
    Public Ljb As Double

    Public ReadOnly Property Lj_b() As Double
        Get
            ' This is Double division, so b=0 yields Infinity or NaN rather than an exception;
            ' Yf_b behaves the same way.
            Return Lj / b
        End Get
    End Property


    Public ReadOnly Property Yf_b() As Double
        Get
            Return Yf / b
        End Get
    End Property


End Class
