' Computes external pressure coefficients for a dome standing on a cylinder or a flat slab, from
' the dome rise F, base diameter D and cylinder height H fixed at construction. The FigA, FigB and
' FigC helpers each give one h/D curve as a piecewise-linear function of f/D. Calc_Cp_A, Calc_Cp_B
' and Calc_Cp_C pick the two curves that bracket h/D and pass them to Interpolate_LinLin.
' Cp_LoadCase_A and Cp_LoadCase_B spread those three values across the base by horizontal position
' Y, and load case B uses Solve_Y25 and Arc_Ang_Solve to find where a 25-degree line from the base
' centre meets the dome.
Imports ZalsaDex.ValretroFunctions

<Serializable()>
Public Class ClsMWFRSDomed
    Private Property F As Double    'm
    Private Property D As Double    'm
    Private Property H As Double    'm
    Public Property Include_Cylinder As Boolean

    ''' <summary>
    ''' Leaves F, D and H at zero, so F / D and H / D give no usable ratio until the fields are
    ''' filled in again.
    ''' </summary>
    Public Sub New() 'Need empty class for hard drive serialization
        'Do Nothing
    End Sub

    ''' <summary>
    ''' A cylinder height of zero or less forces Include_Cylinder to False whatever the caller
    ''' passes; none of the Cp methods here read the flag.
    ''' </summary>
    Public Sub New(Dome_Ht As Double, Dia As Double, Cyl_Ht As Double, Optional _Include_Cylinder As Boolean = True)
        F = Dome_Ht
        D = Dia
        H = Cyl_Ht
        If Cyl_Ht <= 0 Then
            Include_Cylinder = False
        Else
            Include_Cylinder = _Include_Cylinder
        End If
    End Sub

#Region "All Load Cases"
    Public Function Cp_Windward() As Single
        Dim Val1 As Single, Val2 As Single, X1 As Single, X2 As Single

        Try

            Dim f_D As Single = CSng(F / D)
            Dim h_D As Single = CSng(H / D)
            ' h/D picks the bracket: 0 to 0.25 blends FigA0 into FigA25, above 0.25 up to 1 blends
            ' FigA25 into FigA1, and above 1 FigA1 is returned alone. For example H = 5 and D = 20
            ' give h/D = 0.25, so X1 = 0, X2 = 0.25. A negative h/D matches no branch and passes
            ' zeros for both ends.
            If h_D >= 0 And h_D <= 0.25 Then
                Val1 = FigA0()
                Val2 = FigA25()
                X1 = 0
                X2 = 0.25
            ElseIf h_D > 0.25 And h_D <= 1 Then
                Val1 = FigA25()
                Val2 = FigA1()
                X1 = 0.25
                X2 = 1
            ElseIf h_D > 1 Then
                'No Cylinder - Round Dome
                Return FigA1()
            End If
            Return Interpolate_LinLin(X1, h_D, X2, Val1, Val2, True)
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Dome"
    'A is a dome (or partial dome) with cylinder.  Does not include domed roofs on flat slab buildings.  For f/D values within cutoffs, use interpolation,
    Private Function FigA0() As Single
        ' The sloped piece meets both caps: f/D = 0.05 gives 0.150 and f/D = 0.5 gives 0.8.
        If F / D >= 0.05 And F / D <= 0.5 Then
            Return CSng(1.444 * (F / D) + 0.078)
        ElseIf F / D > 0.5 Then
            Return 0.8
        Else
            Return 0.15
        End If
    End Function

    Private Function FigA25() As Single
        ' At f/D = 0.05 the line gives -1.400, matching the low cap, and at 0.5 it gives 0.800,
        ' matching the high cap.
        If F / D >= 0.05 And F / D <= 0.5 Then
            Return CSng(4.889 * (F / D) - 1.645)
        ElseIf F / D > 0.5 Then
            Return 0.8
        Else
            Return -1.4
        End If
    End Function

    Private Function FigA1() As Single
        Try
            ' The top piece gives 0.8 at f/D = 0.5 and -1.4 at 0.32, where the middle piece gives
            ' -1.3996, so the two join.
            If F / D >= 0.32 And F / D <= 0.5 Then
                Return CSng(12.222 * (F / D) - 5.311)
            ElseIf F / D >= 0.1 And F / D < 0.32 Then
                Return CSng(1.364 * (F / D) - 1.836)
            ElseIf F / D >= 0.05 And F / D < 0.1 Then
                Return CSng(-0.6 * (F / D) - 1.04)
            ElseIf F / D > 0.5 Then
                Return 0.8
            Else
                Return -1.7
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#Region "Cylinder Only per Figure 27.4-4 - Not applicable with Dome (Dome is on cylinder)"
    ''' <summary>
    ''' The cylinder curves are constants, 0 at h/D = 0 and -0.5 at h/D = 0.5, and are read only by
    ''' Calc_Cp_C.
    ''' </summary>
    Private Function FigC0() As Single
        Dim Val As Single
        Val = 0
        Return Val
    End Function

    Private Function FigC5() As Single
        Dim Val As Single
        Val = -0.5
        Return Val
    End Function
#End Region

#Region "Domed roofs on flat slab buildings - Figure 27.4-5"
    'B figures apply for domed roofs on flat slab buildings
    Private Function FigB0() As Single
        Try
            ' At f/D = 0.05 the line gives -0.251 and at 0.5 it gives -1.201, meeting the caps on
            ' either side.
            If F / D >= 0.05 And F / D <= 0.5 Then
                Return CSng(-2.111 * (F / D) - 0.145)
            ElseIf F / D < 0.05 Then
                Return -0.25
            Else
                Return -1.2
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FigB5() As Single

        Try


            ' The top piece reaches -1.5 at f/D = 0.5, matching the cap, and the lower two pieces
            ' both give -0.793 at f/D = 0.1.
            If F / D >= 0.25 And F / D <= 0.5 Then
                Return CSng(-1.2 * (F / D) - 0.9)
            ElseIf F / D >= 0.1 And F / D < 0.25 Then
                Return CSng(-2.6 * (F / D) - 0.533)
            ElseIf F / D >= 0.05 And F / D < 0.1 Then
                Return CSng(-6.933 * (F / D) - 0.1)
            ElseIf F / D > 0.5 Then
                Return -1.5
            Else
                Return -0.5
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Fig A Cp"
    Public Function Calc_Cp_A() As Double
        'Cp if load goes through as A Figure per 27.4.4.1
        'for fIf h/D values within boundaries, use interpolation,
        Dim Val1 As Double, Val2 As Double, X1 As Double, X2 As Double

        Try

            Dim f_D As Double = F / D
            Dim h_D As Double = H / D
            ' Uses the same brackets and curves as Cp_Windward but returns Double.
            If h_D >= 0 And h_D <= 0.25 Then
                Val1 = FigA0()
                Val2 = FigA25()
                X1 = 0
                X2 = 0.25
            ElseIf h_D > 0.25 And h_D <= 1 Then
                Val1 = FigA25()
                Val2 = FigA1()
                X1 = 0.25
                X2 = 1
            ElseIf h_D > 1 Then
                'No Cylinder
                Return FigA1()
            End If
            Return Interpolate_LinLin(X1, h_D, X2, Val1, Val2, True)
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Fig B Cp"
    Public Function Calc_Cp_B() As Double
        'Cp if load goes through as B Figure per 27.4.4.2 at any middle point
        'for fIf h/D values within boundaries, use interpolation,
        Dim Val1 As Double, Val2 As Double, X1 As Double, X2 As Double

        Try

            Dim f_D As Double = F / D
            Dim h_D As Double = H / D
            ' The B curves span only h/D 0 to 0.5; anything taller takes FigB5 alone.
            If h_D >= 0 And h_D <= 0.5 Then
                Val1 = FigB0()
                Val2 = FigB5()
                X1 = 0
                X2 = 0.5
            ElseIf h_D > 0.5 Then
                Return FigB5()
            End If
            Return Interpolate_LinLin(X1, h_D, X2, Val1, Val2, True)
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Fig C Cp"
    Public Function Calc_Cp_C() As Double
        'Cp if load goes through as C Figure per 27.4.4.3 at any middle point
        'for fIf h/D values within boundaries, use interpolation,
        Dim Val1 As Double, Val2 As Double, X1 As Double, X2 As Double

        Try

            Dim f_D As Double = F / D
            Dim h_D As Double = H / D
            ' For h/D = 0.25 the bracket is X1 = 0, X2 = 0.5 with end values 0 and -0.5.
            If h_D >= 0 And h_D <= 0.5 Then
                Val1 = FigC0()
                Val2 = FigC5()
                X1 = 0
                X2 = 0.5
            ElseIf h_D > 0.5 Then
                Return FigC5()
            End If
            Return Interpolate_LinLin(X1, h_D, X2, Val1, Val2, True)
        Catch ex As Exception
            Throw
        End Try

    End Function
#End Region

#Region "Determine Cp for Chosen LoadCase - Summary"
    Public Function Cp_LoadCase_A(Y As Double) As Double
        Dim Cp_A As Double = Calc_Cp_A()
        Dim Cp_B As Double = Calc_Cp_B()
        Dim Cp_C As Double = Calc_Cp_C()

        ' Y runs from -D/2, where Cp_A applies, through 0 (Cp_B) to D/2 (Cp_C); Y = 0 takes the
        ' first bracket, whose upper end is Cp_B.
        If Y <= 0 Then
            Return Interpolate_LinLin(-D / 2, Y, 0, Cp_A, Cp_B, True)
        Else
            Return Interpolate_LinLin(0, Y, D / 2, Cp_B, Cp_C, True)
        End If
    End Function

    Public Function Solve_Y25() As Double
        Dim Arc_Rad As Double = Calc_Arc_Radius(D, F)
        Dim Desired_Arc_Ang As Double = 25
        Dim Arc_Ang_Rad As Double = Arc_Ang_Solve(Desired_Arc_Ang, Arc_Rad, D, F)
        ' The horizontal offset of the arc point is negated to place Y25 on the Cp_A side of the
        ' centre.
        Return -Arc_Rad * Math.Cos(Arc_Ang_Rad)
    End Function

    Public Function Cp_LoadCase_B(Y As Double, Z As Double) As Double
        Dim Cp_A As Double = Calc_Cp_A()
        Dim Cp_B As Double = Calc_Cp_B()
        Dim Cp_C As Double = Calc_Cp_C()

        ' For Y < 0, the elevation angle of (Y, Z - H) seen from the base centre decides: up to 25
        ' degrees gives Cp_A outright, steeper blends from Cp_A at Y25 to Cp_B at 0. Y25 is
        ' computed even when the first branch returns.
        If Y < 0 Then
            Dim Y25 As Double = Solve_Y25()
            If RadToDeg(Math.Atan((Z - H) / Math.Abs(Y))) <= 25 Then
                Return Cp_A
            Else
                Return Interpolate_LinLin(Y25, Y, 0, Cp_A, Cp_B, True)
            End If
        Else
            Return Interpolate_LinLin(0, Y, D / 2, Cp_B, Cp_C, True)
        End If
    End Function

    Public Function Arc_Ang_Solve(Desired_Arc_Ang As Double, Arc_Rad As Double, Arc_Wid As Double, Arc_Depth As Double) As Double
        Dim Total_Ang_Rad As Double = Calc_Arc_Total_Angle_Rad(Arc_Wid, Arc_Rad)
        Dim Max_Arc_Ang As Double = Math.PI / 2 - Total_Ang_Rad / 2
        ' The huge start value makes the first step the initial best; if the sweep has no steps,
        ' Min_Ang stays 0.
        Dim Curr_Min As Double = 9.0E+99
        Dim Min_Ang As Double = 0
        ' For each 0.01-radian step, X is the arc point's horizontal offset and R sin(Ang) - (R -
        ' depth) its height above the chord, since the centre lies R - depth below it. Their atan
        ' is the elevation seen from the chord midpoint, and the step nearest Desired_Arc_Ang
        ' wins. When Arc_Depth equals Arc_Rad this elevation equals Ang, so the step nearest 0.436
        ' rad (25 degrees) is chosen.
        For Ang As Double = Max_Arc_Ang To Math.PI / 2 Step 0.01
            Dim X As Double = Arc_Rad * Math.Cos(Ang)
            Dim Temp As Double = Math.Abs(RadToDeg(Math.Atan((-(Arc_Rad - Arc_Depth) + Arc_Rad * Math.Sin(Ang)) / X)) - Desired_Arc_Ang)
            If Temp < Curr_Min Then
                Curr_Min = Temp
                Min_Ang = Ang
            End If
        Next
        Return Min_Ang
    End Function
#End Region

End Class
