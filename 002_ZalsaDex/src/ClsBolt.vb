' Computes design tension and shear resistances, thread-based areas, tightening torque, minimum
' edge distance and AISC hole sizes for one bolt or anchor rod, and builds a formatted calculation
' trail alongside each result. The public Tensile_Strength and Shear_Strength pick one private
' routine per design-basis string. Each routine gets its area from BoltAreaFromBasis, which maps
' the basis to an area type and lets Bolt_Area compute it from the corroded, minor, pitch or mean
' diameter. Those diameters depend on Pitch and BoltUnits, which GetProperties fills from the
' shared Bolts table, so it must run before thread-based areas reflect a real pitch. Every
' returned Units value carries its working lines in OutputPre, and limit-states results are
' divided by 1.5 when ASD is requested.
Imports System.Math
''' <summary>
''' Each instance describes one bolt, and every Units value it creates is given Me as its owner. The
''' calculation methods rebuild their intermediate values on every call, so repeated calls do not
''' accumulate state, apart from k2 and GM2.
''' </summary>
<Serializable>Public Class ClsBolt

    ''' <summary>
    ''' Shared across all instances, so the Bolts resource is parsed once per process and every
    ''' GetProperties call filters the same in-memory table.
    ''' </summary>
    Private Shared ReadOnly XMLData As XMLReadMultipleFiles
    Private Shared ReadOnly LookupColumnName As String
    Private Shared ReadOnly TableName As String

    ''' <summary>
    ''' Runs once before first use of the type, so XMLData and TableName are ready before any
    ''' constructor calls GetProperties.
    ''' </summary>
    Shared Sub New()
        LookupColumnName = "Identifier"
        TableName = "Bolts"
        XMLData = New XMLReadMultipleFiles()
        XMLData.AddDatatables(My.Resources.Bolts, TableName, , 0)

    End Sub

    ''' <summary>
    ''' Leaves BoltMatl and PitchType as Nothing, Pitch at 0 and BoltUnits unset, and does not call
    ''' GetProperties. Any method that reads BoltMatl, such as Is_ACI318_Ductile or
    ''' Shear_Strength_BS, needs the full constructor, because BoltMatl is read-only and only that
    ''' constructor sets it.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores the inputs and then looks up the thread pitch. Dbolt, Fu and Fy are taken as inches
    ''' and psi; every strength formula below works in psi, square inches and pounds.
    ''' </summary>
    Public Sub New(ByVal _BoltMatl As String, ByVal _Dbolt As Double, ByVal _Fu As Double, ByVal _Fy As Double,
                   Optional ByVal _CorrosionAllowance As Double = 0.0, Optional ByVal _PitchType As String = "COARSE",
                   Optional ByVal _AnchorType As String = "Cast-in Hooked Anchor", Optional ByVal _GroutPad As Boolean = True)

        Me._BoltMatl = _BoltMatl
        Me.Dbolt.Inches.Value = _Dbolt
        Me.Fu.PSI.Value = _Fu
        Me.Fy.PSI.Value = _Fy
        Me.CorrosionAllowance.Inches.Value = _CorrosionAllowance
        Me._PitchType = _PitchType
        Anchor_Type = _AnchorType
        GroutPad = _GroutPad
        ' Must come last, because GetProperties filters on PitchType and matches rows against
        ' Dbolt, and both have to be set by then.
        GetProperties()
    End Sub

    Public ReadOnly Property BoltMatl As String

    ''' <summary>
    ''' Exposed only through the read-only Fu property, so callers change the stress value through
    ''' Fu.PSI and cannot replace the object.
    ''' </summary>
    Dim _Fu As New Units.Stress(Me, Html.Subscript("F", "u"), "Bolt Ultimate Tensile Stress")
    Public ReadOnly Property Fu() As Units.Stress
        Get
            Return _Fu
        End Get
    End Property
    Dim _Fy As New Units.Stress(Me, Html.Subscript("F", "y"), "Bolt Yield Stress")
    Public ReadOnly Property Fy() As Units.Stress
        Get
            Return _Fy
        End Get
    End Property

    ''' <summary>
    ''' Settable after construction, but changing it does not rerun GetProperties, so Pitch and
    ''' BoltUnits stay those of the diameter the row was matched to.
    ''' </summary>
    Public Property Dbolt As New Units.Length(Me, Html.Subscript("D", "bolt"), "Diameter of Bolt")

    Dim _CorrosionAllowance As New Units.Length(Me, Html.Subscript("CA", "bolt"), "Bolt Corrosion Allowance")

    Public ReadOnly Property CorrosionAllowance() As Units.Length
        Get
            Return _CorrosionAllowance
        End Get
    End Property


    ''' <summary>
    ''' Shared instance state: Tensile_Strength_BS writes 0.9 into it on every call, overwriting any
    ''' value a caller set.
    ''' </summary>
    Public Property k2 As New Units.Dimensionless(Me, Html.Subscript("k", "2"), "Bolt Factor for Hex bolt [Sec 11.1]") With {
                                                 .SetDefaultValue = Units.Dimensionless.From.Places2(0.9)}

    ''' <summary>
    ''' Read by both British routines; Tensile_Strength_BS resets it to 1.25, and Shear_Strength_BS
    ''' uses whatever value is current at that moment.
    ''' </summary>
    Public Property GM2 As New Units.Dimensionless(Me, Html.Subscript("γ", "M2"), "Partial factor for bolts [Sec 11.1]") With {
                                                 .SetDefaultValue = Units.Dimensionless.From.Places2(1.25)}

    Public ReadOnly Property PitchType As String
    ''' <summary>
    ''' Filled from the matched table row's Units column; Dbolt_Minor and GetProperties only test it
    ''' for "METRIC", so any other text is treated as inch threads.
    ''' </summary>
    Public Property BoltUnits As String
    Public Property Anchor_Type As String
    Public Property GroutPad As Boolean
    ''' <summary>
    ''' Stays at 0 until GetProperties runs. With zero pitch the minor, pitch and mean diameters all
    ''' equal the corroded diameter, so every area type reduces to the nominal area.
    ''' </summary>
    Public Property Pitch As New Units.Length(Me, Html.Subscript("P", "thd"), "Pitch Thread per Inch") With {
                                              .SetDefaultValue = Units.Length.From.Inches(0.0)}

    ''' <summary>
    ''' Prebuilt subscript label reused in the shear equation descriptions, so the area symbol reads
    ''' the same in every trail.
    ''' </summary>
    Private ReadOnly aboltparam As Object = Html.Subscript("A", "bolt")
    Private ReadOnly strTr As Object = Html.Subscript("T", "r")
#Region "Methods"

#Region "Tensile Strength"

    ''' <summary>
    ''' Dispatches on the exact design-basis text. Any string not listed, including "ACI 318-19",
    ''' falls to the ACI 318-19 routine. VarName is passed through explicitly, so a Nothing here
    ''' reaches the private routine as Nothing instead of that routine's own default name.
    ''' </summary>
    Public Function Tensile_Strength(ByVal BoltDesignBasis As String, ByVal IsSeismicLoad As Boolean, ByVal ASD As Boolean,
                                     ByVal Support_Type As String, ByVal stressFactor As Double, Optional VarName As String = Nothing) As Units.Force
        Dim TensStrength As Units.Force

        Select Case BoltDesignBasis
            Case "Brownell & Young"
                TensStrength = Tensile_Strength_BandY(ASD, VarName)
            Case "British"
                TensStrength = Tensile_Strength_BS(ASD, VarName)
            Case "CSA S16"
                TensStrength = Tensile_Strength_CSA_S16(ASD, Support_Type, VarName)
            Case "AISC 15th edition"
                TensStrength = Tensile_Strength_AISC15(ASD, VarName)
            Case "CSA A23.3:2019"
                TensStrength = Tensile_Strength_CSA_A23_19(ASD, IsSeismicLoad, VarName)
            Case Else
                TensStrength = Tensile_Strength_ACI318_19(ASD, VarName)
        End Select

        ' Scales the finished capacity after the code-specific checks. For example, a 10,000 lb
        ' resistance with stressFactor 1.33 becomes 13,300 lb. Only the final value changes; the
        ' trail lines keep the unscaled numbers.
        TensStrength.Pounds.Value *= stressFactor
        TensStrength.SetDefaultMetric = "Kilonewtons"
        Return TensStrength
    End Function
    ''' <summary>
    ''' Uses the nominal area, because "AISC 15th edition" falls to the Nominal Area case in
    ''' Determine_Bolt_Area_Basis. Fnt is taken as 0.75·Fu, and the result is divided by Omega = 2.0
    ''' for ASD or multiplied by phi = 0.75 for LRFD.
    ''' </summary>
    Private Function Tensile_Strength_AISC15(ByVal ASD As Boolean, Optional VarName As String = "Rt") As Units.Force
        Dim Out As New ClsOutput_Collection

        Dim Abolt As Units.Area = BoltAreaFromBasis("AISC 15th edition")
        ' With Fu = 58,000 psi this gives Fnt = 43,500 psi.
        Dim Fnt As New Units.Stress(Me, Html.Subscript("F", "nt"), "Nominal Tensile Strength:  0.75•" & Fu.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(0.75 * Me.Fu.PSI)}

        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))
        Dim Omega As New Units.Dimensionless(Me, Html.Subscript("Ω", "bolt"))
        Dim Ftension As Double

        Out.AddLine("Bolt Tensile Strength per AISC 15th edition Section J3.6:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Fnt, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})

        If ASD = False Then
            fi.Places2.Value = 0.75
            fi.Description = "LRFD Factor [Sec J3.6]"
            Out.Add(fi)

            ' Worked case: 1 in bolt, no corrosion, A = 0.7854 in², Fnt = 43,500 psi gives
            ' 0.75·43,500·0.7854 ≈ 25,624 lb.
            Ftension = fi.Places2 * Fnt.PSI * Abolt.SquareInches

            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Bolt Tensile Strength: " & fi.ToString & "•" & Fnt.ToString & "•" & Abolt.Parameter & " [Eqn J3-1]") With {.SetDefaultValue = Units.Force.From.Pounds(Ftension)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        Else

            Omega.Places2.Value = 2.0
            Omega.Description = "ASD Factor [Sec J3.6]"
            Out.Add(Omega)

            ' The same bolt under ASD gives 43,500·0.7854/2.0 ≈ 17,082 lb.
            Ftension = Fnt.PSI * Abolt.SquareInches / Omega.Places2

            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Bolt Tensile Strength: " & Fnt.ToString & "•" & Abolt.Parameter & "/" & Omega.ToString & " [Eqn J3-1]") With {.SetDefaultValue = Units.Force.From.Pounds(Ftension)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        End If

    End Function

    ''' <summary>
    ''' Uses the nominal area of the corroded diameter. The resistance factor depends only on
    ''' whether Support_Type is exactly "Concrete Foundation".
    ''' </summary>
    Private Function Tensile_Strength_CSA_S16(ByVal ASD As Boolean, ByVal Support_Type As String, Optional VarName As String = "Tr") As Units.Force
        Dim Out As New ClsOutput_Collection

        Dim Abolt As Units.Area = BoltAreaFromBasis("CSA S16")
        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))
        Dim Tensile_Strength As Double
        Out.AddLine("Bolt Tensile Strength per Canadian Standard S16:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})

        ' Any other support text, including Nothing, takes the 0.8 bolt factor.
        If Support_Type = "Concrete Foundation" Then
            fi.Places2.Value = 0.67
            fi.Description = "Bolt Resistance Factor for Anchor Rods [Cl 13.1]"
        Else
            fi.Places2.Value = 0.8
            fi.Description = "Bolt Resistance Factor for Bolts [Cl 13.1]"
        End If
        Out.Add(fi)

        ' Worked case: anchor rod on concrete, Fu = 58,000 psi, A = 0.7854 in² gives
        ' 0.75·0.67·58,000·0.7854 ≈ 22,890 lb.
        Tensile_Strength = 0.75 * fi.Places2 * Me.Fu.PSI * Abolt.SquareInches

        ' Converts the limit-states value to ASD by dividing by 1.5, so the 22,890 lb example
        ' becomes about 15,260 lb.
        If ASD = True Then
            Out.AddLine("Canadian design is limit states, so to convert to ASD divide by 1.5")
            Tensile_Strength /= 1.5

            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "ASD Tensile Resistance: Tr/1.5") With {.SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        Else
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Factored Tensile Resistance: 0.75•" & fi.ToString & "•" & Fu.ToString & "•" & Abolt.Parameter & " [Cl 13.12.1.1]") With {.SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        End If

    End Function
    ''' <summary>
    ''' Computes k2·Fu·A/GM2 on the tensile-stress area. k2 and GM2 are written into the shared
    ''' properties before use, so earlier caller values are replaced.
    ''' </summary>
    Private Function Tensile_Strength_BS(ByVal ASD As Boolean, Optional VarName As String = "Tr") As Units.Force
        Dim Tensile_Strength As Double
        Dim Out As New ClsOutput_Collection

        Dim Abolt As Units.Area = BoltAreaFromBasis("British")
        Out.AddLine("Bolt Tensile Strength per European Blue Book 'Steel Building Design' Section 11.1:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})

        ' These assignments change the instance properties. Shear_Strength_BS later reads the GM2
        ' value left here.
        k2.Places2.Value = 0.9
        GM2.Places2.Value = 1.25
        Out.Add({k2, GM2})
        ' With k2 = 0.9 and GM2 = 1.25 the expression reduces to 0.72·Fu·A. For Fu = 58,000 psi
        ' and A = 0.6058 in² that is about 25,300 lb, or about 16,870 lb after the ASD division.
        Tensile_Strength = k2.Places2 * Me.Fu.PSI * (Abolt.SquareInches) / GM2.Places2

        If ASD = True Then
            Out.AddLine("This method is based upon limit states, so to convert to ASD divide by 1.5")
            Tensile_Strength /= 1.5
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "ASD Tensile Resistance: Tr/1.5") With {.SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        Else
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Tension Resistance: " & k2.ToString & "•" & Fu.ToString &
                                                    "•" & Abolt.Parameter & "/" & GM2.ToString & "   [Sec 11.1] ") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        End If

    End Function
    ''' <summary>
    ''' Applies a single factor to Fu times the minor area. Unlike the other routines it has no
    ''' separate 1.5 conversion, because the two factors already differ by that ratio.
    ''' </summary>
    Private Function Tensile_Strength_BandY(ByVal ASD As Boolean, Optional VarName As String = "Tr") As Units.Force
        Dim Out As New ClsOutput_Collection
        Dim Tensile_Strength As Double

        Dim Abolt As Units.Area = BoltAreaFromBasis("Brownell & Young")
        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))
        Out.AddLine("Bolt Tensile Strength per 'Process Equipment Design' by Brownell and Young:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})

        ' LRFD uses 0.5 and ASD uses 0.33, the values named in the two descriptions.
        If ASD = False Then
            fi.Places2.Value = 0.5
            fi.Description = "Factor for LRFD:   0.33•1.5"
        Else
            fi.Places2.Value = 0.33
            fi.Description = "Factor for ASD:   0.333"
        End If
        Out.Add(fi)

        ' Worked case: pitch 0.125 in gives a minor diameter of 1 − 1.299038·0.125 ≈ 0.8376 in and
        ' A ≈ 0.5510 in². ASD with Fu = 58,000 psi then gives 0.33·58,000·0.5510 ≈ 10,546 lb.
        Tensile_Strength = fi.Places2 * Fu.PSI * Abolt.SquareInches

        Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Bolt Tensile Strength: " & fi.ToString & "•" & Fu.ToString & "•" & Abolt.Parameter) With {
                                               .SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
        Tensile_Strength1.OutputPre = Out
        Return Tensile_Strength1
    End Function

    ''' <summary>
    ''' Nominal steel strength Nsa = A·futa uses the tensile-stress area and a capped tensile
    ''' stress. Phi then depends on whether BoltMatl is classed ductile.
    ''' </summary>
    Private Function Tensile_Strength_ACI318_19(ByVal ASD As Boolean, Optional VarName As String = "Phi*Nsa") As Units.Force

        Dim Out As New ClsOutput_Collection
        ' Tfut takes the smallest of Fu, 1.9·Fy and 125,000 psi. For Fy = 36,000 and Fu = 58,000,
        ' 1.9·Fy = 68,400, so Fu = 58,000 governs.
        Dim Tfy As New Units.Stress(Me, Html.Subscript("F", "yt"), "1.9 • " & Fy.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(1.9 * Fy.PSI)}
        Dim Tfut As New Units.Stress(Me, Html.Subscript("F", "ut"), "Anchor Tensile Strength: Min(" & Fu.ToString & ", " & Tfy.ToString & ", 125 ksi [861.8 MPa])") With {
                                      .SetDefaultValue = Units.Stress.From.PSI({Tfy.PSI.Value, Fu.PSI.Value, 125000.0}.Min())}

        ' IsTension keeps its default of True, so "ACI 318-19" maps to Tensile Area here.
        Dim Abolt As Units.Area = BoltAreaFromBasis("ACI 318-19")
        Dim Vns As New Units.Force(Me, Html.Subscript("N", "sa"), "Nominal Steel Strength: " & Html.Subscript("A", "bolt") &
                                      "•" & Tfut.ToString & " [Eqn 17.6.1.2]") With {.SetDefaultValue = Units.Force.From.Pounds(Abolt.SquareInches * Tfut.PSI)}

        Out.AddLine("Bolt Tensile Strength per ACI 318-19 Section 17.6.1.2:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fy, Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})

        Out.Add({Tfy, Tfut, Vns})

        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))

        ' 0.75 for ductile and 0.65 for brittle material. Is_ACI318_Ductile runs again on the next
        ' line, with the same result.
        fi.Places2.Value = If(Is_ACI318_Ductile(Me.BoltMatl), 0.75, 0.65)
        fi.Description = If(Is_ACI318_Ductile(Me.BoltMatl), "Strength Reduction Factor for Tension: Ductile [Table 17.5.3a]", "Strength Reduction Factor for Tension: Brittle [Table 17.5.3a]")
        Out.Add(fi)
        Dim ftension As Double

        ' Worked case: A = 0.6058 in² and futa = 58,000 psi give Nsa ≈ 35,136 lb. Ductile phi
        ' gives about 26,352 lb for LRFD, or about 17,568 lb after the ASD division by 1.5.
        If ASD = False Then
            ftension = fi.Places2 * Vns.Pounds
            Dim Tensile_Strength As New Units.Force(Me, VarName, "Nominal Steel Strength: " & fi.ToString & "•" & Vns.ToString & "  [Table 17.5.2]") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(ftension)}
            Tensile_Strength.OutputPre = Out
            Return Tensile_Strength
        Else
            ftension = fi.Places2 * Vns.Pounds / 1.5
            Out.AddLine("Since ACI 318-19 is an LRFD code divide by 1.5 to convert to ASD basis.")
            Dim Tensile_Strength As New Units.Force(Me, VarName, "Nominal Steel Strength: " & fi.ToString & "•" & Vns.ToString & "/1.5  [Table 17.5.2]") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(ftension)}
            Tensile_Strength.OutputPre = Out
            Return Tensile_Strength
        End If

    End Function

    ''' <summary>
    ''' Multiplies area, phi = 0.85, capped tensile stress and R, then reduces for seismic loading
    ''' and for ASD in that order.
    ''' </summary>
    Private Function Tensile_Strength_CSA_A23_19(ByVal ASD As Boolean, ByVal IsSeismicLoad As Boolean, Optional VarName As String = "Nsr") As Units.Force
        Dim Out As New ClsOutput_Collection
        Dim Tfy As New Units.Stress(Me, Html.Subscript("F", "yt"), "1.9 • " & Fy.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(1.9 * Fy.PSI)}
        Dim Tfut As New Units.Stress(Me, Html.Subscript("F", "ut"), "Anchor Tensile Strength: Min(" & Fu.ToString & ", " & Tfy.ToString & ", 125 ksi [861.8 MPa])") With {
                                        .SetDefaultValue = Units.Stress.From.PSI({Tfy.PSI.Value, Fu.PSI.Value, 125000.0}.Min())}

        Out.AddLine("Bolt Tensile Strength per CSA A23.3:19 Appendix D6.1.2:", , , , General.HTMLFontStyle.Bold)

        Dim Abolt As Units.Area = BoltAreaFromBasis("CSA A23.3:2019")

        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))

        ' Fixed at 0.85 whatever the material; only R depends on ductility.
        fi.Places2.Value = 0.85
        fi.Description = "Resistance Factor for Embedded Anchors [Cl 8.4.3]"
        Dim R As New Units.Dimensionless(Me, "R")

        Out.Add({Me.Fy, Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt, fi})
        Out.Add({Tfy, Tfut})

        ' Uses the same substring test as the ACI routines to choose 0.75 or 0.65.
        R.Places2.Value = If(Is_ACI318_Ductile(Me.BoltMatl), 0.75, 0.65)
        R.Description = If(Is_ACI318_Ductile(Me.BoltMatl), "Resistance Modification Factor for Tension: Ductile [D.5.4]", "Resistance Modification Factor for Tension: Brittle [D.5.4]")
        Out.Add(R)
        ' Worked case: 0.6058 in²·0.85·58,000 psi·0.75 ≈ 22,400 lb.
        Dim Tensile_Strength As Double = Abolt.SquareInches * fi.Places2 * Tfut.PSI * R.Places2

        ' The seismic line is added to the trail before the ASD step, and both reductions
        ' compound. The 22,400 lb example becomes 16,800 lb here and 11,200 lb under ASD.
        If IsSeismicLoad = True Then
            Tensile_Strength *= 0.75
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Per D.4.3.5 Since Load Combo is Seismic: " & VarName & "•0.75") With {
                                                   .SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Out.Add(Tensile_Strength1)
        End If


        If ASD = False Then
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Factored Tensile Resistance: Ase•Phi•fut•R  {Eqn D-3}") With {
                                                   .SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1
        Else

            ' The ASD division acts on a value that may already carry the 0.75 seismic reduction.
            Tensile_Strength /= 1.5
            Out.AddLine("Since CSA A23.3:19 is a strength basis code divide by 1.5 to convert to ASD basis.")
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Factored Tensile Resistance: " & VarName & "/1.5 ") With {
                                                   .SetDefaultValue = Units.Force.From.Pounds(Tensile_Strength)}
            Tensile_Strength1.OutputPre = Out
            Return Tensile_Strength1

        End If


    End Function

    ''' <summary>
    ''' Material text is upper-cased and then searched for substrings, so any grade string
    ''' containing one of these markers anywhere counts as brittle; everything else is ductile.
    ''' BoltMatl must not be Nothing, because ToUpper is called on it.
    ''' </summary>
    Private Function Is_ACI318_Ductile(ByVal BoltMatl As String) As Boolean
        Dim Is_Ductile_Steel As Boolean = True
        ' Upper-casing first makes "a-307 gr. a" match the same way as the upper-case marker.
        BoltMatl = BoltMatl.ToUpper
        If BoltMatl.Contains("A-307 GR. A") Then Is_Ductile_Steel = False
        If BoltMatl.Contains("4.6") Then Is_Ductile_Steel = False
        If BoltMatl.Contains("8.8") Then Is_Ductile_Steel = False
        If BoltMatl.Contains("10.9") Then Is_Ductile_Steel = False

        Return Is_Ductile_Steel
    End Function

#End Region

#Region "Shear Strength"

    ''' <summary>
    ''' Dispatches the same way as Tensile_Strength, except that Brownell &amp; Young shares the
    ''' AISC shear routine. Actual_Tensile_Load (pounds) and Plate_Thickness (inches) are used only
    ''' by the AISC and CSA S16 branches. No stressFactor scaling is applied here.
    ''' </summary>
    Public Function Shear_Strength(ByVal BoltDesignBasis As String, ByVal IsSeismicLoad As Boolean, ByVal ASD As Boolean,
                                   ByVal Support_Type As String,
                                    Optional ByVal Actual_Tensile_Load As Double = 0.0,
                                    Optional ByVal Plate_Thickness As Double = 0.0,
                                    Optional VarName As String = Nothing) As Units.Force
        ' Only the exact text "Vb" is turned into a subscript label; any other name passes through
        ' unchanged.
        If VarName = "Vb" Then VarName = Html.Subscript("V", "b")
        Dim BoltShearStrength As Units.Force

        Select Case BoltDesignBasis
            Case "British"
                BoltShearStrength = Shear_Strength_BS(ASD, VarName)
            Case "CSA S16"
                BoltShearStrength = Shear_Strength_CSA_S16(ASD, Actual_Tensile_Load, Plate_Thickness, Support_Type, VarName)
            ' Both bases use the AISC J3.6/J3.7 checks, including the combined tension-shear
            ' reduction.
            Case "AISC 15th edition", "Brownell & Young"
                BoltShearStrength = Shear_Strength_AISC15(ASD, Actual_Tensile_Load, VarName)
            Case "CSA A23.3:2019"
                BoltShearStrength = Shear_Strength_CSA_A23_19(ASD, IsSeismicLoad, VarName)
            Case Else
                BoltShearStrength = Shear_Strength_ACI318_19(ASD, VarName)

        End Select

        Return BoltShearStrength
    End Function
    ''' <summary>
    ''' Chooses between the stud and non-stud Vsa equations, applies the grout-pad reduction, and
    ''' then applies the phi and ASD factors.
    ''' </summary>
    Private Function Shear_Strength_ACI318_19(ByVal ASD As Boolean, Optional VarName As String = "Phi•Nsa") As Units.Force
        Dim Out As New ClsOutput_Collection
        Dim Tfy As New Units.Stress(Me, Html.Subscript("F", "yt"), "1.9 • " & Fy.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(1.9 * Fy.PSI)}
        Dim Tfut As New Units.Stress(Me, Html.Subscript("F", "ut"), "Anchor Tensile Strength: Min(" & Fu.ToString & ", " & Tfy.ToString & ", 125 ksi [861.8 MPa])") With {
                                       .SetDefaultValue = Units.Stress.From.PSI({Tfy.PSI.Value, Fu.PSI.Value, 125000.0}.Min())}
        ' Passing False makes Determine_Bolt_Area_Basis return "Shear Area", which subtracts a
        ' pitch term from the corroded diameter.
        Dim Abolt As Units.Area = BoltAreaFromBasis("ACI 318-19", False)
        Dim VsaBolt As New Units.Force(Me, Html.Subscript("V", "sa"))
        Dim fiNsa As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))

        Out.AddLine("Bolt Shear Strength per ACI 318-19 Section 17.7.1.2:", , , , General.HTMLFontStyle.Bold)
        Out.AddLine("Anchor Bolt Type:  " & Anchor_Type)
        Out.Add("GroutPad", "Is Grout Pad being Utilized", ValretroFunctions.Boolean_To_YesNo(GroutPad), "ENGLISH", PublicUnits.Unit.String)
        Out.Add({Me.Fy, Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})
        Out.Add({Tfy, Tfut})

        ' Only the exact text "Cast-in Stud Anchor" takes the first equation; every other anchor
        ' type, including the default hooked anchor, uses 0.6·A·futa.
        Select Case Anchor_Type
            Case "Cast-in Stud Anchor"
                VsaBolt.Pounds.Value = If(GroutPad, (0.8 * Abolt.SquareInches * Tfut.PSI), (Abolt.SquareInches * Tfut.PSI))
                VsaBolt.Description = If(GroutPad, "Nom Shear Strength (Grout Pads): 0.8•" & aboltparam & "•" & Tfut.ToString + " [Eqn 17.7.1.2a]", "Nom Shear Strength: " & aboltparam & "•" & Tfut.ToString + " [Eqn 17.7.1.2a]")
                Out.Add(VsaBolt)

            Case Else
                ' The 0.48 coefficient is the 0.8 grout factor already multiplied by 0.6, as the
                ' description spells out.
                VsaBolt.Pounds.Value = If(GroutPad, (0.48 * Abolt.SquareInches * Tfut.PSI), (0.6 * Abolt.SquareInches * Tfut.PSI))
                VsaBolt.Description = If(GroutPad, "Nominal Shear Strength: 0.8•0.6•" & aboltparam & "•" & Tfut.ToString + " [Eqn 17.7.1.2b]", "Nominal Shear Strength: 0.6•" & aboltparam & "•" & Tfut.ToString + " [Eqn 17.7.1.2b]")
                If GroutPad Then Out.AddLine("** Since Grout Pads are Utilized Include 0.8 factor in Eqn 17.7.1.2b")
                Out.Add(VsaBolt)

        End Select


        ' Shear phi is 0.65 for ductile and 0.6 for brittle material, which differs from the
        ' tension values.
        fiNsa.Places2.Value = If(Is_ACI318_Ductile(Me.BoltMatl), 0.65, 0.6)
        fiNsa.Description = If(Is_ACI318_Ductile(Me.BoltMatl), "Strength Reduction Factor for Tension: Ductile [Table 17.5.3a]", "Strength Reduction Factor for Tension: Brittle [Table 17.5.3a]")
        Out.Add(fiNsa)

        Dim Shear_Strength As Double
        ' Worked case: hooked anchor with grout pad, A ≈ 0.6057 in², futa = 58,000 gives Vsa ≈
        ' 16,863 lb. Ductile phi makes that ≈ 10,961 lb, and ASD ≈ 7,307 lb.
        If ASD = False Then
            Shear_Strength = fiNsa.Places2 * VsaBolt.Pounds
            Dim BoltShearStrength As New Units.Force(Me, VarName, "Nominal Shear Strength: " & fiNsa.ToString & "•" & VsaBolt.ToString & "  [Table 17.5.2]") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(Shear_Strength)}
            BoltShearStrength.OutputPre = Out
            Return BoltShearStrength
        Else
            Shear_Strength = fiNsa.Places2 * VsaBolt.Pounds / 1.5

            Out.AddLine("** Since ACI 318-19 is an LRFD code divide by 1.5 to convert to ASD basis.")
            Dim Tensile_Strength As New Units.Force(Me, VarName, "Nominal Steel Strength: " & fiNsa.ToString & "•" & VsaBolt.ToString & "/1.5  [Table 17.5.2]") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(Shear_Strength)}
            Tensile_Strength.OutputPre = Out
            Return Tensile_Strength

        End If

    End Function

    ''' <summary>
    ''' Builds the factored resistance from area, phi, capped tensile stress and R. It then applies
    ''' the seismic 0.75, the grout pad 0.8 and the ASD 1/1.5 one after another on the same force
    ''' object.
    ''' </summary>
    Private Function Shear_Strength_CSA_A23_19(ByVal ASD As Boolean, ByVal IsSeismicLoad As Boolean, Optional VarName As String = "Nsr") As Units.Force

        Dim Out As New ClsOutput_Collection
        Dim Abolt As Units.Area = BoltAreaFromBasis("CSA A23.3:2019")
        Dim Tfy As New Units.Stress(Me, Html.Subscript("F", "yt"), "1.9 • " & Fy.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(1.9 * Fy.PSI)}
        Dim Tfut As New Units.Stress(Me, Html.Subscript("F", "ut"), "Anchor Tensile Strength: Min(" & Fu.ToString & ", " & Tfy.ToString & ", 125 ksi [861.8 MPa])") With {
                                        .SetDefaultValue = Units.Stress.From.PSI({Tfy.PSI.Value, Fu.PSI.Value, 125000.0}.Min())}
        Out.AddLine("Bolt Shear Strength per CSA A23.3:19 Appendix D7.1.2:", , , , General.HTMLFontStyle.Bold)

        ' Phi is fixed at 0.85 through its default value; unlike R it does not depend on material.
        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"), "Resistance Factor for Embedded Anchors [Cl 8.4.3]") With {.SetDefaultValue = Units.Dimensionless.From.Places2(0.85)}
        Dim R As New Units.Dimensionless(Me, "R")
        Dim Vrn As Units.Force
        Dim Vrn1 As Units.Force
        Dim Ase As String = Html.Subscript("A", "se")

        Out.Add({Me.Fy, Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt})
        Out.Add({fi, Tfy, Tfut})
        R.Places2.Value = If(Is_ACI318_Ductile(Me.BoltMatl), 0.75, 0.65)
        R.Description = If(Is_ACI318_Ductile(Me.BoltMatl), "Resistance Modification Factor for Shear: Ductile [D.5.4]", "Resistance Modification Factor for Shear: Brittle [D.5.4]")
        Out.Add(R)

        ' Non-stud anchors get the extra 0.6 coefficient (Eqn D-21); stud anchors use the full
        ' product (Eqn D-20).
        If Anchor_Type <> "Cast-in Stud Anchor" Then
            Vrn = New Units.Force(Me, VarName, "Factored Shear Resistance: 0.6•" & Ase & "•" & fi.ToString & "•" & Tfut.ToString & "•" & R.ToString & "  [Eqn D-21]") With {.SetDefaultValue = Units.Force.From.Pounds(0.6 * Abolt.SquareInches * fi.Places2 * Tfut.PSI * R.Places2)}
            Vrn1 = Vrn
        Else
            Vrn = New Units.Force(Me, VarName, "Factored Shear Resistance: " & Ase & "•" & fi.ToString & "•" & Tfut.ToString & "•" & R.ToString & "  [Eqn D-20]") With {.SetDefaultValue = Units.Force.From.Pounds(Abolt.SquareInches * fi.Places2 * Tfut.PSI * R.Places2)}
            Vrn1 = Vrn
        End If

        ' Lists the unreduced resistance before any seismic, grout or ASD step changes the
        ' returned value.
        Out.Add(Vrn1)

        ' Rebuilt as a new Force object under VarName and seeded from Vrn1. The reductions below
        ' are applied to this new object.
        Vrn = New Units.Force(Me, VarName) With {.SetDefaultValue = Vrn1}

        Dim Vrs As Units.Force

        ' Worked case: non-stud, A = 0.6058 in², futa = 58,000, R = 0.75 gives ≈ 13,440 lb.
        ' Seismic, grout pad and ASD together multiply this by 0.75·0.8/1.5 = 0.4, giving ≈ 5,376
        ' lb.
        If IsSeismicLoad = True Then
            Vrn.Pounds.Value *= 0.75
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Per D.4.3.5 Since Load Combo is Seismic: " & VarName & "•0.75") With {
                                                   .SetDefaultValue = Vrn}
            Out.Add(Tensile_Strength1)
        End If


        If GroutPad = True Then
            Vrn.Pounds.Value *= 0.8
            Dim Tensile_Strength1 As New Units.Force(Me, VarName, "Per D7.1.3 Since Grout Pad Reduce by 20%: 0.8•" & VarName) With {
                                                   .SetDefaultValue = Vrn}
            Out.Add(Tensile_Strength1)
        End If


        If ASD = True Then
            Vrn.Pounds.Value /= 1.5
            Vrs = New Units.Force(Me, VarName, "Factored Shear Resistance: " & VarName & "/1.5") With {.SetDefaultValue = Vrn}
            Out.AddLine("Since CSA A23.3:19 is a strength basis code divide by 1.5 to convert to ASD basis.")
            Out.Add(Vrs)
        End If

        ' The main output line of the returned value is hidden, so the trail in OutputPre, ending
        ' with the last reduction line, carries the visible result.
        Vrn.OutputPre = Out
        Vrn.OutputMainShow = False
        Return Vrn
    End Function


    ''' <summary>
    ''' Returns the shear strength reduced for combined tension per J3.7, not the plain J3.6 value.
    ''' The plain value only appears as a trail line. Actual_Tensile_Load is in pounds and is spread
    ''' over the nominal area to get the tensile stress.
    ''' </summary>
    Private Function Shear_Strength_AISC15(ByVal ASD As Boolean, ByVal Actual_Tensile_Load As Double, Optional VarName As String = "Rv") As Units.Force

        Dim Tension_Actual_load As New Units.Force(Me, Html.SubscriptDouble("F", "t", "load"), "Actual Tensile load on Bolt") With {.SetDefaultValue = Units.Force.From.Pounds(Actual_Tensile_Load)}
        Tension_Actual_load.SetDefaultMetric = "Kilonewtons"

        ' Dividing by the nominal area turns the applied load into stress. For example, 10,000 lb
        ' on 0.7854 in² gives ≈ 12,732 psi.
        Dim Tension_Actual_Stress As New Units.Stress(Me, Html.SubscriptDouble("f", "t", "stress"), "Actual Tensile stress on Bolt") With {.SetDefaultValue = Units.Stress.From.PSI(Actual_Tensile_Load / BoltAreaFromBasis("AISC 15th edition", False).SquareInches)}
        Dim OutCollection As New ClsOutput_Collection
        Dim fnvp As New Units.Stress(Me, Html.Subscript("F", "nvp"), "")
        Dim phi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"), "LRFD Factor [Sec J3.6]") With {.SetDefaultValue = Units.Dimensionless.From.Places2(0.75)}
        Dim Omega As New Units.Dimensionless(Me, Html.Subscript("Ω", "bolt"), "ASD Factor [Sec J3.6]") With {.SetDefaultValue = Units.Dimensionless.From.Places2(2.0)}
        Dim Fnv As New Units.Stress(Me, Html.Subscript("F", "nv"), "Nominal Shear Strength Threads Incl:  0.45•" & Fu.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(0.45 * Me.Fu.PSI.Value)}
        Dim Fnt As New Units.Stress(Me, Html.Subscript("F", "nt"), "Nominal Tensile Strength:  0.75•" & Fu.ToString) With {.SetDefaultValue = Units.Stress.From.PSI(0.75 * Me.Fu.PSI)}
        OutCollection.AddLine("Bolt Shear Strength per AISC 15th edition Section J3.6 and J3.7:", , , , General.HTMLFontStyle.Bold)

        OutCollection.Add({Me.Fu, Fnv, Dbolt, CorrosionAllowance, Dbolt_corroded(), BoltAreaFromBasis("AISC 15th edition", False)})

        ' LRFD and ASD differ only in how phi or Omega enters the fnvp formula and the final
        ' strength.
        If ASD = False Then
            OutCollection.Add(phi)

            Dim Shear_Strength As New Units.Force(Me, VarName, "Bolt Shear Strength: " & phi.ToString & "•" & Fnv.ToString & "•" & aboltparam &
                                                " [Eqn J3-1]") With {.SetDefaultValue = Units.Force.From.Pounds(phi.Places2 * Fnv.PSI * BoltAreaFromBasis("AISC 15th edition", False).SquareInches)}
            Shear_Strength.SetDefaultMetric = "Kilonewtons"
            OutCollection.Add(Shear_Strength)
            '____________________________________________________________________
            OutCollection.AddBlank()
            OutCollection.AddLine("Evaluate combined tension and shear on bolt per J3.7")
            OutCollection.Add({Tension_Actual_load, Tension_Actual_Stress, Fnt})

            ' Worked case: Fnv = 0.45·58,000 = 26,100, Fnt = 43,500, ft = 12,732. Then 1.3·26,100
            ' − (26,100/(0.75·43,500))·12,732 = 33,930 − 0.8·12,732 ≈ 23,744 psi.
            fnvp.PSI.Value = 1.3 * Fnv.PSI - (Fnv.PSI / (phi.Places2 * Fnt.PSI)) * Tension_Actual_Stress.PSI
            fnvp.Description = "Nominal Shear Stress: 1.3•" & Fnv.ToString & "-((" & Fnv.ToString & "/(" & phi.ToString & "•" & Fnt.ToString & "))•" & Tension_Actual_Stress.ToString & ") [C-J3-7a]"
            OutCollection.Add(fnvp)

            ' FnvpCheck clamps fnvp before use. The 23,744 psi example stays as is and gives
            ' 0.75·23,744·0.7854 ≈ 13,986 lb. With no tension, fnvp = 1.3·Fnv and is capped back
            ' to Fnv.
            Dim Shear_Strength_Combined As New Units.Force(Me, VarName, "Bolt Shear Strength with Tension: " & phi.ToString & "•" & fnvp.ToString & "•" & aboltparam & " [J3-2]") With {
                                                       .SetDefaultValue = Units.Force.From.Pounds(phi.Places2 * FnvpCheck(fnvp.PSI, Fnv.PSI, OutCollection) * BoltAreaFromBasis("AISC 15th edition", False).SquareInches)}
            Shear_Strength_Combined.OutputPre = OutCollection
            Return Shear_Strength_Combined
        Else

            OutCollection.Add(Omega)

            Dim Shear_Strength As New Units.Force(Me, VarName, "Bolt Shear Strength: " & Fnv.ToString & "•" & aboltparam & "/" & Omega.ToString & " [Eqn J3-1]") With {
                                                    .SetDefaultValue = Units.Force.From.Pounds(Fnv * BoltAreaFromBasis("AISC 15th edition", False).SquareInches / Omega.Places2)}
            Shear_Strength.SetDefaultMetric = "Kilonewtons"
            OutCollection.Add(Shear_Strength)
            '____________________________________________________________________
            OutCollection.AddBlank()
            OutCollection.AddLine("Evaluate combined tension and shear on bolt per J3.7")
            OutCollection.Add({Tension_Actual_load, Tension_Actual_Stress, Fnt})

            ' The ASD form multiplies Fnv by Omega in the numerator instead of dividing by phi in
            ' the denominator.
            fnvp.PSI.Value = 1.3 * Fnv.PSI - ((Omega.Places2 * Fnv.PSI) / (Fnt.PSI)) * Tension_Actual_Stress.PSI
            fnvp.Description = "Nominal Shear Stress: 1.3•" & Fnv.ToString & "-((" & Omega.ToString & "•" & Fnv.ToString & "/" & Fnt.ToString & ")•" & Tension_Actual_Stress.ToString & ") [C-J3-7b]"
            OutCollection.Add(fnvp)

            Dim Shear_Strength_Combined As New Units.Force(Me, VarName, "Bolt Shear Strength with Tension: " & fnvp.ToString & "•" & aboltparam & "/" & Omega.ToString & " [J3-2]") With {
                                                       .SetDefaultValue = Units.Force.From.Pounds(FnvpCheck(fnvp.PSI, Fnv.PSI, OutCollection) * BoltAreaFromBasis("AISC 15th edition", False).SquareInches / Omega.Places2)}
            Shear_Strength_Combined.OutputPre = OutCollection
            Return Shear_Strength_Combined

        End If

    End Function

    ''' <summary>
    ''' Clamps the reduced shear stress to the range from 0.001 psi up to Fnv. It adds an
    ''' explanatory line to the caller's trail only when it changes the value; in-range values
    ''' return untouched.
    ''' </summary>
    Private Function FnvpCheck(ByVal _Fnvp As Double, ByVal _Fnv As Double, ByVal _Out As ClsOutput_Collection) As Double
        If _Fnvp > _Fnv Then
            _Fnvp = _Fnv
            _Out.Add(New Units.Stress(Me, Html.Subscript("F", "nvp"), "Shall not be greater than Fnv") With {.SetDefaultValue = Units.Stress.From.PSI(_Fnvp)})

        ElseIf _Fnvp <= 0.0 Then
            _Fnvp = 0.001
            _Out.Add(New Units.Stress(Me, Html.Subscript("F", "nvp"), "Shall be limited to 0, if negative") With {.SetDefaultValue = Units.Stress.From.PSI(_Fnvp)})
        End If
        Return _Fnvp

    End Function

    ''' <summary>
    ''' Takes the smaller of bolt shear and plate bearing, then scales it by a square-root
    ''' interaction factor based on the applied tension. Plate_Thickness is in inches; left at its
    ''' 0.0 default, bearing is zero and so is the returned resistance.
    ''' </summary>
    Private Function Shear_Strength_CSA_S16(ByVal ASD As Boolean, ByVal Actual_Tensile_Load As Double, ByVal Plate_Thickness As Double, ByVal Support_Type As String, Optional VarName As String = "Tr") As Units.Force
        Dim Out As New ClsOutput_Collection

        Dim Abolt As Units.Area = BoltAreaFromBasis("CSA S16")
        ' The tension resistance is computed with the same ASD flag and support type, then
        ' converted to Double through the Units.Force conversion. It is the denominator of the
        ' interaction ratio.
        Dim TrBolt As Double = Tensile_Strength_CSA_S16(ASD, Support_Type, "Tr")
        Dim Tb As String = Html.Subscript("T", "b")
        ' Bearing is 3·0.67·t·d·Fu on the corroded diameter. For example, t = 0.5 in, d = 1 in, Fu
        ' = 58,000 gives ≈ 58,290 lb.
        Dim Br As New Units.Force(Me, "Br", "Load Bearing:  3•0.67•" & Tb & "•" & Dbolt_corroded.ToString & "•" & Fu.ToString & "  [Cl 13.10(c)]") With {.SetDefaultValue = Units.Force.From.Pounds(3.0 * 0.67 * Plate_Thickness * Dbolt_corroded.Inches * Fu.PSI)}
        Dim fi As New Units.Dimensionless(Me, Html.Subscript("Φ", "bolt"))
        fi.Places2.Value = If(Support_Type = "Concrete Foundation", 0.67, 0.8)
        fi.Description = If(Support_Type = "Concrete Foundation", "Anchor Rods", "Bolts")
        ' The 0.7 coefficient carries the assumption, printed in the trail, that threads lie in
        ' the shear plane.
        Dim Vrn1 As New Units.Force(Me, Html.Subscript("V", "rn"), "Factored Shear Resistance: 0.7•0.6•" & fi.ToString & "•" & Fu.ToString & "•" & aboltparam & " [Cl 13.12.1.1]") With {.SetDefaultValue = Units.Force.From.Pounds(0.7 * 0.6 * fi.Places2 * Fu.PSI * Abolt.SquareInches)}
        ' Whichever of bolt shear and bearing is lower governs before the tension interaction is
        ' applied.
        Dim Vrnmin As New Units.Force(Me, Html.SubscriptDouble("V", "rn", "min"), "Minimum of Br or Vrn1") With {.SetDefaultValue = Units.Force.From.Pounds(Min(CDbl(Vrn1.Pounds), CDbl(Br.Pounds)))}
        Dim Pbolt As New Units.Force(Me, Html.Subscript("P", "bolt"), "Actual Bolt Tensile Load") With {.SetDefaultValue = Units.Force.From.Pounds(Actual_Tensile_Load)}
        Dim fac As New Units.Dimensionless(Me, Html.Subscript("F", "ac"))

        Out.AddLine("Bolt Shear Strength per CSA S16:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt, Br})
        Out.Add(fi)

        Out.AddLine("** Assume threads are included in shear plane and include 0.7 factor")
        Out.Add({Vrn1, Vrnmin})

        Out.AddLine("Rewrite Eqn in 13.12.1.3 for Shear Resistance considering the Actual Bolt Tensile Stress:")
        Out.Add(Pbolt)
        ' A load at or above Tr leaves no shear capacity (factor 0). Otherwise the factor is √(1 −
        ' P/Tr); for example, P = Tr/2 gives ≈ 0.707.
        fac.Places3.Value = If(Actual_Tensile_Load >= TrBolt, 0.0, Pow((1.0 - (Actual_Tensile_Load / TrBolt)), 0.5))
        fac.Description = If(Actual_Tensile_Load >= TrBolt, "Since " & Pbolt.ToString & " > " & strTr & " then there is no shear capacity in bolts", Html.Superscript("Reduction factor for Shear:  (1-" & Pbolt.ToString & "/" & strTr & ")", "0.5") & " [CL 13.12.1.3]")
        Out.Add(fac)

        ' Rounded to three places through Places3 before multiplying the governing shear.
        Dim Vr As New Units.Force(Me, VarName, "Shear Resistance:  Fac • Vr") With {.SetDefaultValue = Units.Force.From.Pounds(fac.Places3 * Vrnmin.Pounds)}

        ' The 1.5 division applies on top of a Tr that was itself computed with the ASD flag.
        If ASD = True Then
            Out.AddLine("CSA S16 is limit states, so to convert to ASD divide by 1.5")
            Dim Vr1 As New Units.Force(Me, VarName, "ASD Shear Resistance: " & VarName & " / 1.5") With {.SetDefaultValue = Units.Force.From.Pounds(Vr.Pounds / 1.5)}
            Vr1.OutputPre = Out
            Return Vr1
        Else
            Vr.OutputPre = Out
            Return Vr
        End If


    End Function
    ''' <summary>
    ''' Uses av·Fu·A/GM2 on the tensile-stress area. GM2 is read from the shared property rather
    ''' than reset here.
    ''' </summary>
    Private Function Shear_Strength_BS(ByVal ASD As Boolean, Optional VarName As String = "Tr") As Units.Force
        Dim Out As New ClsOutput_Collection

        Dim Abolt As Units.Area = BoltAreaFromBasis("British")
        ' The "10.9" test is case-sensitive and on the raw BoltMatl, unlike Is_ACI318_Ductile. Any
        ' other grade gets 0.6.
        Dim av As New Units.Dimensionless(Me, Html.Subscript("a", "v"), "Bolt Factor for Hex bolt {Sec 11.1}") With {.SetDefaultValue = Units.Dimensionless.From.Places2(If(Me.BoltMatl.Contains("10.9"), 0.5, 0.6))}
        ' Worked case: av = 0.6, Fu = 58,000, A = 0.6058, GM2 = 1.25 gives ≈ 16,866 lb, or ≈
        ' 11,244 lb for ASD.
        Dim VrBolt As New Units.Force(Me, Html.Subscript("F", "v"), "Shear Resistance: " & av.ToString & "•" & Fu.ToString & "•" & aboltparam & "/" & GM2.ToString & "   [Sec 11.1]") With {.SetDefaultValue = Units.Force.From.Pounds(av * Fu.PSI * Abolt.SquareInches / GM2.Places2)}

        Out.AddLine("Bolt Shear Strength per European Blue Book 'Steel Building Design' Section 11.1:", , , , General.HTMLFontStyle.Bold)
        Out.Add({Me.Fu, Dbolt, CorrosionAllowance, Dbolt_corroded(), Abolt, av, GM2})

        If ASD = True Then
            Out.AddLine("This method is based upon limit states, so to convert to ASD divide by 1.5")
            Dim VrBolt1 As New Units.Force(Me, VarName, "ASD Tensile Resistance: Tr / 1.5") With {.SetDefaultValue = Units.Force.From.Pounds(VrBolt.Pounds / 1.5)}
            VrBolt1.OutputPre = Out
            Return VrBolt1
        Else
            VrBolt.OutputPre = Out
            Return VrBolt
        End If

    End Function

    ''' <summary>
    ''' Returns a new object on every call, so the many call sites each get a fresh value reflecting
    ''' the current Dbolt and CorrosionAllowance.
    ''' </summary>
    Private Function Dbolt_corroded() As Units.Length
        Dim Dboltc As New Units.Length(Me, Html.Subscript("D", "boltc"), "Bolt Diameter Corroded: " & Dbolt.ToString & "-" & CorrosionAllowance.ToString) With {
                                           .SetDefaultValue = Units.Length.From.Inches(Dbolt - CorrosionAllowance)}
        Return Dboltc
    End Function

#End Region

#Region "Bolt Calcs"

    ''' <summary>
    ''' Maps a design basis to one of four area types. Unlisted bases, including "AISC 15th
    ''' edition", get Nominal Area, and only ACI 318-19 looks at IsTension.
    ''' </summary>
    Private Function Determine_Bolt_Area_Basis(ByVal BoltDesignBasis As String, Optional ByVal IsTension As Boolean = True) As String
        Dim BoltAreaBasis As String
        Select Case BoltDesignBasis
            Case "Brownell & Young"
                BoltAreaBasis = "Minor Area"
            Case "British"
                BoltAreaBasis = "Tensile Area"

            Case "CSA S16"
                BoltAreaBasis = "Nominal Area"
            Case "CSA A23.3:2019"
                BoltAreaBasis = "Tensile Area"
            Case "ACI 318-19"
                If IsTension = True Then
                    BoltAreaBasis = "Tensile Area"
                Else
                    BoltAreaBasis = "Shear Area"
                End If

            Case Else
                BoltAreaBasis = "Nominal Area"
        End Select
        Return BoltAreaBasis

    End Function

    ''' <summary>
    ''' Replaces the "Abolt" placeholder with the subscript label and chains the basis mapping into
    ''' Bolt_Area.
    ''' </summary>
    Public Function BoltAreaFromBasis(BoltDesignBasis As String, Optional ByVal IsTension As Boolean = True, Optional parameterName As String = "Abolt") As Units.Area
        If parameterName = "Abolt" Then parameterName = Html.Subscript("A", "bolt")
        Return Bolt_Area(Determine_Bolt_Area_Basis(BoltDesignBasis, IsTension), parameterName)

    End Function

    ''' <summary>
    ''' Each area type is π/4 times the square of a different diameter. All are built from the
    ''' corroded diameter and Pitch, so they depend on GetProperties having set the pitch.
    ''' </summary>
    Public Function Bolt_Area(Bolt_Area_Basis As String, Optional parameterName As String = "Abolt") As Units.Area
        Dim Out As New ClsOutput_Collection
        If parameterName = "Abolt" Then parameterName = Html.Subscript("A", "bolt")
        Dim Abolt As Double
        Dim BoltAreaDescr As String

        Select Case Bolt_Area_Basis

            ' Full corroded diameter: 1 in with no corrosion gives 0.7854 in².
            Case "Nominal Area"
                Abolt = (PI / 4) * Dbolt_corroded.Inches ^ 2
                BoltAreaDescr = Html.Superscript("Bolt Nominal Area:  (" & ChrW(960) & "/4)•" & Dbolt_corroded.ToString, "2")
            Case "Tensile Area"
                ' Uses the mean of minor and pitch diameters. With pitch 0.125 in on a 1 in
                ' inch-thread bolt that is ≈ 0.8782 in, giving ≈ 0.6058 in².
                Abolt = (PI / 4) * (Dbolt_Mean.Inches) ^ 2
                BoltAreaDescr = "Bolt Minor Area: (" & ChrW(960) & "/4)•" & Dbolt_Mean.Squared.ToString
            Case "Shear Area"
                ' For the same bolt, 1 − 0.9743·0.125 ≈ 0.8782 in gives ≈ 0.6057 in².
                Abolt = (PI / 4) * Pow(Dbolt_corroded.Inches - 0.9743 * Pitch.Inches, 2)
                BoltAreaDescr = Html.Superscript("Shear Area:  (" & ChrW(960) & "/4)•(" & Dbolt_corroded.ToString & " - 0.9743•P)", "2") & " {ACI 318-19 17.7.1.2}"

            Case Else
                ' Reached by "Minor Area" and by any unrecognised area-type text.
                Abolt = (PI / 4) * (Dbolt_Minor.Inches() ^ 2)
                BoltAreaDescr = "Bolt Minor Area:  (" & ChrW(960) & "/4)•" & Dbolt_Minor.ToString & Html.Superscript("", "2")


        End Select

        Dim Bolt_Area_Output As New Units.Area(Me, parameterName, BoltAreaDescr) With {.OutputPre = Out, .SetDefaultValue = Units.Area.From.SquareInches(Abolt)}

        Return Bolt_Area_Output
    End Function

    ''' <summary>
    ''' Picks the row whose diameter in inches is closest to Dbolt among rows of the current
    ''' PitchType, then copies its units and pitch. Metric rows hold millimetres and are converted
    ''' by 25.4.
    ''' </summary>
    Public Sub GetProperties()
        ' Only rows whose PitchType column matches are considered, so a pitch type absent from the
        ' table leaves no candidates.
        Dim Rows() As DataRow = XMLData.Filter_DataTable(TableName, "PitchType", PitchType).Select()
        ' Starts larger than any real difference, so the first row always becomes the initial
        ' candidate.
        Dim DiameterDifference As Double = 9.0E+99

        Dim SelectedRow As DataRow = Nothing
        For Each Row As DataRow In Rows
            Dim BoltDiameter As Double
            ' Converting metric diameters before comparing lets inch and metric rows compete. A
            ' 0.787 in input lies within about 0.0003 in of a 20 mm row.
            If Row("Units") = "METRIC" Then
                BoltDiameter = Val(Row.Item("Dia")) / 25.4
            Else
                BoltDiameter = Val(Row.Item("Dia"))
            End If

            ' The strict less-than keeps the earlier row when two rows are equally close.
            If Math.Abs(BoltDiameter - Dbolt.Inches) < DiameterDifference Then
                SelectedRow = Row
                DiameterDifference = Math.Abs(BoltDiameter - Dbolt.Inches)
            End If
        Next

        ' Assumes at least one row matched; SelectedRow is still Nothing otherwise.
        BoltUnits = SelectedRow("Units")

        Select Case BoltUnits
            Case "METRIC"
                Pitch.Inches.Value = SelectedRow("Pitch") / 25.4
            Case Else
                Pitch.Inches.Value = SelectedRow("Pitch")
        End Select

    End Sub

    ''' <summary>
    ''' Subtracts a multiple of the pitch from the corroded diameter, with a different coefficient
    ''' for metric and inch threads. Example: inch thread, 1 in, pitch 0.125 gives ≈ 0.8376 in.
    ''' </summary>
    Public Function Dbolt_Minor() As Units.Length
        Dim MinorParameter As String = Html.Subscript("D", "minor")
        Dim DBoltMinor As Units.Length
        Dim Text As String

        Select Case BoltUnits
            Case "METRIC"
                Text = "Minor Diameter: " & Dbolt_corroded.ToString & "-1.22689•" & Pitch.ToString
                DBoltMinor = New Units.Length(Me, MinorParameter, Text) With {.SetDefaultValue = Units.Length.From.Inches(Dbolt_corroded - 1.226869 * Pitch.Inches)}

            Case Else
                Text = "Minor Diameter: " & Dbolt_corroded.ToString & "-1.299038•" & Pitch.ToString
                DBoltMinor = New Units.Length(Me, MinorParameter, Text) With {.SetDefaultValue = Units.Length.From.Inches(Dbolt_corroded - 1.299038 * Pitch.Inches)}
        End Select

        Return DBoltMinor
    End Function

    ''' <summary>
    ''' Example: 1 in with pitch 0.125 gives 1 − 0.649519·0.125 ≈ 0.9188 in.
    ''' </summary>
    Public Function Dbolt_Pitch() As Units.Length
        Dim DboltPitch As New Units.Length(Me, Html.Subscript("D", "pitch"), Html.Subscript("Pitch Diameter:  D", "boltc") & " - 0.649519•P") With {
                                           .SetDefaultValue = Units.Length.From.Inches(Dbolt_corroded - 0.649519 * Pitch.Inches)}
        Return DboltPitch
    End Function

    ''' <summary>
    ''' Averages minor and pitch diameters: 0.5·(0.8376 + 0.9188) ≈ 0.8782 in, which Bolt_Area
    ''' squares for the tensile area.
    ''' </summary>
    Public Function Dbolt_Mean() As Units.Length
        Dim DBoltMean As New Units.Length(Me, Html.Subscript("D", "mean"), "Mean Diameter: 0.5•(" & Dbolt_Minor.ToString & " + " & Dbolt_Pitch.Parameter & ")") With {
                                          .SetDefaultValue = Units.Length.From.Inches(0.5 * (Dbolt_Minor.Inches + Dbolt_Pitch.Inches))}

        Return DBoltMean
    End Function
#End Region

#Region "Torque"

    ''' <summary>
    ''' Computes torque as K·preload·diameter, using the nominal Dbolt in feet rather than the
    ''' corroded one. Example: K = 0.2, preload 20,000 and a 1 in bolt (0.0833 ft) gives ≈ 333
    ''' lb-ft.
    ''' </summary>
    Public Function Torque(Preload As Parameter, Optional ByVal CoefficientOfFriction As Double = 0.2, Optional TorqueParameter As String = "Tb") As Units.Moment
        Dim TorCoef As New Parameter("K", "Coefficient of Thread Friction", CoefficientOfFriction, PublicUnits.Unit.None.Places3)
        Dim Out As New ClsOutput_Collection
        Out.Add(TorCoef)

        Dim TorqueOn As New Units.Moment(Me, TorqueParameter, "Bolt Torque to Produce Preload: " & TorCoef.ToString & "•" & Preload.ToString & "•" & Html.Subscript("D", "b")) With {
                                         .OutputPre = Out,
                                         .SetDefaultValue = Units.Moment.From.PoundFoot(CoefficientOfFriction * Preload * Dbolt.Feet)}

        Return TorqueOn
    End Function

#End Region

#End Region

#Region "Boolean Functions"

    ''' <summary>
    ''' A Nothing filter accepts every row. Otherwise the row value must be non-null and equal to
    ''' the filter text.
    ''' </summary>
    Private Function IncludeValue(ByVal FilterValue As String, ByVal DataRowValue As Object) As Boolean

        If FilterValue Is Nothing Then Return True
        Return ((Not IsDBNull(DataRowValue)) AndAlso FilterValue = DataRowValue)
    End Function

#End Region

#Region "Edge Distance"

    ''' <summary>
    ''' Builds the base minimum edge distance from the bolt diameter. Unless the hole passes the
    ''' standard-size test, it adds the increment C2 and returns ED + C2 under a new name.
    ''' </summary>
    Public Function EdgeDistanceMinimumAISC(Dbh As Units.Length) As Units.Length
        Dim IsStdHole As Units.Boolean = IsStandardHoleAISC(Dbh)
        Dim ED As New Units.Length(Me, Html.Subscript("ED", "min"), "AISC Minimum Edge Dist " & Html.Subscript(Ref.Tbl & "J3.4"))
        Dim C2 As New Units.Length(Me, Html.Subscript("C", "2"), "AISC Edge Distance Increment " & Html.Subscript(Ref.Tbl & "J3.5"))

        ' Only the exact text "ENGLISH" selects inches; any other global setting takes the
        ' millimetre branch.
        If GlobalVars.UnitsGlobal = "ENGLISH" Then

            ' Examples: 0.75 in gives 1.0 in, 1.125 in gives 1.5 in, 1.5 in gives 1.875 in.
            If Dbolt.Inches <= 1 Then
                ED.Inches.Value = Dbolt.Inches + 0.25
            ElseIf Dbolt.Inches <= 1.25 Then
                ED.Inches.Value = Dbolt.Inches + 0.375
            Else
                ED.Inches.Value = 1.25 * Dbolt.Inches
            End If

            ' The increment step is chosen from the bolt diameter, not the hole diameter Dbh. For
            ' example, a 1.0625 in oversized hole for a 7/8 in bolt gives C2 = 1/16, so ED = 1.125
            ' + 0.0625 = 1.1875 in.
            If Not IsStdHole Then
                'Add Edge Distance Increment
                Select Case Dbolt.Inches.Value
                    Case < 1
                        C2.Inches.Value = 0.0625
                    Case Else
                        C2.Inches.Value = 0.125
                End Select
            End If
        Else

            ' The chained thresholds are compared with a 0.01 tolerance argument. For example, 20
            ' mm gives 26 mm and 30 mm gives 38 mm.
            If Dbolt.Millimeters.Value.IsLessThanOrEqual(24, 0.01) Then
                ED.Millimeters.Value = Dbolt.Millimeters.Value + 6
            ElseIf Dbolt.Millimeters.Value.IsLessThanOrEqual(27, 0.01) Then
                ED.Millimeters.Value = Dbolt.Millimeters.Value + 7
            ElseIf Dbolt.Millimeters.Value.IsLessThanOrEqual(30, 0.01) Then
                ED.Millimeters.Value = Dbolt.Millimeters.Value + 8
            ElseIf Dbolt.Millimeters.Value.IsLessThanOrEqual(36, 0.01) Then
                ED.Millimeters.Value = Dbolt.Millimeters.Value + 10
            Else
                ED.Millimeters.Value = 1.25 * Dbolt.Millimeters.Value
            End If

            If Not IsStdHole Then
                'Add Edge Distance Increment
                Select Case Dbolt.Millimeters.Value
                    Case < 24
                        C2.Millimeters.Value = 2
                    Case Else
                        C2.Millimeters.Value = 3
                End Select
            End If

        End If

        ' The hole-size check is listed first in either case, so the trail shows why an increment
        ' was or was not added.
        Dim OutCollection As New ClsOutput_Collection
        OutCollection.Add(IsStdHole)

        If IsStdHole Then
            ED.OutputPre = OutCollection
            Return ED

        Else

            OutCollection.Add(C2)
            OutCollection.Add(ED)
            ' The sum is taken in inches whichever unit branch set ED and C2.
            Dim EDMin1 As New Units.Length(Me, Html.Subscript("ED", "min1"), "Oversized Hole Edge Distance: " & ED.ToString & "+" & C2.ToString & " " & Html.Subscript(Ref.Sec & "J3.5")) With {.SetDefaultValue = Units.Length.From.Inches(ED.Inches + C2.Inches)}
            EDMin1.OutputPre = OutCollection
            Return EDMin1
        End If

    End Function

#End Region

#Region "Bolt Hole Size"

    ''' <summary>
    ''' Compares the given hole against the standard size with a 0.01 tolerance. Any hole up to and
    ''' including that size counts as standard.
    ''' </summary>
    Public Function IsStandardHoleAISC(Dbh As Units.Length) As Units.Boolean
        Dim StdHole As Units.Length = StandardHoleAISC()
        Dim StdHoleBoolean As New Units.Boolean(Me, "IsStd", "Is AISC Standard Hole " & Html.Subscript(Ref.Tbl & "J3.3"), Nothing)
        StdHoleBoolean.Value = Dbh.IsLessThanOrEqual(StdHole, 0.01)
        Dim OutCollection As New ClsOutput_Collection
        OutCollection.Add(StdHole)
        StdHoleBoolean.OutputPre = OutCollection
        Return StdHoleBoolean
    End Function

    ''' <summary>
    ''' Picks the hole size from the bolt diameter. Here only the exact text "METRIC" selects
    ''' millimetres, and every other setting uses inches.
    ''' </summary>
    Public Function StandardHoleAISC() As Units.Length
        'AISC 15th edition Table J3.3  Nominal, Standard, size of Holes
        Dim StdHole As New Units.Length(Me, Html.Subscript("D", "std"), "AISC Standard Hole Diameter " & Html.Subscript(Ref.Tbl & "J3.3"))

        If GlobalVars.UnitsGlobal = "METRIC" Then
            ' Examples: 20 mm gives 22 mm and 24 mm gives 27 mm; 7/8 in gives 0.9375 in and 1 in
            ' gives 1.125 in.
            StdHole.Millimeters.Value = If(Dbolt.Millimeters.Value < 24, Dbolt.Millimeters + 2, Dbolt.Millimeters + 3)
        Else
            StdHole.Inches.Value = If(Dbolt.Inches.Value < 1, Dbolt.Inches + 0.0625, Dbolt.Inches + 0.125)
        End If
        Return StdHole
    End Function

    ''' <summary>
    ''' Uses a less-than-or-equal test, so a standard-size hole also returns True here.
    ''' </summary>
    Public Function IsOversizedHoleAISC(Dbh As Units.Length) As Units.Boolean
        Dim OversizedHole As Units.Length = OversizedHoleAISC()
        Dim StdHoleBoolean As New Units.Boolean(Me, "IsOver", "Is AISC Oversized Hole " & Html.Subscript(Ref.Tbl & "J3.3"), Nothing)
        StdHoleBoolean.Value = Dbh.IsLessThanOrEqual(OversizedHole, 0.01)
        Dim OutCollection As New ClsOutput_Collection
        OutCollection.Add(OversizedHole)
        StdHoleBoolean.OutputPre = OutCollection
        Return StdHoleBoolean
    End Function

    ''' <summary>
    ''' Returns the oversized hole diameter; the first matching Case wins.
    ''' </summary>
    Public Function OversizedHoleAISC() As Units.Length
        'AISC 15th edition Table J3.3  Nominal, Oversized, size of Holes
        Dim DOvr As New Units.Length(Me, Html.Subscript("D", "ovr"), "AISC Oversized Hole Diameter " & Html.Subscript(Ref.Tbl & "J3.3"))

        If GlobalVars.UnitsGlobal = "METRIC" Then
            Select Case Dbolt.Millimeters.Value
                Case < 22
                    DOvr.Millimeters.Value = Dbolt.Millimeters + 4
                Case < 27
                    DOvr.Millimeters.Value = Dbolt.Millimeters + 6
                Case Else
                    DOvr.Millimeters.Value = Dbolt.Millimeters + 8
            End Select
        Else
            ' The order of cases matters. Below 5/8 in adds 1/8; below 1 in adds 3/16; 1.125 in
            ' and up adds 5/16; and only 1 ≤ D < 1.125 reaches Case Else with 1/4, so 1 in gives
            ' 1.25 in.
            Select Case Dbolt.Inches.Value
                Case < 0.625
                    DOvr.Inches.Value = Dbolt.Inches + 0.125
                Case < 1
                    DOvr.Inches.Value = Dbolt.Inches + 0.1875
                Case >= 1.125
                    DOvr.Inches.Value = Dbolt.Inches + 0.3125
                Case Else
                    DOvr.Inches.Value = Dbolt.Inches + 0.25
            End Select
        End If
        Return DOvr
    End Function

#End Region

End Class
