Option Strict Off

''' <summary>
''' Stack-design arithmetic that runs without WPF. The wind standards and the WRC checks are built
''' from Entry objects (Units, Parameter), which need WPF, so only the tuned mass damper's
''' two-degree-of-freedom response (a Shared calculation of ClsTMD) is reached here.
''' </summary>
Public Class StackEngineTests

    ''' <summary>
    ''' Den Hartog: with optimum tuning 1/(1+μ) and optimum damper damping, an undamped structure's
    ''' peak amplification is √(1+2/μ), about 10.05 for μ = 0.02, so the TMD gives it an equivalent
    ''' damping of about 5%.
    ''' </summary>
    <Fact>
    Public Sub TMD_OptimumTuning_GivesDenHartogPeakAmplification()
        Dim Mu = 0.02
        Dim ZetaOpt = Math.Sqrt(3 * Mu / (8 * (1 + Mu) ^ 3))
        Dim A = ClsTMD.Calc_Amplification(1 / (1 + Mu), Mu, 0.0, ZetaOpt)
        Assert.InRange(A, Math.Sqrt(1 + 2 / Mu) * 0.97, Math.Sqrt(1 + 2 / Mu) * 1.03)
        Assert.InRange(1 / (2 * A), 0.048, 0.052)
    End Sub

    <Fact>
    Public Sub TMD_Detuned_LosesDamping()
        Dim Mu = 0.02
        Dim ZetaOpt = Math.Sqrt(3 * Mu / (8 * (1 + Mu) ^ 3))
        Dim Tuned = ClsTMD.Calc_Amplification(1 / (1 + Mu), Mu, 0.002, ZetaOpt)
        Dim Detuned = ClsTMD.Calc_Amplification(1.15 / (1 + Mu), Mu, 0.002, ZetaOpt)
        Assert.True(Detuned > 1.5 * Tuned)
    End Sub

    ''' <summary>
    ''' Without a damper mass the system is the bare structure: peak 1/(2ζs) at resonance.
    ''' </summary>
    <Fact>
    Public Sub TMD_NoMass_LeavesStructuralDampingOnly()
        Dim A = ClsTMD.Calc_Amplification(0.98, 0.0, 0.01, 0.1)
        Assert.InRange(A, 49.0, 51.0)
    End Sub

End Class
