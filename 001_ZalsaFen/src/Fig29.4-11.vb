' Computes two coefficient sets, GCgn and GCgm, for zones "1" and "2" by reading chart lines keyed
' on the reduced frequency Ns and on the area. The constructor fixes w, n, Beta and Lc. Ns also
' depends on the shared global V. A1 and A2 come from Lc, and GCgn and GCgm use them to choose, or
' blend between, the lower-area and upper-area chart values. Each result is then scaled by
' BetaFactor. Every Parameter property is rebuilt on each read, with its own formula label and
' chart reference.
Imports ZalsaDex
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.ValretroFunctions

Public Class A722_MWFRS_Fig29_4_11
    Public Property Reference As String 'ASCE7-22 - Figure 29.4-11
    ''' <summary>
    ''' Assigned only by the four-argument constructor. With the parameterless constructor they stay
    ''' zero, so A1 and A2 become 0 and Beta is 0.
    ''' </summary>
    Private ReadOnly w, n, Beta, Lc As Double
    ''' <summary>
    ''' HTML label for Lc, reused inside the description strings of Ns, A1 and A2.
    ''' </summary>
    Private ReadOnly Lc_Param As String = Html.Subscript("L", "c")
    Public Sub New() : End Sub
    Public Sub New(_w As Double, _n As Double, _Beta As Double, _Lc As Double)
        Reference = "29.4-11"
        w = _w : n = _n : Beta = _Beta : Lc = _Lc
    End Sub
    Public ReadOnly Property Ns As Parameter
        Get
            ' Recomputed on every read from the global V, so a change to V changes Ns and every
            ' chart value derived from it. For example, n = 2, Lc = 10 and V = 68.2 give
            ' 0.682•2•10/68.2 = 0.2.
            Return New Parameter(0.682 * n * Lc / MainMenuGlobal.ASCE.Standard.V, Html.Subscript("N", "s"), "Reduced Frequency: 0.682•n•" & Lc_Param & "/V " & Ref.Ch29.Solar.Ground.ReducedFreqEqn.Brackets, Unit.Dynamic.Hz)
        End Get
    End Property
    Public ReadOnly Property A1 As Parameter
        Get
            ' Capped at 500. For example, Lc = 10 gives 400, while Lc = 12 gives 576, which is
            ' capped to 500.
            Return New Parameter(Math.Min(4 * Lc ^ 2, 500), Html.Subscript("A", "1"), "Lower Bound Area Figure: Min(4•" & Html.Superscript(Lc_Param, "2") & ", 500) " & Ref.Ch29.Solar.Ground.DynFig.Brackets, Unit.Area.Ft_m_2place)
        End Get
    End Property
    Public ReadOnly Property A2 As Parameter
        Get
            ' Capped at 1000. For example, Lc = 10 gives 1500, which is capped to 1000, so the
            ' blend band runs from 400 to 1000.
            Return New Parameter(Math.Min(15 * Lc ^ 2, 1000), Html.Subscript("A", "2"), "Upper Bound Area Figure: Min(15•" & Html.Superscript(Lc_Param, "2") & ", 1000) " & Ref.Ch29.Solar.Ground.DynFig.Brackets, Unit.Area.Ft_m_2place)
        End Get
    End Property
    Public ReadOnly Property BetaFactor As Parameter
        Get
            ' Beta = 0.04 gives (0.25)^0.5 = 0.5, and Beta = 0.01 gives 1. Beta = 0 makes the
            ' Double division infinite.
            Return New Parameter((0.01 / Beta) ^ 0.5, Html.Subscript("B", "fac"), "Damping Factor: " & Html.Superscript("(0.01/Beta)", "0.5") & " " & Ref.Ch29.Solar.Ground.DynFig.Brackets, Unit.None.Places3)
        End Get
    End Property
    ''' <summary>
    ''' Area selects the lower chart (at or below A1), a blend of both charts (strictly between A1
    ''' and A2), or the upper chart (at or above A2). Within each case, w selects the row set.
    ''' </summary>
    Public Function GCgn(Zone As String, Area As Double) As Double
        Dim val As Double
        Select Case Area
            Case <= A1
                ' The cases are tested in order, so w = 15 takes the 15-to-60 row. Negative w
                ' falls into the below-15 row, and w above 60 gives 0.
                Select Case w
                    Case Is < 15 : val = GCgn0to15A1(Zone)
                    Case 15 To 60 : val = GCgn15to60A1(Zone)
                    Case Else : val = 0
                End Select
            Case < A2
                Select Case w
                    Case Is < 15 : val = Interpolate_LinLin(A1, Area, A2, GCgn0to15A1(Zone), GCgn0to15A2(Zone), True)
                    Case 15 To 60 : val = Interpolate_LinLin(A1, Area, A2, GCgn15to60A1(Zone), GCgn15to60A2(Zone), True)
                    Case Else : val = 0
                End Select
            ' An Area exactly equal to A2 lands here, not in the blend.
            Case Else
                Select Case w
                    Case Is < 15 : val = GCgn0to15A2(Zone)
                    Case 15 To 60 : val = GCgn15to60A2(Zone)
                    Case Else : val = 0
                End Select
        End Select
        ' A zone other than "1" or "2" yields 0 before this scaling.
        Return val * BetaFactor
    End Function
    Private Function GCgn0to15A1(Zone As String) As Double
        Select Case Zone
            ' Called with the Ns bounds 0.2 and 0.7 and the chart values paired with those bounds.
            Case "1" : Return ChartValLinear(0.2, Ns, 0.7, 1.2, 0.36)
            Case "2" : Return ChartValLinear(0.2, Ns, 0.7, 2.2, 0.8)
            Case Else : Return 0
        End Select
    End Function
    Private Function GCgn0to15A2(Zone As String) As Double
        Select Case Zone
            Case "1" : Return ChartValLinear(0.2, Ns, 0.7, 0.9, 0.2)
            Case "2" : Return ChartValLinear(0.2, Ns, 0.7, 1.2, 0.3)
            Case Else : Return 0
        End Select
    End Function
    Private Function GCgn15to60A1(Zone As String) As Double
        Select Case Zone
            Case "1"
                ' Splits at Ns = 0.3 into two segments. The first segment's end value equals the
                ' second segment's start value (1.2 here), so the result is continuous at 0.3. The
                ' same holds for every zone below.
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 2.4, 1.2)
                Return ChartValLinear(0.3, Ns, 0.7, 1.2, 0.4)
            Case "2"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 4.2, 1.6)
                Return ChartValLinear(0.3, Ns, 0.7, 1.6, 0.4)
            Case Else
                Return 0
        End Select
    End Function
    Private Function GCgn15to60A2(Zone As String) As Double
        Select Case Zone
            Case "1"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 1.7, 0.8)
                Return ChartValLinear(0.3, Ns, 0.7, 0.8, 0.4)
            Case "2"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 3.4, 1.2)
                Return ChartValLinear(0.3, Ns, 0.7, 1.2, 0.4)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Same area and w selection as GCgn, using the GCgm chart values. When the area falls between
    ''' A1 and A2 and w is above 60, the method returns 0 directly.
    ''' </summary>
    Public Function GCgm(Zone As String, Area As Double) As Double
        Dim val As Double
        Select Case Area
            Case <= A1
                Select Case w
                    Case Is < 15 : val = GCgm0to15A1(Zone)
                    Case 15 To 60 : val = GCgnm15to60A1(Zone)
                    Case Else : val = 0
                End Select
            Case < A2
                Select Case w
                    Case Is < 15 : val = Interpolate_LinLin(A1, Area, A2, GCgm0to15A1(Zone), GCgm0to15A2(Zone), True)
                    Case 15 To 60 : val = Interpolate_LinLin(A1, Area, A2, GCgnm15to60A1(Zone), GCgm15to60A2(Zone), True)
                    Case Else : Return 0
                End Select
            Case Else
                Select Case w
                    Case Is < 15 : val = GCgm0to15A2(Zone)
                    Case 15 To 60 : val = GCgm15to60A2(Zone)
                    Case Else : val = 0
                End Select
        End Select
        Return val * BetaFactor
    End Function
    Private Function GCgm0to15A1(Zone As String) As Double
        Select Case Zone
            Case "1" : Return ChartValLinear(0.2, Ns, 0.7, 0.27, 0.08)
            Case "2" : Return ChartValLinear(0.2, Ns, 0.7, 0.4, 0.17)
            Case Else : Return 0
        End Select
    End Function
    Private Function GCgm0to15A2(Zone As String) As Double
        Select Case Zone
            Case "1" : Return ChartValLinear(0.2, Ns, 0.7, 0.2, 0.05)
            Case "2" : Return ChartValLinear(0.2, Ns, 0.7, 0.26, 0.1)
            Case Else : Return 0
        End Select
    End Function
    ''' <summary>
    ''' The Ns = 0.3 split matches GCgn15to60A1, and the segments meet at 0.26 and 0.4.
    ''' </summary>
    Private Function GCgnm15to60A1(Zone As String) As Double
        Select Case Zone
            Case "1"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 0.4, 0.26)
                Return ChartValLinear(0.3, Ns, 0.7, 0.26, 0.1)
            Case "2"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 0.75, 0.4)
                Return ChartValLinear(0.3, Ns, 0.7, 0.4, 0.18)
            Case Else
                Return 0
        End Select
    End Function
    Private Function GCgm15to60A2(Zone As String) As Double
        Select Case Zone
            Case "1"
                ' The two segments meet at 0.18, and for zone "2" below they meet at 0.28.
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 0.34, 0.18)
                Return ChartValLinear(0.3, Ns, 0.7, 0.18, 0.08)
            Case "2"
                If Ns <= 0.3 Then Return ChartValLinear(0.2, Ns, 0.3, 0.64, 0.28)
                Return ChartValLinear(0.3, Ns, 0.7, 0.28, 0.08)
            Case Else
                Return 0
        End Select
    End Function
End Class
