Option Strict Off

''' <summary>
''' Stack-design arithmetic that runs without WPF. The wind standards, the tuned mass damper and the
''' WRC checks are built from Entry objects (Units, Parameter), which need WPF, so only the WRC 537
''' figure reader and the natural-frequency table of the eigen solution are reached here.
''' </summary>
Public Class StackEngineTests

    <Fact>
    Public Sub WRC537_Figure_InterpolatesLogLogAndHoldsLimits()
        Dim F = NameSpaceWRC.WRC537Figures.GetFigure(NameSpaceWRC.WRC.Fig_1C)
        Assert.Equal(0.1153, F.Value(50, 0.1), 4)
        Dim Mid = F.Value(50, Math.Sqrt(0.1 * 0.125))
        Assert.Equal(Math.Sqrt(F.Value(50, 0.1) * F.Value(50, 0.125)), Mid, 6)
        Dim MidGamma = F.Value(Math.Sqrt(50 * 75), 0.1)
        Assert.Equal(Math.Sqrt(F.Value(50, 0.1) * F.Value(75, 0.1)), MidGamma, 6)
        Assert.Equal(F.Value(300, 0.01), F.Value(400, 0.005), 6)
        Assert.Equal(F.Value(5, 0.5), F.Value(2, 0.8), 6)
        Assert.Equal(5.0, F.Gamma_Lwr)
        Assert.Equal(300.0, F.Gamma_Upr)

        ' Fig 1B-1 stops short of 0.5 on the thin-shell curves; the limits follow the data.
        Dim F1B1 = NameSpaceWRC.WRC537Figures.GetFigure(NameSpaceWRC.WRC.Fig_1B_1)
        Dim Last = F1B1.Limits(F1B1.Limits.Count - 1)
        Assert.Equal(300.0, Last.Gamma)
        Assert.Equal(0.01, Last.Beta_Lwr)
        Assert.Equal(0.2, Last.Beta_Upr)
    End Sub

    <Fact>
    Public Sub Evd_FrequencyTableSkipsBothMembersOfAComplexPair()
        ' Eigenvalues 1 + i and 1 - i sit on coordinates 0 and 2; the real 0.5 on coordinate 1 is
        ' dropped by alpha < 1, so no row may remain.
        Dim a = MathNet.Numerics.LinearAlgebra.Double.DenseMatrix.OfArray(New Double(,) {{1, 0, -1}, {0, 0.5, 0}, {1, 0, 1}})
        Assert.Equal(0, ZalsaDex.Evd.BuildEvdDataTable(a.Evd()).Rows.Count)
    End Sub

End Class
