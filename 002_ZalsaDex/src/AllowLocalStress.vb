' Computes an allowable local stress from yield, ultimate and basic allowable stress. It returns a
' labelled Stress whose description records which limit governed. The PSI overload wraps raw
' numbers into named Stress inputs and passes them to the Stress overload, which holds the
' selection rule. The BTH variant applies the same rule and then divides each candidate by a
' design factor.
Imports ZalsaDex.Units

Public Module AllowLocalStress
    Const Reference = "ASME Sec VIII, D2, App 4 AD 4-134"
    Private SallowStr As String = Html.Subscript("S", "allow")
    Public Function AllowLocalStressASME(ByVal Source As Object, ByVal _FyPSi As Double, ByVal _FuPSI As Double, ByVal _SaPSi As Double) As Units.Stress
        Dim Fy As New Stress(Source, Html.Subscript("F", "y"), "Minimum Yield Stress", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.PSI(_FyPSi)}
        Dim Fu As New Stress(Source, Html.Subscript("F", "u"), "Ultimate Tensile Stress", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.PSI(_FuPSI)}
        Dim Sa As New Stress(Source, Html.Subscript("S", "a"), "Allowable Tensile Stress", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.PSI(_SaPSi)}
        Return AllowLocalStressASME(Source, Fy, Fu, Sa)
    End Function
    ''' <summary>
    ''' When Fy/Fu is above 0.7 the result is 3•Sa outright. Otherwise it is the larger of 3•Sa and
    ''' 2•Fy, with a tie going to 2•Fy. For example, Fy=36 and Fu=58 ksi give 0.62; with Sa=20 ksi
    ''' the choice is between 60 and 72, so 72 ksi is returned.
    ''' </summary>
    Public Function AllowLocalStressASME(ByVal Source As Object, ByVal Fy As Stress, ByVal Fu As Stress, ByVal Sa As Stress) As Units.Stress
        'Determine the allowable stress


        'Category: primary membrane stress
        '------------------------
        If (Fy.KSI / Fu.KSI > 0.7) Then
            AllowLocalStressASME = New Stress(Source, SallowStr, $"Allowable Local Stress: 3•{Sa} {Html.Subscript(Reference)}", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.KSI(3 * Sa.KSI)}
        Else
            Dim _3Sallow As Double = 3 * Sa.KSI
            Dim _2Fy As Double = 2 * Fy.KSI
            If _3Sallow > _2Fy Then
                AllowLocalStressASME = New Stress(Source, SallowStr, $"Allowable Local Stress: 3•{Sa} {Html.Subscript(Reference)}", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.KSI(3 * Sa.KSI)}
            Else
                AllowLocalStressASME = New Stress(Source, SallowStr, $"Allowable Local Stress: 2•{Fy} {Html.Subscript(Reference)}", Nothing, Sign.Signed, "AllowLocalStressASME") With {.SetDefaultValue = Stress.From.KSI(2 * Fy.KSI)}
            End If
        End If
    End Function
    ''' <summary>
    ''' Uses the same selection as the ASME version, but every candidate is divided by Nd, which
    ''' leaves the comparison unchanged for positive Nd. With Fy=36, Fu=58, Sa=20 and Nd=2 the
    ''' result is 72/2 = 36 ksi.
    ''' </summary>
    Public Function AllowLocalStressBTH(ByVal Source As Object, ByVal Fy As Stress, ByVal Fu As Stress, ByVal Sa As Stress, ByVal Nd As Dimensionless) As Stress
        'allowable stress
        If (Fy.KSI / Fu.KSI > 0.7) Then
            AllowLocalStressBTH = New Stress(Source, SallowStr, $"Allow Local Stress: 3•{Sa}/{Nd}", Nothing, Sign.Signed, "AllowLocalStressBTH") With {.SetDefaultValue = Stress.From.KSI(3 * Sa.KSI / Nd.Value)}
        Else
            Dim _3Sallow As Double = 3 * Sa.KSI / Nd.Value
            Dim _2Fy As Double = 2 * Fy.KSI / Nd.Value
            If _3Sallow > _2Fy Then
                AllowLocalStressBTH = New Stress(Source, SallowStr, $"Allow Local Stress: 3•{Sa}/{Nd}", Nothing, Sign.Signed, "AllowLocalStressBTH") With {.SetDefaultValue = Stress.From.KSI(3 * Sa.KSI / Nd.Value)}
            Else
                Return New Stress(Source, SallowStr, $"Allow Local Stress: 2•{Fy}/{Nd}", Nothing, Sign.Signed, "AllowLocalStressBTH") With {.SetDefaultValue = Stress.From.KSI(2 * Fy.KSI / Nd.Value)}
            End If
        End If
    End Function

End Module
