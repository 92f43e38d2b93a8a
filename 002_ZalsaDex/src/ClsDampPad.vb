' Holds the thicknesses of the damping pad, damping washer and leveling plate, their UI entries,
' help text and file I/O. Setting the pad or washer thickness runs Validate, which flags a pad for
' temperatures above 200 °F when the pad is the chosen vortex device. Estimate_Damping takes each
' dynamic mode through every FEA configuration. It fixes a trial damping, runs the vortex analysis
' and the baseplate calculation, and adds the pad and washer stiffness in series with the beam.
' From the stiffness drop it gets a new damping estimate, and repeats until the guess settles. The
' lowest result over all configurations, rounded down, is stored as the mode's damping.
Imports System.Net.Mime.MediaTypeNames
Imports System.Printing
Imports System.Windows
''' <summary>
''' Damping pad is only a 4 bolt version at this state
''' </summary>
''' <remarks></remarks>
''' 
<Serializable()>
Partial Public Class ClsDampPad
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput

#Region "Properties: Entries and Conversions"
    ''' <summary>
    ''' Thickness of the Pad material commonly 1", 1 13/16"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Pad_Thk As Double
        Get
            Return _Pad_Thk
        End Get
        Set(value As Double)
            _Pad_Thk = value
            ' Setting the pad thickness re-runs validation, so the temperature error is refreshed.
            Validate()
        End Set
    End Property
    Public Property Pad_ThkUI As UIEntry
    Private _Pad_Thk As Double

    ''' <summary>
    ''' Thickness of the Washer Material Commonly 1" , 1 13/16"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Wash_Thk As Double
        Get
            Return _Wash_Thk
        End Get
        Set(value As Double)
            _Wash_Thk = value
            Validate()
        End Set
    End Property
    Public Property Wash_ThkUI As UIEntry
    Private _Wash_Thk As Double

    ''' <summary>
    ''' Leveling Plate 3/8" or 1/4"
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Level_Thk As Double
        Get
            Return _Level_Thk
        End Get
        Set(value As Double)
            ' Unlike the pad and washer setters, this one does not call Validate.
            _Level_Thk = value

        End Set
    End Property
    Public Property Level_ThkUI As UIEntry
    Private _Level_Thk As Double

    Private Function Vortex() As ClsVortex_STS16
        ' Every call returns the entry stored under this key, so all calls in Estimate_Damping
        ' share one vortex object and its state.
        Return StackSys.Codes.DictionaryVortex("Code_Vortex_STS16")
    End Function
#End Region

#Region "Property: Help Builder"

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' The order given here is the order the help builder lists the entries in.
            Return {Pad_ThkUI, Wash_ThkUI, Level_ThkUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim HelpText As New ClsOutput_Collection
            HelpText.AddLineMulti("A damping pad is a special damping element that is placed under the baseplate, and then there is a damping washer placed under each steel washer.  These two damping elements work in conjunction to dissipate energy in the stack and increase inherent structural damping.  Valretro Sells damping pads, and the typical thickness used is 1 in [25 mm] for both the damping pad and the damping washer.")
            HelpText.AddBlank()
            HelpText.AddImage("DampingPad")
            HelpText.AddBlank()
            HelpText.AddLineMulti("The important parameter to know when evaluating a damping pad on your stack, is what structural damping value to use in your design.  Unfortunately, this is not a simple issue and involves some evaluation of the stack.  If a stack is slender and has a lot of mass near the top, then the damping can be quite high; however, if your stack is stiff then the damping can be low.  A conservative value to use for estimating is usually 0.003, but this is low and often won't satisfy a stacks vortex shedding problem.  ")
            HelpText.AddBlank()
            HelpText.AddLineMulti("Valretro offers a free service where you email us your input file, and we can estimate the damping that a damping pad will contribute on your particular stack.  We add those values to your ValretroStack file, and return it to you with a quote for the damping pad.  Please note that our damping estimate is based upon our specific damping pad that we offer, and there is no certainty that you will get the same damping values with another material.  We can generally return these requests in under 24 hrs, and often less (During business days).")
            HelpText.AddBlank()
            HelpText.AddLine("There are some important things to consider when considering use of a damping pad:")
            HelpText.AddLine("  * It can only withstand temperatures up to 200 Deg F [93 C]")
            HelpText.AddLine("  * It does add a little bit of flexibility to your base, which increase along wind deflection.")
            HelpText.AddLine("    usually this increase is not a significant concern.")
            HelpText.AddLine("  * The pad does raise the stack by 1 in [25 mm], and so that needs to be considered")
            HelpText.AddLine("  * A leveling steel plate needs to be under the baseplate to provide good support")
            HelpText.AddLine("  * We recommend washers be used on the stack")
            HelpText.AddVideo("KPYii1C55vM")    'Prelim Video Done, it meets the needs at this time
            ' The assembled text, image and video block goes to the standard help builder together
            ' with the three entries.
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Damping Pad", "Damping Pad", "", "", Extensions.With(HelpText), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

#Region "Events"
    Public Overrides Sub Validate()
        ' The flag guards against re-entry while checks run, and is cleared again at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        Header = "Damping Pad"
        ' Null-conditional access makes the comparison false when StackSys or DampCriteria is
        ' Nothing. Likewise a missing material skips the temperature check instead of throwing.
        If StackSys?.DampCriteria?.Vortex_Device = "Damping Pad" Then
            Dim Matl As ClsRisMatl = Riser.RisMatls.FindMatl(0.1)
            If Matl?.Th.Fahrenheit > 200 Then
                AddError("Pad_Thk", "A damping pad can not withstand temperatures above 200 °F [93 °C]. Currently the temperature is shown to exceed this value, and so a damping pad is not acceptable for this temperature.", Header)
            End If
        End If

        ' The error is attached to Pad_Thk, so raising it makes the bound field show or clear the
        ' message.
        RaisePropertyChanged("Pad_Thk")
        DisableValidation = False
    End Sub
#End Region

#Region "Constructor"
    Public Sub New()
        Pad_ThkUI = New UIEntry(Me, "Pad_Thk", UITypes.DoubleU, Unit.Length.In_mm, "", "The thickness of the damping pad material that is installed under the baseplate.  For Valretro supplied damping pads this is usually 1 in [25.4 mm]", "Pad_ThkUI") With {.Description = "Damping Pad Thickness"}
        Wash_ThkUI = New UIEntry(Me, "Wash_Thk", UITypes.DoubleU, Unit.Length.In_mm, "", "The thickness of the Damping Washer material that is installed between the baseplate (or top plate of anchor bolt chair when it is a double anchor bolt chair) and the steel plate washer.  For a Valretro supplied damping pad the damping washers are typically 1 in [25.4 mm] thick.", "Wash_ThkUI") With {.Description = "Damping Washer Thickness"}
        Level_ThkUI = New UIEntry(Me, "Level_Thk", UITypes.DoubleU, Unit.Length.In_mm, "", "A steel leveling plate is provided underneath the damping pad, and it's purpose is to provide a level firm surface for the damping washer to bear upon.  These are typically 1/4 in [6 mm] thick for smaller stacks,  and 3/8 in [9 mm] thick for larger stacks.", "Level_ThkUI") With {.Description = "Leveling Plate Thickness"}

        Defaults()
        ValidationClass.SetAll(Me, False)
    End Sub
    Private Sub Defaults()
        ' Each of these setters calls Validate, including the first time they run from the
        ' constructor.
        Pad_Thk = 1
        Wash_Thk = 1
        Level_Thk = 0.375
        DisableValidation = False
        Layer = "Dampers & Strakes"
    End Sub
#End Region

#Region "FileIO"

    Public Overrides Sub FileIO(prefix As String)
        ' Values are only read or written when no lift extraction is running, or when the
        ' extraction starts at the bottom.
        If Not LiftExtraction.Extract OrElse LiftExtraction.Bottom.IsZero Then
            LineIO(prefix & "_DampPad_Pad_Thk", Pad_Thk)
            LineIO(prefix & "_DampPad_Wash_Thk", Wash_Thk)
            LineIO(prefix & "_DampPad_Level_Thk", Level_Thk)
        End If
        'Try to pull back to the defaults if all inputs are zero
        If IsMatch(Pad_Thk, 0, 0.01) And IsMatch(Wash_Thk, 0, 0.01) And IsMatch(Level_Thk, 0, 0.01) Then
            ' All three values must be within 0.01 of zero to reset. For example, 0, 0, 0.005
            ' becomes 1, 1, 0.375, but 0, 0, 0.25 is kept.
            Pad_Thk = 1
            Wash_Thk = 1
            Level_Thk = 0.375
        End If
    End Sub
#End Region

#Region "Clear"
    Public Sub Clear()
        Defaults()
    End Sub
#End Region

#Region "Purpose: Calculate the frequency after applying the damping pad"

    ''' <summary>
    ''' Estimated the impact of a damping pad on the stack by modifying the stiffness of the stack and then solving for a new frequency
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Estimate_Damping(FEA_Collection As ClsRisFEA_Collection, Optional Damp_Pad_Est As Boolean = False) As ClsOutput_Collection
        ' Per-configuration blocks, error lines and the final summary table all go into this one
        ' report.
        Dim output As New ClsOutput_Collection

        ' For the first 10 iterations, the last estimate becomes the next guess. Iteration stops
        ' once guess and estimate differ by at most 0.005.
        Const Smooth = 10
        Const Tol = 0.005

        Dim M_Damp As New List(Of Double)
        Dim M_modes As New List(Of Integer)
        With StackSys.DampCriteria
            ' Modes are 0-based here but reported as N + 1. A mode that throws anywhere, including
            ' Te_list.Min on an empty FEA_Collection, only adds a message line.
            For N As Integer = 0 To .NumOfModes - 1
                Dim Orig_Override As Boolean
                Dim Orig_Damping As Double
                Dim OrigRead As Boolean = False
                Try
                    ' Read inside the Try, so a mode with no damping entry is skipped like any
                    ' other failing mode.
                    Orig_Override = .DampFreqCol(N).OverrideDamping.Value
                    Orig_Damping = .DampFreqCol(N).Damping
                    OrigRead = True
                    Dim Te_list As New List(Of Double)
                    For Each FEA In FEA_Collection
                        Dim mode = FEA.DynModes(N)
                        Vortex.DynMode = mode
                        Vortex.FEA = FEA

                        Dim BasePlate = Riser.Baseplate
                        ' When the wind code is not ASCE 7-05, an ASCE 7-05 wind object is filled
                        ' in and passed to the vortex analysis. Exposure is C, and the category is
                        ' II unless the ASCE 7-10 category is copied over. If the code already is
                        ' ASCE 7-05, Vortex.Wind is not reassigned here.
                        If Codes.Code_Wind <> "Code_Wind_ASCE705" Then
                            With Codes.Wind_ASCE705
                                .Exposure = "C"
                                .Category = "II"
                                If Codes.Code_Wind = "Code_Wind_ASCE710" Then
                                    Codes.Wind_ASCE705.Category = Codes.Wind_ASCE710.Category
                                End If
                                ' With Damp_Pad_Est set, the speed conversion gets no output
                                ' collection, so its working is left out of this report.
                                If Damp_Pad_Est Then
                                    .V = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_ASCE705.Basis, "ENGLISH", UnitsGlobal)
                                Else
                                    .V = Codes.WindConversion.Vortex_Convert_Wind_Speed(Codes.WindConversion, Codes.Wind_ASCE705.Basis, "ENGLISH", UnitsGlobal, output)
                                End If
                                Vortex.Wind = Codes.Wind_ASCE705
                            End With
                        End If

                        Dim Damp_guess As Single
                        ' Damp_mode starts at 0 for each configuration, so the first trial damping
                        ' is zero and the first frequency is the mode's own.
                        Dim Damp_mode As Single = 0
                        Dim freq_new As Single = mode.Frequency
                        Dim freq As Single
                        'Code used to iterate on solution
                        Dim dls As Double
                        Dim U1th As Double
                        Dim mtn As Double
                        Dim me1 As Double
                        Dim U1tn As Double
                        Dim dpst1 As Double
                        Dim dm As Units.Length
                        Dim St As Units.Length
                        Dim Eo As Units.Dimensionless
                        Dim Sb As Units.Dimensionless
                        Dim ks As Units.Dimensionless
                        Dim De As Double
                        Dim Ksc As Double
                        Dim Effective_No_of_Bolts_In_Compression As Double
                        Dim Parallel_Plate_Area As Double
                        Dim Csp As Double
                        Dim Kpb_tens As Double 'Stiffness of the damping washers
                        Dim Kpb_comp As Double 'Stiffness of the damping pad
                        Dim Kpb_Parral As Double 'Stiffness of the beam
                        Dim Kpb As Double 'Stiffness of the damping pad and washer in series
                        Dim Stif_beam_with_pad As Double
                        Dim stiff_ratio As Double
                        Dim freq_ratio As Double
                        Dim Damp_STS As Double

                        Dim E_ratio_compression As Single
                        Dim E_ratio_tension As Single
                        Dim E_ratio_Effective_combination As Single
                        Dim i As Integer = 0

                        Do
                            If i < Smooth Then
                                ' After the 10 smoothing steps, the guess is the smaller of the
                                ' last guess and the new estimate plus 0.001. This damps
                                ' oscillation between iterations.
                                Damp_guess = Damp_mode
                            Else
                                Damp_guess = Math.Min(Damp_guess, Damp_mode) + 0.001
                            End If
                            freq = freq_new

                            ' The trial damping is forced onto the mode, so the vortex analysis
                            ' uses it. On success the override stays on and the damping is
                            ' overwritten below. Only the Catch path restores the original values.
                            .DampFreqCol(N).OverrideDamping.Value = True '.Damping is Damping Coeff
                            .DampFreqCol(N).Damping = Damp_guess  'first guess!
                            ' ElementAtOrDefault gives Nothing when there are no riser names.
                            Vortex.RiserName = StackSys.RiserNames.ElementAtOrDefault(0)
                            Vortex.IsDampPadEstimate = True 'dont run what if
                            Vortex.VortexAnalysis()
                            Vortex.IsDampPadEstimate = False
                            ' A NaN deflection is replaced by 1 in, so the force below stays
                            ' finite.
                            dls = mode.Deflection.Inches.Value
                            If Double.IsNaN(dls) Then dls = 1
                            ' The constant is 4π², so U1th scales with freq² times deflection.
                            ' freq is the frequency from the previous iteration.
                            U1th = 19.739208802178716 * freq ^ 2 * dls / 386.0885827
                            mtn = mode.ReducedMass
                            Dim effective_force = mtn * U1th * StackHt() * 12 '[#lbf]
                            Dim Wt = FEA.Wt

                            Dim RisElem As ClsRisElem = BasePlate.GetRisElemAtSupport(FEA)
                            Dim wc = New ClsWorstCase_Collection
                            Dim SummaryID As String = ""

                            ' The baseplate is solved on its own under this effective force and
                            ' the configuration weight. The solver results read next come from
                            ' this run.
                            BasePlate.Calculation_StandAlone(RisElem, True, effective_force, Wt, 0, 0, "", FEA.Config, wc, SummaryID, 1, False)
                            De = RisElem.OD * 12    ' inch
                            Ksc = 13500 'allowable bearing stress (psi) on the grout or concrete below the baseplate


                            dm = BasePlate.SolverBY.T1
                            St = BasePlate.SolverBY.T2
                            Eo = BasePlate.SolverBY.N
                            Sb = BasePlate.SolverBY.Cc
                            ks = BasePlate.SolverBY.k

                            ' me1 is the annulus area π/4·(OD² − ID²) in square inches. dpst1 is
                            ' reported as Peffcomp and not used further.
                            me1 = 0.7853981633974483 * (BasePlate.OD.Inches.Value ^ 2 - BasePlate.ID.Inches.Value ^ 2)
                            U1tn = (St + Eo * dm) * (BasePlate.Dbc.Inches.Value / 2) * Sb
                            dpst1 = U1tn / me1

                            ' With 0.9, the factor used for the pad term is 1/0.9 ≈ 1.111 and the
                            ' one for the washer term is 1/(1 − 0.9) = 10. No pad raises the
                            ' washer factor to 12; else no washer raises the pad factor to about
                            ' 2.444.
                            E_ratio_compression = 0.9
                            E_ratio_tension = 1 / E_ratio_compression
                            E_ratio_Effective_combination = 1 / (1 - E_ratio_compression)
                            If IsZero(Pad_Thk) Then
                                E_ratio_Effective_combination = E_ratio_Effective_combination * 1.2
                            ElseIf IsZero(Wash_Thk) Then
                                E_ratio_tension = E_ratio_tension * 2.2
                            End If

                            If IsZero(Pad_Thk) Then
                                ' With no pad, a fixed 100000 stands in for the pad stiffness, so
                                ' the series sum below still has a finite term.
                                Kpb_comp = 100000
                            Else
                                Parallel_Plate_Area = Ksc * U1tn / Pad_Thk
                                Kpb_comp = E_ratio_tension * (Parallel_Plate_Area * (De / 12) ^ 2) / StackHt() ^ 2
                            End If

                            ' Int truncates, so ks = 0.3 with 8 bolts gives 5.6, which becomes 5.
                            Effective_No_of_Bolts_In_Compression = Int((1 - ks) * BasePlate.Nbolt.All.Value)    ' reduced & rounded down
                            Csp = BasePlate.Pl * BasePlate.Pw * Effective_No_of_Bolts_In_Compression
                            Parallel_Plate_Area = Ksc * Csp / Wash_Thk
                            ' Zero washer thickness with Csp = 0 gives NaN, which is set to 0
                            ' here. With a positive Csp it gives infinity; then 1/Kpb_tens is 0
                            ' and Kpb equals Kpb_comp.
                            If Double.IsNaN(Parallel_Plate_Area) Then Parallel_Plate_Area = 0
                            Kpb_tens = E_ratio_Effective_combination * (Parallel_Plate_Area * (De / 12) ^ 2) / StackHt() ^ 2

                            ' Springs in series: 1/(1/a + 1/b). A zero term is dropped instead of
                            ' dividing by zero. For example, 2000 and 2000 give 1000.
                            If IsZero(Kpb_tens) Then
                                Kpb = Kpb_comp
                            ElseIf IsZero(Kpb_comp) Then
                                Kpb = Kpb_tens
                            Else
                                Kpb = 1 / (1 / Kpb_comp + 1 / Kpb_tens)
                            End If
                            ' The beam stiffness comes from the unmodified frequency and reduced
                            ' mass. The freq_new formula is its inverse (0.159… is 1/2π), so a
                            ' very stiff pad leaves freq_new near mode.Frequency.
                            Kpb_Parral = (6.283185307179586 * mode.Frequency) ^ 2 * mtn / 386.40000000000003
                            Stif_beam_with_pad = 1 / (1 / Kpb_Parral + 1 / Kpb)
                            freq_new = 0.15915494309189535 * (Stif_beam_with_pad * 386.40000000000003 / mtn) ^ 0.5
                            freq_ratio = freq_new / mode.Frequency
                            stiff_ratio = Stif_beam_with_pad / Kpb_Parral
                            ' The series stiffness is never above Kpb_Parral, so stiff_ratio is at
                            ' most 1. A ratio of 1 gives 0.0002, 0.9 gives 0.0067 and 0.5 gives
                            ' 0.0328.
                            Damp_mode = -0.0652 * stiff_ratio + 0.0654
                            i += 1
                        Loop Until Math.Abs(Damp_mode - Damp_guess) <= Tol

                        ' Inherent stack damping is added by support and lining. Combinations not
                        ' listed assign nothing, and Damp_STS, declared in the loop without an
                        ' initializer, keeps its previous value, which starts at 0.
                        Select Case Vortex.DampCriteria.STS_Support
                            Case "RIGID"
                                Select Case Vortex.DampCriteria.STS_Lining
                                    Case "LINED"
                                        Damp_STS = 0.003
                                    Case "UnLined"
                                        Damp_STS = 0.002
                                    Case "GUYED"
                                        Damp_STS = 0.006
                                End Select
                            Case "VERY RIGID"
                                Select Case Vortex.DampCriteria.STS_Lining
                                    Case "LINED"
                                        Damp_STS = 0.002
                                    Case "UnLined"
                                        Damp_STS = 0.001
                                    Case "GUYED"
                                        Damp_STS = 0.005
                                End Select
                            Case "ELASTIC"
                                Select Case Vortex.DampCriteria.STS_Lining
                                    Case "LINED"
                                    Case "GUYED"
                                        Damp_STS = 0.006
                                    Case "UnLined"
                                End Select
                        End Select

                        Dim Damp_pad_tn As Double
                        ' For example, Damp_mode 0.0067 on a rigid lined stack gives 0.0067 +
                        ' 0.003 = 0.0097.
                        Damp_pad_tn = Damp_mode + Damp_STS
                        output.AddBlank()
                        Dim freq_s As String = PublicUnits.Unit.Dynamic.Hz.SendStrToForm(mode.Frequency, True)
                        Dim Header = "Damping Pad Estimate " & freq_s & " " & FEA.Config.Desc
                        output.AddHdr(0, Header, "Estimate the Damping of the Valretro Damping Pad for " & freq_s & " " & FEA.Config.Desc, "Proprietary Method Developed by Valretro", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, HTMLFontStyle.Bold)
                        output.AddBlank()
                        output.Add("Nat Freq", "Natural Frequency", mode.Frequency, PublicUnits.Unit.Dynamic.Hz)
                        output.Add("Peffcomp", "Effective compressive stiffness ", dpst1, PublicUnits.Unit.None.Places2)
                        output.Add("Pefftens", "Effective tension stiffness ", Effective_No_of_Bolts_In_Compression, PublicUnits.Unit.None.Places2)
                        output.Add("Kbeam", "Kbeam ", Kpb_Parral, PublicUnits.Unit.UniformForce.Lb_in)
                        output.Add("Keffpadcomp", "Keffpadcomp", Kpb_comp, PublicUnits.Unit.UniformForce.Lb_in)
                        output.Add("Keffpadtens", "Keffpadtens", Kpb_tens, PublicUnits.Unit.UniformForce.Lb_in)
                        output.Add("Keffpad", "Keffpad", Kpb, PublicUnits.Unit.UniformForce.Lb_in)
                        output.Add("Kbeam_w_pad", "Kbeam_w_pad", Stif_beam_with_pad, PublicUnits.Unit.UniformForce.Lb_in)
                        output.Add("Kratio", "Kratio ", stiff_ratio, PublicUnits.Unit.None.Places3)
                        output.Add("NFratio", "NFratio ", freq_ratio, PublicUnits.Unit.None.Places3)
                        output.Add("Bdamppad", "Bdamppad ", Damp_pad_tn, PublicUnits.Unit.None.Places4)
                        output.AddBlank()

                        ' One total per configuration is collected; the smallest becomes the
                        ' mode's damping.
                        Te_list.Add(Damp_pad_tn)
                    Next

                    Dim Damp As Double = Te_list.Min
                    ' Truncating to four places rounds down, so 0.00979 is stored as 0.0097.
                    ' M_Damp keeps the unrounded minimum for the summary table.
                    .DampFreqCol(N).Damping = Int(Damp * 10000) / 10000   'round down
                    M_modes.Add(N + 1)
                    M_Damp.Add(Damp)
                Catch ex As Exception
                    'This mode had a problem
                    If OrigRead Then
                        ' The originals are restored only if they were read before the failure.
                        ' Otherwise the entry is left as it is.
                        .DampFreqCol(N).OverrideDamping.Value = Orig_Override
                        .DampFreqCol(N).Damping = Orig_Damping
                    End If
                    output.AddLine("Damping pad estimate could not be completed for mode " & (N + 1).ToString() & ": " & ex.Message)
                End Try
            Next
            ' This is set after the loop when at least one mode succeeded.
            If M_modes.Count > 0 Then .Criteria_Struc = "MANUAL"
        End With
        ' The summary has one row per successful mode, with its 1-based number and its minimum
        ' damping.
        With New Reports.Add.ClsTableData(Me, 0, "Estimated Damp Pad Summary", "Damping Pad Estimated Damping Summary", "Min value used for each mode")
            .Cols.AddInteger(M_modes, "Mode")
            .Cols.AddDouble("Bs", "", Unit.None.Places4, M_Damp)
            output.Add(.Output())
        End With
        Return output

    End Function

#End Region

    Public Overrides ReadOnly Property ButtonText As String
        Get
            ' A zero or negative pad thickness shows "None" on the button.
            Return If(Pad_Thk > 0, String.Format("Pad Thickness = {0}", Unit.Length.In_mm.SendStrtoForm(Pad_Thk)), "None")
        End Get
    End Property

    Public Overrides Function Edit() As Boolean
        Return WPFUserInput.Edit(Me, "Damping Pad", "Parameters", "Description", "Value", "Units", False, True, True, True, 10, True, Nothing)
    End Function


End Class
