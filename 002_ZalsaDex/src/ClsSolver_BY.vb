' Solves iteratively for the bolt tensile stress and the compressive stress under a circular
' bolted base ring loaded by a moment and a vertical force, then formats the results and the
' iteration history as report output. The constructor stores the inputs and runs Solve at once.
' Solve starts from a neutral-axis factor k and looks up Cc, Ct, z and j for that k. From those it
' computes Ftens, Fcomp, fs and fc, then derives a new k from the latest fs and fc, repeating
' until the stresses settle. Each pass appends to parallel history lists, and the public parameter
' functions read the last entries, so they depend on Solve having run. Calculations and
' IterationTable render n, t1 to t3 and those lists as a table with notes.
Imports ZalsaDex.Reports
Imports ZalsaDex.Reports.Add
Imports ZalsaDex.Reports.Add.ReportExtensions
Imports System.Windows.Media

<Serializable> Partial Public Class ClsSolver_BY

    Private ReadOnly SupportType As String
    Private Moment As Units.Moment
    Private Vertical, Pallow As Units.Force
    Private Nbolt As Units.[Integer]
    Private Abolt, Aroot As Units.Area
    Private BCD, OD, ID As Units.Length
    Private Esteel, Econc, Fcallow As Units.Stress
    ''' <summary>
    ''' The four tables below each hold 21 entries that must stay aligned by index with these 21 k
    ''' values, which run from 0 to 1 in steps of 0.05, because List_Lookup is always called with
    ''' KList as the key list.
    ''' </summary>
    Private ReadOnly Property KList As New List(Of Double) From {0, 0.05, 0.1, 0.15, 0.2, 0.25, 0.3, 0.35, 0.4, 0.45, 0.5, 0.55, 0.6, 0.65, 0.7, 0.75, 0.8, 0.85, 0.9, 0.95, 1}
    Private ReadOnly Property CcList As New List(Of Double) From {0, 0.6, 0.852, 1.049, 1.218, 1.37, 1.51, 1.64, 1.765, 1.884, 2.0, 2.113, 2.224, 2.33, 2.442, 2.551, 2.661, 2.772, 2.887, 3.008, 3.142}
    Private ReadOnly Property CtList As New List(Of Double) From {3.142, 3.008, 2.887, 2.772, 2.661, 2.551, 2.442, 2.333, 2.224, 2.113, 2.0, 1.884, 1.765, 1.64, 1.51, 1.37, 1.218, 1.049, 0.852, 0.6, 0.01}
    Private ReadOnly Property ZList As New List(Of Double) From {0.5, 0.49, 0.48, 0.469, 0.459, 0.448, 0.438, 0.427, 0.416, 0.404, 0.393, 0.381, 0.369, 0.357, 0.344, 0.331, 0.316, 0.302, 0.286, 0.27, 0.25}
    Private ReadOnly Property JList As New List(Of Double) From {0.75, 0.76, 0.766, 0.771, 0.776, 0.779, 0.781, 0.783, 0.784, 0.785, 0.786, 0.785, 0.784, 0.783, 0.781, 0.779, 0.776, 0.771, 0.766, 0.76, 0.75}

    ''' <summary>
    ''' Every Solve pass appends exactly one entry to each history list, so all of them stay the
    ''' same length and index i matches iteration Listm(i). ListFtens and ListFcomp hold pounds, and
    ''' ListFs and ListFc hold psi.
    ''' </summary>
    Private ReadOnly ListFs As New List(Of Double)
    Private ReadOnly ListFc As New List(Of Double)
    Private ReadOnly ListK As New List(Of Double)
    Private ReadOnly ListCc As New List(Of Double)
    Private ReadOnly ListCt As New List(Of Double)
    Private ReadOnly ListJ1 As New List(Of Double)
    Private ReadOnly ListZ As New List(Of Double)
    Private ReadOnly ListFtens As New List(Of Double)
    Private ReadOnly ListFcomp As New List(Of Double)
    Private ReadOnly Listm As New List(Of Integer)

    ''' <summary>
    ''' Set once at the end of Solve; FcMax and Pbolt branch on it.
    ''' </summary>
    Public IsConverged As Boolean
    ''' <summary>
    ''' True when the final fs is positive; IterationTable uses it to choose which non-convergence
    ''' message to print.
    ''' </summary>
    Private IsTension As Boolean

    ''' <summary>
    ''' Solve runs last because its Calc helpers read every field assigned above.
    ''' </summary>
    Public Sub New(SupportType As String, Moment As Units.Moment, Vertical As Units.Force, Nbolt As Units.[Integer], Abolt As Units.Area, Aroot As Units.Area, BCD As Units.Length, OD As Units.Length, ID As Units.Length, Pallow As Units.Force, Esteel As Units.Stress, Econc As Units.Stress, Fcallow As Units.Stress)

        Me.SupportType = SupportType
        Me.Moment = Moment
        Me.Vertical = Vertical
        Me.Nbolt = Nbolt
        Me.Abolt = Abolt
        Me.Aroot = Aroot
        Me.BCD = BCD
        Me.OD = OD
        Me.ID = ID
        Me.Pallow = Pallow
        Me.Esteel = Esteel
        Me.Econc = Econc
        Me.Fcallow = Fcallow

        Solve()

    End Sub

    ''' <summary>
    ''' Recomputes k from the current Fs and Fc instead of taking ListK.Last, so it shows the next
    ''' update step. Example: fs 20000 psi, n 8, fc 500 psi gives 1/(1+20000/4000) = 0.167.
    ''' </summary>
    Public Function k() As Units.Dimensionless

        k = New Units.Dimensionless(Me, "k", $"1/[1 +[{Fs()}/(n•{Fc()})] [Eqn 10.3]", Nothing, PublicConst.Sign.Signed, "k") With {.SetDefaultValue = Units.Dimensionless.From.Places3(1 / (1 + Fs().PSI / (N() * Fc().PSI)))}

    End Function

    ''' <summary>
    ''' Cc, Ct, z and j report the last lookups made by Solve, so they reflect the final iteration.
    ''' </summary>
    Public Function Cc() As Units.Dimensionless

        Cc = New Units.Dimensionless(Me, Html.Subscript("C", "c"), "Constant from Table 10.2", Nothing, PublicConst.Sign.Signed, "Cc") With {.SetDefaultValue = Units.Dimensionless.From.Places3(ListCc.Last)}

    End Function

    Private Function Ct() As Units.Dimensionless

        Ct = New Units.Dimensionless(Me, Html.Subscript("C", "t"), "Constant from Table 10.2", Nothing, PublicConst.Sign.Signed, "Ct") With {.SetDefaultValue = Units.Dimensionless.From.Places3(ListCt.Last)}

    End Function

    Private Function Z() As Units.Dimensionless

        Z = New Units.Dimensionless(Me, "z", "Constant from Table 10.2", Nothing, PublicConst.Sign.Signed, "Z") With {.SetDefaultValue = Units.Dimensionless.From.Places3(ListZ.Last)}

    End Function

    Private Function J() As Units.Dimensionless

        J = New Units.Dimensionless(Me, "j", "Constant from Table 10.2", Nothing, PublicConst.Sign.Signed, "J") With {.SetDefaultValue = Units.Dimensionless.From.Places3(ListJ1.Last)}

    End Function

    Private Function Fcomp() As Units.Force

        Fcomp = New Units.Force(Me, Html.Subscript("F", "comp"), $"{Ftens()}+{Vertical} [Eqn 10.27]", Nothing, PublicConst.Sign.Signed, "Fcomp") With {.SetDefaultValue = CalcFcomp()}

    End Function

    ''' <summary>
    ''' Compression equals the last tension plus the vertical load. Since CalcFtens never returns
    ''' below zero, Fcomp is never less than Vertical.
    ''' </summary>
    Private Function CalcFcomp() As Units.Force

        Return Units.Force.From.Pounds(ListFtens.Last + Vertical.Pounds)

    End Function

    Private Function Ftens() As Units.Force

        Dim Ft As Units.Force = CalcFtens(ListZ.Last, ListJ1.Last)

        Ftens = New Units.Force(Me, Html.Subscript("F", "tens"), $"({Moment}-{Vertical}•{Z()}•{BCD})/(j•{BCD}) ≥ 0 [Eqn 10.24]", Nothing, PublicConst.Sign.Signed, "Ftens") With {.SetDefaultValue = If(Ft.Pounds >= 0, Ft, Units.Force.From.Pounds(0))}

    End Function

    ''' <summary>
    ''' The moment is reduced by the vertical load acting at lever z·BCD, then divided by the arm
    ''' j·BCD, and negative results are clamped to 0. Example: M 1,000,000 lb-in, V 10,000 lb, z
    ''' 0.4, j 0.78, BCD 50 in gives 800,000/39 = 20,513 lb.
    ''' </summary>
    Private Function CalcFtens(z As Double, j As Double) As Units.Force

        Return Units.Force.From.Pounds(New Double() {(Moment.PoundInch - Vertical.Pounds * z * BCD.Inches) / (j * BCD.Inches), 0}.Max)

    End Function

    Private Function Fs() As Units.Stress

        Dim FsValue As Units.Stress = CalcFs()

        Fs = New Units.Stress(Me, Html.Subscript("f", "s"), $"{Ftens()}/({T1()}•({BCD}/2)•{Ct()}) [Eqn 10.9]", Nothing, PublicConst.Sign.Signed, "Fs") With {.SetDefaultValue = If(FsValue.PSI >= 0, FsValue, Units.Stress.From.PSI(0))}

    End Function

    ''' <summary>
    ''' The bolt stress spreads the last tension over an equivalent ring of width t1, radius BCD/2
    ''' and factor Ct. A zero tension gives fs 0, which makes the next Solve pass set k to 1.
    ''' </summary>
    Private Function CalcFs() As Units.Stress

        Return Units.Stress.From.PSI(Math.Max(0, ListFtens.Last / (T1.Inches * (BCD.Inches / 2) * ListCt.Last)))

    End Function

    Private Function Fc() As Units.Stress

        Fc = New Units.Stress(Me, Html.Subscript("f", "c"), $"{Fcomp()}/({T2()}+{N}•{T1()})•({BCD}/2)•{Cc()} [Eqn 10.18]", Nothing, PublicConst.Sign.Signed, "Fc") With {.SetDefaultValue = CalcFc(), .SetDefaultPsiKPa = True}

    End Function

    ''' <summary>
    ''' The compression acts on width t2 plus the bolt area transformed by n (n·t1). Unlike fs, this
    ''' result is not clamped.
    ''' </summary>
    Private Function CalcFc() As Units.Stress

        Return Units.Stress.From.PSI(ListFcomp.Last / ((T2.Inches + N * T1.Inches) * (BCD.Inches / 2) * ListCc.Last))

    End Function

    ''' <summary>
    ''' Scales fc out to the ring's outer edge by the ratio (2k·BCD + t3)/(2k·BCD). When the solve
    ''' did not converge, the value -1 flags the result instead.
    ''' </summary>
    Public Function FcMax() As Units.Stress

        If IsConverged Then

            FcMax = New Units.Stress(Me, Html.SubscriptDouble("f", "c", "max"), Html.Subscript("f", "c") & $"•(2•k•{BCD}+{T3()})/(2•k•{BCD}) [Eqn 10.30]", Nothing, PublicConst.Sign.Signed, "FcMax") With {.SetDefaultValue = Units.Stress.From.PSI(Fc() * (2 * ListK.Last * BCD.Inches + T3.Inches) / (2 * ListK.Last * BCD.Inches)), .SetDefaultPsiKPa = True}

        Else

            FcMax = New Units.Stress(Me, Html.SubscriptDouble("f", "c", "max"), "Solution did not converge [Eqn 10.30]", Nothing, PublicConst.Sign.Signed, "FcMax") With {.SetDefaultValue = Units.Stress.From.PSI(-1), .SetDefaultPsiKPa = True}

        End If

    End Function

    ''' <summary>
    ''' Multiplies the bolt stress by the root area and clamps it at zero. When the solve did not
    ''' converge, the value is forced to 0 while keeping the same formula text.
    ''' </summary>
    Public Function Pbolt() As Units.Force

        If IsConverged Then

            Pbolt = New Units.Force(Me, Html.Subscript("P", "bolt"), $"Max Bolt Load: {Fs()}•{Aroot} ≥ 0 [Eqn 10.35]", Nothing, PublicConst.Sign.Signed, "Pbolt") With {.SetDefaultValue = Units.Force.From.Pounds(Math.Max(0, Fs.PSI * Aroot.SquareInches)), .SetDefaultKipKN = True}

        Else

            Pbolt = New Units.Force(Me, Html.Subscript("P", "bolt"), $"Max Bolt Load: {Fs()}•{Aroot} ≥ 0 [Eqn 10.35]", Nothing, PublicConst.Sign.Signed, "Pbolt") With {.SetDefaultValue = Units.Force.From.Pounds(0), .SetDefaultKipKN = True}

        End If

    End Function

    ''' <summary>
    ''' Spreads the total bolt root area around the bolt circle circumference. Example: 24 bolts of
    ''' 1.0 sq in on a 60 in circle gives 24/(π·60) = 0.127 in.
    ''' </summary>
    Public Function T1() As Units.Length

        T1 = New Units.Length(Me, Html.Subscript("t", "1"), $"{Nbolt}•{Aroot}/(π•{BCD})", Nothing, PublicConst.Sign.Signed, "T1") With {.SetDefaultValue = Units.Length.From.Inches(Nbolt.All * Aroot.SquareInches / (Math.PI * BCD.Inches))}

    End Function

    ''' <summary>
    ''' The remaining ring width that carries compression. Example: OD 66 in and ID 54 in give t3 =
    ''' 6 in, and with t1 = 0.127 in, t2 = 5.873 in.
    ''' </summary>
    Public Function T2() As Units.Length

        T2 = New Units.Length(Me, Html.Subscript("t", "2"), $"({T3()}-{T1()})", Nothing, PublicConst.Sign.Signed, "T2") With {.SetDefaultValue = Units.Length.From.Inches(T3.Inches - T1.Inches)}

    End Function

    Public Function T3() As Units.Length

        T3 = New Units.Length(Me, Html.Subscript("t", "3"), $"({OD}-{ID})/2", Nothing, PublicConst.Sign.Signed, "T3") With {.SetDefaultValue = Units.Length.From.Inches((OD.Inches - ID.Inches) / 2)}

    End Function

    ''' <summary>
    ''' Only the exact string "Concrete Foundation" uses the modulus ratio, for example
    ''' 29,000,000/3,600,000 = 8.056. Any other support type uses 1.
    ''' </summary>
    Public ReadOnly Property N As Units.Dimensionless

        Get

            If SupportType = "Concrete Foundation" Then

                N = New Units.Dimensionless(Me, "n", $"Stiffness Ratio: {Esteel}/{Econc}", Nothing, PublicConst.Sign.Signed, "N") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Esteel / Econc)}

            Else

                N = New Units.Dimensionless(Me, "n", "Unity since it's steel baseplate on steel support", Nothing, PublicConst.Sign.Signed, "N") With {.SetDefaultValue = Units.Dimensionless.From.Places3(1)}

            End If

        End Get

    End Property

    Private Sub Solve()

        Dim m As Integer = 0
        Dim Tolerance As Double

        Do

            Listm.Add(m + 1)

            ' m counts passes. The loop stops after at least 10 passes once the tolerance is 0.01
            ' or less, or once the latest fs is negative, and it stops unconditionally at 50
            ' passes.
            Dim k As Double

            ' The first pass seeds k from the allowables: allowable bolt stress Pallow/Abolt
            ' against n·Fcallow. Example: 20,000 psi, n 8 and 1,000 psi give 1/(1+20000/8000) =
            ' 0.286. If IsMatch reports n near 1, the seed is 0.5 instead.
            If ListK.Count = 0 Then

                If IsMatch(N, 1, 0.01) Then

                    k = 0.5

                Else

                    k = 1 / (1 + Pallow.Pounds / Abolt.SquareInches / (N * Fcallow.PSI))

                End If

            Else

                ' Later passes feed back the previous pass's fs and fc.
                k = 1 / (1 + ListFs(ListFs.Count - 1) / (N() * ListFc(ListFc.Count - 1)))

            End If

            ' Clamped to the 0 to 1 span covered by KList.
            If k < 0 Then

                k = 0

            ElseIf k > 1 Then

                k = 1

            End If

            ' The order matters because each Calc helper reads .Last of lists filled just before
            ' it: the lookups come first, then Ftens, then Fcomp, then fs and fc.
            ListK.Add(k)
            ListCc.Add(List_Lookup(KList, CcList, k, True, True))
            ListCt.Add(List_Lookup(KList, CtList, k, True, True))
            ListZ.Add(List_Lookup(KList, ZList, k, True, True))
            ListJ1.Add(List_Lookup(KList, JList, k, True, True))

            ListFtens.Add(CalcFtens(ListZ.Last, ListJ1.Last))
            ListFcomp.Add(CalcFcomp().Pounds)
            ListFs.Add(CalcFs().PSI)
            ListFc.Add(CalcFc().PSI)

            m += 1

            If ListK.Count > 1 Then

                ' The tolerance is the larger relative change in fs or fc between the last two
                ' passes. The first pass uses 100, so it can never satisfy the tolerance.
                Tolerance = Math.Max(Math.Abs(ListFs(ListFs.Count - 1) - ListFs(ListFs.Count - 2)) / ListFs(ListFs.Count - 1), Math.Abs(ListFc(ListFc.Count - 1) - ListFc(ListFc.Count - 2)) / ListFc(ListFc.Count - 1))

            Else

                Tolerance = 100

            End If

        Loop Until (m >= 10 And Tolerance <= 0.01) Or m = 50 Or (m >= 10 And ListFs(ListFs.Count - 1) < 0)

        ' Convergence accepts the looser 0.1 tolerance but rejects any run that hit the 50-pass
        ' cap.
        IsConverged = ((Tolerance <= 0.1) AndAlso (Fs() >= 0) AndAlso (m < 50))
        IsTension = (Fs().PSI > 0)

    End Sub

    ''' <summary>
    ''' Adds a heading, the entries n and t1 to t3, then the iteration table.
    ''' </summary>
    Public Function Calculations() As ClsOutput_Collection

        Calculations = New ClsOutput_Collection

        With Calculations

            .AddLine("Solve for Tensile and Compressive Stresses Iteratively per Brownell & Young:", Nothing, Nothing, 12, General.HTMLFontStyle.Bold)
            .AddEntries2Col(N, T1, T2, T3)
            .Add(IterationTable())

        End With

        Return Extensions.[With](Calculations)

    End Function

    Private Function IterationTable() As ClsOutput_Collection

        Dim m As New Parameter("Iteration", "")

        IterationTable = New ClsOutput_Collection

        With IterationTable

            Dim MyTable As New ClsTableData(Me, 2, "", Nothing, "", False, False, True)

            With MyTable.Cols

                ' One row per Solve pass, with columns taken from the parallel history lists.
                .AddInteger(Listm, "Iteration", "")
                .AddDouble(k.Parameter, "", PublicUnits.Unit.None.Places3, ListK)
                .AddDouble(Cc.Parameter, "", PublicUnits.Unit.None.Places3, ListCc)
                .AddDouble(Ct.Parameter, "", PublicUnits.Unit.None.Places3, ListCt)
                .AddDouble(Z.Parameter, "", PublicUnits.Unit.None.Places3, ListZ)
                .AddDouble(J.Parameter, "", PublicUnits.Unit.None.Places3, ListJ1)
                ' Factor 0.001 converts psi to ksi and pounds to kips to match the column units.
                .AddDouble(Fc.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, List_Factor(ListFc, 0.001))
                .AddDouble(Fs.Parameter, "", PublicUnits.Unit.Stress.Ksi_Mpa.Places2, List_Factor(ListFs, 0.001))
                .AddDouble(Ftens.Parameter, "", PublicUnits.Unit.Force.Kip_KN, List_Factor(ListFtens, 0.001))
                .AddDouble(Fcomp.Parameter, "", PublicUnits.Unit.Force.Kip_KN, List_Factor(ListFcomp, 0.001))

            End With

            With MyTable.Notes

                .AddLine("Equations: ")
                .Add2Col(k, Cc, Ct, Z, J, Fcomp, Fs, Ftens, Fc)

            End With

            .Add(MyTable.Output(Nothing, True))

        End With

        ' A non-converged run gets one of two explanatory paragraphs, chosen by whether the final
        ' fs showed bolt tension. Converged runs get no extra text.
        If (IsConverged = False) And IsTension Then

            With IterationTable

                .AddLineMulti("The above table shows that convergence was not obtained using this method, usually this occurs when there are special circumstances with loads and/or geometry. Therefore simplified formulas will be utilized for bolt tension and compressive stress, which may give significantly different results than the Brownell and Young method; however, the results are generally conservative.", Nothing, Nothing, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()

            End With

        ElseIf (IsConverged = False) AndAlso (IsTension = False) Then

            With IterationTable

                .AddLineMulti("Based upon the above table,the Brownell and young method is predicting that the bolt may not see any tension, which means that the Brownell and Young method is not applicable for this situation.  Therefore simplified formulas will be utilized for bolt tension and compressive stress, which are generally conservative.  Please note that using the simplified method may indicate that tension does exist in the bolts.", Nothing, Nothing, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()

            End With

        End If

    End Function

End Class
