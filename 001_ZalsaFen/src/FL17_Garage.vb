' Two serializable report builders each take the currently selected wind standard and structure
' from MainMenuGlobal.ASCE.Standards, compute loads, and return a ClsOutput_Collection while also
' registering key results in the standard's CheckOut collection. The garage builder reads nominal
' door pressures from tables keyed by wind speed, roof slope and door width, blending between
' tabulated widths, then scales them by a factor picked from building height and exposure. The
' tile builder multiplies velocity pressure by tile geometry and coefficients to get an uplift
' moment. Each Generate method needs the current structure to be of its matching type, since
' DirectCast throws InvalidCastException otherwise.
Imports ZalsaDex
Imports ZalsaDex.General
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.PublicConst
Imports ZalsaDex.ValretroFunctions
<Serializable>
Public Class ClsFBC17_Garage
    Sub New()
    End Sub
    Protected Property SectionText As String = "Sec 1609.7"
    Protected Property TableText As String = "Table 1609.7(1)"
    Protected Property TableText2 As String = "Table 1609.7(2)"
    ''' <summary>
    ''' Each list holds 11 pressures that pair index by index with the 11 wind speeds declared in
    ''' GetPNx. The number in each key is a width column: 8, 10 and 14 serve roof angles up to 10
    ''' degrees, and 9 and 16 serve steeper roofs.
    ''' </summary>
    Protected Property TableValues As New Dictionary(Of String, List(Of Double)) From {
        {"Pos8", {8.7, 10.5, 12.5, 14.7, 17.1, 19.6, 22.3, 25.1, 28.2, 31.4, 34.8}.ToList()},
        {"Neg8", {-9.8, -11.9, -14.2, -16.6, -19.3, -22.2, -25.2, -28.5, -31.9, -35.5, -39.4}.ToList()},
        {"Pos9", {9.6, 11.4, 13.7, 16.1, 18.5, 21.3, 24.3, 27.6, 30.6, 34.2, 38.0}.ToList()},
        {"Neg9", {-10.9, -12.9, -15.5, -18.2, -20.9, -24.1, -27.5, -31.2, -34.6, -38.6, -43.0}.ToList()},
        {"Pos10", {8.4, 10.2, 12.1, 14.2, 16.5, 18.9, 21.5, 24.3, 27.3, 30.4, 33.7}.ToList()},
        {"Neg10", {-9.4, -11.4, -13.6, -16.0, -18.5, -21.2, -24.2, -27.3, -30.6, -34.1, -37.8}.ToList()},
        {"Pos14", {8.0, 9.7, 11.5, 13.5, 15.7, 18.0, 20.5, 23.1, 25.9, 28.9, 32.0}.ToList()},
        {"Neg14", {-8.9, -10.8, -12.8, -15.0, -17.4, -20.0, -22.8, -25.7, -28.8, -32.1, -35.6}.ToList()},
        {"Pos16", {9.2, 10.9, 13.1, 15.5, 17.7, 20.4, 23.3, 26.4, 29.3, 32.7, 36.4}.ToList()},
        {"Neg16", {-10.3, -12.2, -14.6, -17.2, -19.7, -22.7, -26.0, -29.4, -32.6, -36.5, -40.6}.ToList()}
    }
    ''' <summary>
    ''' AdjHt pairs index by index with AdjB, AdjC and AdjD, so all four lists must keep the same 10
    ''' entries in the same order.
    ''' </summary>
    Protected AdjHt As List(Of Double) = {15.0, 20.0, 25.0, 30.0, 35.0, 40.0, 45.0, 50.0, 55.0, 60.0}.ToList()
    Protected AdjB As List(Of Double) = {1.0, 1.0, 1.0, 1.0, 1.05, 1.09, 1.12, 1.16, 1.19, 1.22}.ToList()
    Protected AdjC As List(Of Double) = {1.21, 1.29, 1.35, 1.4, 1.45, 1.49, 1.53, 1.56, 1.59, 1.62}.ToList()
    Protected AdjD As List(Of Double) = {1.47, 1.55, 1.61, 1.66, 1.7, 1.74, 1.78, 1.81, 1.84, 1.87}.ToList()

    Public Function Generate_Output_Garage() As ClsOutput_Collection
        Dim Outputs As New ClsOutput_Collection
        Dim S As IWindStandard = MainMenuGlobal.ASCE.Standards.CurrentItem
        Dim A As ClsGarage = DirectCast(S.Structures.CurrentItem, ClsGarage)
        Outputs.AddHdr(0, "Pressure on Door", String.Concat("Nominal (ASD) Garage Door & Rolling Door Wind Loads per ", SectionText), "", "NEUTRAL", Windows.HorizontalAlignment.Left, Nothing, 12, HTMLFontStyle.Bold)
        ' GetPNx is called once with True for the positive value and once with False for the
        ' negative, so the table work runs twice per report.
        Dim PNp As New Parameter(Html.Subscript("P", "np"), String.Concat("Nominal (ASD) Positive Pressure acting on Door [", TableText, "]"), GetPNx(True, S.V, A.RoofAngDeg.Degrees, A.Width.Feet), Unit.WindPress.Psf_KPa)
        Dim PNn As New Parameter(Html.Subscript("P", "nn"), String.Concat("Nominal (ASD) Negative Pressure acting on Door [", TableText, "]"), GetPNx(False, S.V, A.RoofAngDeg.Degrees, A.Width.Feet), Unit.WindPress.Psf_KPa)
        Dim Lambda As New Parameter("λ", String.Concat("Adjustment factor based on Building Ht and Exp [", TableText2, "]"), AdjFac(S.Exposure, A.BldgHt.Feet), Unit.None.Places2)
        ' The product uses the Parameter multiplication operator, and the description embeds both
        ' operands' text form.
        Dim Ppos As New Parameter(Html.Subscript("P", "pos"), String.Format("Positive ASD Pressure acting on Door: {0}•{1}", PNp, Lambda), PNp * Lambda, Unit.WindPress.Psf_KPa)
        Dim Pneg As New Parameter(Html.Subscript("P", "neg"), String.Format("Negative ASD Pressure acting on Door: {0}•{1}", PNn, Lambda), PNn * Lambda, Unit.WindPress.Psf_KPa)
        Outputs.Add(Blank(), PNp, PNn, Blank(), Lambda, Blank(), Ppos, Pneg)
        ' These keys are how other code reads the results back from the standard, so renaming them
        ' breaks those readers.
        With S.CheckOut
            .Add("Pnp", PNp)
            .Add("Pnn", PNn)
            .Add("Lambda", Lambda)
            .Add("Ppos", Ppos)
            .Add("Pneg", Pneg)
        End With
        Return Outputs
    End Function

    Private Function GetPNx(PosVal As Boolean, Vult As Double, RoofAngDeg As Double, Width As Double) As Double
        ' These speeds are the lookup axis for every TableValues list and must stay aligned with
        ' their 11 entries.
        Dim V As List(Of Double) = {100.0, 110.0, 120.0, 130.0, 140.0, 150.0, 160.0, 170.0, 180.0, 190.0, 200.0}.ToList()
        ' Both signs are computed on every call and only one is returned.
        Dim Pnp, Pnn, Pnpx1, Pnnx1, Pnpx2, Pnnx2 As Double
        ' Below or at the smallest width column, or above the largest, a single column is used
        ' with no width blending. For example, a 12 ft door on a 5 degree roof falls in the 10 to
        ' 14 branch and combines the Pos10/Pos14 and Neg10/Neg14 results.
        If RoofAngDeg <= 10 Then
            If Width <= 8 Then
                Pnp = List_Lookup(V, TableValues("Pos8"), Vult)
                Pnn = List_Lookup(V, TableValues("Neg8"), Vult)
            ElseIf Width > 8 And Width <= 10 Then
                Pnpx1 = List_Lookup(V, TableValues("Pos8"), Vult)
                Pnnx1 = List_Lookup(V, TableValues("Neg8"), Vult)
                Pnpx2 = List_Lookup(V, TableValues("Pos10"), Vult)
                Pnnx2 = List_Lookup(V, TableValues("Neg10"), Vult)
                ' Width is passed between the two bracketing column widths, with the pressure
                ' found at each column for the same speed.
                Pnp = Interpolate_LinLin(8, Width, 10, Pnpx1, Pnpx2)
                Pnn = Interpolate_LinLin(8, Width, 10, Pnnx1, Pnnx2)
            ElseIf Width > 10 And Width <= 14 Then
                Pnpx1 = List_Lookup(V, TableValues("Pos10"), Vult)
                Pnnx1 = List_Lookup(V, TableValues("Neg10"), Vult)
                Pnpx2 = List_Lookup(V, TableValues("Pos14"), Vult)
                Pnnx2 = List_Lookup(V, TableValues("Neg14"), Vult)
                Pnp = Interpolate_LinLin(10, Width, 14, Pnpx1, Pnpx2)
                Pnn = Interpolate_LinLin(10, Width, 14, Pnnx1, Pnnx2)
            Else
                Pnp = List_Lookup(V, TableValues("Pos14"), Vult)
                Pnn = List_Lookup(V, TableValues("Neg14"), Vult)
            End If
        Else
            If Width <= 9 Then
                Pnp = List_Lookup(V, TableValues("Pos9"), Vult)
                Pnn = List_Lookup(V, TableValues("Neg9"), Vult)
            ElseIf Width > 9 And Width <= 16 Then
                Pnpx1 = List_Lookup(V, TableValues("Pos9"), Vult)
                Pnnx1 = List_Lookup(V, TableValues("Neg9"), Vult)
                Pnpx2 = List_Lookup(V, TableValues("Pos16"), Vult)
                Pnnx2 = List_Lookup(V, TableValues("Neg16"), Vult)
                Pnp = Interpolate_LinLin(9, Width, 16, Pnpx1, Pnpx2)
                Pnn = Interpolate_LinLin(9, Width, 16, Pnnx1, Pnnx2)
            Else
                Pnp = List_Lookup(V, TableValues("Pos16"), Vult)
                Pnn = List_Lookup(V, TableValues("Neg16"), Vult)
            End If
        End If
        If PosVal = False Then
            Return Pnn
        Else
            Return Pnp
        End If
    End Function
    ''' <summary>
    ''' Exposure "A" is grouped with "B", and any exposure string not matched here gives a factor of
    ''' 1, leaving door pressures unscaled.
    ''' </summary>
    Private Function AdjFac(Exposure As String, BldgHt As Double) As Double
        Select Case Exposure
            Case "B", "A"
                AdjFac = List_Lookup(AdjHt, AdjB, BldgHt)
            Case "C"
                AdjFac = List_Lookup(AdjHt, AdjC, BldgHt)
            Case "D"
                AdjFac = List_Lookup(AdjHt, AdjD, BldgHt)
            Case Else
                AdjFac = 1
        End Select
    End Function
End Class
<Serializable>
Public Class ClsFBC17_RigidTile
    Sub New()
    End Sub
    Public Function Generate_Output_RigidTile() As ClsOutput_Collection
        Dim Outputs As New ClsOutput_Collection
        Dim S As IWindStandard = MainMenuGlobal.ASCE.Standards.CurrentItem
        Dim A As ClsRigidTile = DirectCast(S.Structures.CurrentItem, ClsRigidTile)
        Outputs.AddHdr(0, "Uplift Moment for Rigid Tile", "Aerodynamic Uplift Moment acting to Raise the tail of the Tile per Sec 1609.5.3", "", "NEUTRAL", Windows.HorizontalAlignment.Left, Nothing, 12, HTMLFontStyle.Bold)
        ' LF is fixed at 1 and only appears in the output list, with no part in the moment
        ' calculation.
        Dim LF As New Parameter("LF", "Load Factor is 1, V is based upon Ultimate or ASD", 1, Unit.None.Places2)
        Dim qh As Parameter = S.Qh(False)
        Dim H As Double = A.H.Feet.Value
        ' Ma = qh·Cl·B·L·La·(1−GCp) with lengths taken in feet; for example qh 30, Cl 0.4, B 1, L
        ' 1.5, La 1 and GCp −2 give 30·0.4·1·1.5·1·3 = 54.
        Dim Ma As New Parameter(Html.Subscript("M", "a"),
                                String.Format("Tile Uplift Moment: {0}•{1}•{2}•{3}•{4}•(1-{5}) {6}",
                                               qh, A.Cl, A.B, A.L, A.La, A.GCp, Ref.FBC.RigidTileEquation),
                                  qh.Value * A.Cl.Places3 * A.B.Feet * A.L.Feet * A.La.Feet * (1.0 - A.GCp.Places3), Unit.Moment.Lbft_Nm)
        ' Kz and Kzt are evaluated at the tile height H in feet read from the structure, and are
        ' listed ahead of qh and Ma in the report.
        Outputs.Add(S.Kz(False, False, H), S.Kzt(H), S.Kd(True), LF, qh, Ma)
        With S.CheckOut
            ' qh is stored as its raw numeric value, while Ma is stored as a Parameter object.
            .Add("qh", qh.Value)
            .Add("Ma", Ma)
        End With
        Return Outputs
    End Function
End Class
