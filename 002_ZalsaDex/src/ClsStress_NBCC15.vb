' Supplies NBCC 2015 load combinations for a stack checked under the inherited ASME STS-1-2016
' stress class, by overriding StdLoadCombinations to append to a caller's ClsLoadCombo_Collection.
' A stress factor is first chosen from the wind load basis, then seven strength combinations, one
' deflection combination scaled by the user's wind importance factor and, unless the seismic code
' is the none entry, two seismic combinations are added. Each step also writes explanatory lines
' into Combos.Description. The single StressFac variable carries from one group to the next, and a
' disclaimer is appended at the end if the wind or seismic branch set the flag.
Imports System.Math
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicFunc
Imports ZalsaDex.PublicUnits


<Serializable()> _
Public Class ClsStress_NBCC15
    Inherits ClsStress_STS16
    ''' <summary>
    ''' The TitleUI initializer below reads this value, and it is already set because instance
    ''' initializers run in declaration order.
    ''' </summary>
    Public Overrides Property Title As String = "ASME STS-1-2016 w/ NBCC 2015 Load Combos"
    Public Overrides Property TitleUI As New UIEntry(Me, "Title", UITypes.Title, Unit.String, Title,
        "ASME STS-1-2016 'Steel Stack Design' w/ NBCC 2015 Load Combinations") With {.Description = Title}

    Public Sub New()
        Code_Stress = "NBCC15"
        Header = "Stress NBCC 2015"
    End Sub

    ''' <summary>
    ''' Because this Shadows the base Clone, only callers holding a ClsStress_NBCC15 reference get
    ''' this typed copy; the fresh instance already carries the NBCC15 code and header from its
    ''' constructor before CloneBase gets it.
    ''' </summary>
    Public Shadows Function Clone() As ClsStress_NBCC15
        Dim NewStress = New ClsStress_NBCC15
        CloneBase(NewStress)
        Return NewStress
    End Function

    Public Overrides Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean, IsHot As Boolean)
        Dim AddDisclaimer As Boolean = False
        Dim StressFac As Double

        Combos.Automatic = True
        Combos.Description.Add("Wind Combinations:")

        ' A True ASD flag keeps StressFac at 1 and sets Combos.ASD to False; a False flag gives
        ' StressFac = 1 / 1.5 ≈ 0.667 and leaves Combos.ASD as it was.
        If Codes().WindConversion.ASD = True Then
            Combos.ASD = False ' false because NBCC is an LRFD basis
            StressFac = 1

            With Combos.Description
                ' A wind code other than Code_Wind_NBCC15 on this branch sets AddDisclaimer.
                If Codes().Code_Wind = "Code_Wind_NBCC15" Then
                    .Add("  Load combinations are determined per NBCC, which assumes a Limit States Analysis.")
                    .Add("  Since STS is being used for the stress analysis and it assumes an ASD analysis,")
                    .Add("  we use a lower Stress Factor of 1 to correlate the limit states load ")
                    .Add("  combinations to the ASD stress basis.")
                Else
                    .Add("  Wind loads are based upon service loads (ASD) and NBCC is based upon")
                    .Add("  the wind loads being service laods ASD.  Apply load combinations per NBCC.")
                    AddDisclaimer = True
                End If
            End With
        Else
            StressFac = 2 / 3
            With Combos.Description
                .Add("  Wind loads are based upon Ultimate loads, and NBCC assumes that the wind loads")
                .Add("  are per NBCC, which are based upon ASD.  Since Ultimate loads are generally ")
                .Add("  1.5 times higher, this inconsistency is handled by using a stress factor ")
                .Add("  of 1 / 1.5 = 0.67")
            End With
        End If

        'load combinations
        Dim LoadSet As New ClsLoadFac_Collection
        LoadSet.AddDead(1.4)
        ' AddStandard is not given IsGuyed, so the guy pretension factor of 1 in this set is how a
        ' guyed stack's pretension reaches the dead-load-only case.
        If IsGuyed Then LoadSet.AddGuyPT(1)
        Combos.AddStandard("1.4 * D", True, False, True, StressFac, LoadSet)

        ' The following six strength cases use D of 1.25 or 0.9 with L/W of 1.5/0.4, 0.5/0.4 and
        ' 0.5/1.4, each in a new collection with the shared StressFac.
        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(1.25)
        LoadSet.AddLive(1.5)
        LoadSet.AddWind(0.4)
        Combos.AddGuyorSelf("1.25*D+1.5L+0.4W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(0.9)
        LoadSet.AddLive(1.5)
        LoadSet.AddWind(0.4)
        Combos.AddGuyorSelf("0.9*D+1.5*L+0.4*W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(1.25)
        LoadSet.AddLive(0.5)
        LoadSet.AddWind(0.4)
        Combos.AddGuyorSelf("1.25*D+0.5L+0.4W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(0.9)
        LoadSet.AddLive(0.5)
        LoadSet.AddWind(0.4)
        Combos.AddGuyorSelf("0.9*D+0.5*L+0.4*W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(1.25)
        LoadSet.AddLive(0.5)
        LoadSet.AddWind(1.4)
        ' The label strings are not derived from the factors, so both must be kept in step.
        Combos.AddGuyorSelf("1.25*D+0.5L+1.4W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(0.9)
        LoadSet.AddLive(0.5)
        LoadSet.AddWind(1.4)
        Combos.AddGuyorSelf("0.9*D+0.5*L+1.4*W", True, False, StressFac, LoadSet, IsGuyed)

        ' Deflection
        ' The book says deflection check is 1.0*D+1.0W, but that ignores the needs to use Iw=0.75 per 4.1.7.3.  When a user chooses to use an importance
        ' factor for stress design, which is the same wind loads for deflection, then you have to describe to the user how they should manually change 
        ' the load factor to achieve Iw = 0.75.
        StressFac = 1
        Dim ConceptImportance As Double = Codes().Wind_NBCC15.Importance.Places3
        ' Scales wind to the effect of Iw = 0.75: for Iw = 1.15 the factor is 0.75 / 1.15 ≈ 0.652;
        ' for Iw = 0.8 it is 0.938.
        Dim WindFactor = 0.75 / ConceptImportance
        With Combos.Description
            .Add("")
            .Add("Deflection Checks:")
            .Add("The user specified Iw = " & ConceptImportance.ToString & ", but NBCC Table 4.1.7.3 indicates that Iw of 0.75")
            .Add("should be used for deflection checks.  Since the same wind loads used for stress are being considered")
            .Add("in the deflection load combinations, we must adjust the factor to achieve the same effect as Iw=0.75.")
            .Add("The factor used for wind in deflection case will be 0.75 / " & ConceptImportance.ToString & " = " & Format(WindFactor, "0.0##"))
        End With

        Dim DxLoadSet = New ClsLoadFac_Collection
        DxLoadSet.AddDead(1.0)
        DxLoadSet.AddWind(WindFactor)
        ' Uses False, True where the strength cases pass True, False, matching the D+0.67E case,
        ' with StressFac reset to 1.
        Combos.AddGuyorSelf("D+W", False, True, StressFac, DxLoadSet, IsGuyed) ' not guyed

        If Codes().Code_Seismic <> "Code_Seismic_None" Then
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")

            ' The Case Else path relies on StressFac still being 1 from the deflection step; only
            ' an ASD basis sets it to 1.5.
            Select Case Codes().SeismicDescriptions.Basis ' I moved this code into UserSeismic so we can recommend to user a different code than they may be using.
                Case "ASD"
                    StressFac = 1.5
                    With Combos.Description
                        .Add(" Seismic loads have been applied which are service (ASD) loads, and NBCC")
                        .Add("  is based upon Ultimate loads.  Since ultimate loads are generally 1.5 ")
                        .Add("  times higher than service loads,  the Stress Factor is multiplied by 1.5")
                        .Add("  to account for the inconsistency:  SF = " & StressFac.ToString)
                    End With
                Case Else
                    ' A non-ASD seismic code other than Code_Seismic_NBCC15 sets AddDisclaimer.
                    If Codes().Code_Seismic = "Code_Seismic_NBCC15" Then
                        With Combos.Description
                            .Add("  The load combinations are applied per NBCC")
                        End With
                    Else
                        With Combos.Description
                            .Add("  The seismic loads are Ultimate loads, which is consistent with the")
                            .Add("  NBCC seismic loading which is also ultimate.  Therefore, the load ")
                            .Add("  combinations are applied per NBCC")
                        End With
                        AddDisclaimer = True
                    End If
            End Select
            LoadSet = New ClsLoadFac_Collection
            LoadSet.AddDead(1.0)
            LoadSet.AddSeismic(1.0)
            LoadSet.AddLive(0.5)
            Combos.AddGuyorSelf("D+E+0.5L", True, False, StressFac, LoadSet, IsGuyed)

            LoadSet = New ClsLoadFac_Collection
            LoadSet.AddDead(1.0)
            LoadSet.AddSeismic(2 / 3)
            ' E is scaled by 2/3 ≈ 0.667 with a fixed stress factor of 1.0, independent of the
            ' seismic basis.
            Combos.AddGuyorSelf("D+0.67E", False, True, 1.0, LoadSet, IsGuyed)
        End If
        ' Added once, whether the wind branch, the seismic branch or both raised the flag.
        If AddDisclaimer Then Combos.AddDisclaimer()
    End Sub

End Class
