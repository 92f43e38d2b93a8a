' Supplies NBCC 2010 load combinations for a stack whose stress checks come from the inherited
' ASME STS-1-2016 class, by overriding StdLoadCombinations to fill a caller's
' ClsLoadCombo_Collection. The method picks a stress factor from the wind load basis, then appends
' seven strength combinations, one wind deflection combination and, when a seismic code is active,
' two seismic ones, writing explanatory lines into Combos.Description as it goes. StressFac is
' reassigned between these groups, so each group depends on the value the previous step left. A
' disclaimer is added once at the end if either branch flagged loads taken from another code.
Imports System.Math
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicFunc
Imports ZalsaDex.PublicUnits


<Serializable()> _
Public Class ClsStress_NBCC10
    Inherits ClsStress_STS16
    ''' <summary>
    ''' Instance initializers run in declaration order, so this text is already set when the TitleUI
    ''' initializer below reads Title for its value and its Description.
    ''' </summary>
    Public Overrides Property Title As String = "Standard: ASME STS-1-2016 w/ NBCC 2010 Load Combos"
    Public Overrides Property TitleUI As New UIEntry(Me, "Title", UITypes.Title, Unit.String, Title,
        "ASME STS-1-2016 'Steel Stack Design' w/ NBCC 2010 Load Combinations") With {.Description = Title}

    Public Sub New()
        Code_Stress = "NBCC10"
        Header = "Stress NBCC 2010"
    End Sub

    ''' <summary>
    ''' Shadows, not Overrides: this typed copy is returned only through a ClsStress_NBCC10
    ''' reference, while a call through a base-typed variable runs the base Clone. CloneBase
    ''' receives an instance whose constructor has already set Code_Stress and Header.
    ''' </summary>
    Public Shadows Function Clone() As ClsStress_NBCC10
        Dim NewStress = New ClsStress_NBCC10
        CloneBase(NewStress)
        Return NewStress
    End Function

    Public Overrides Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, IsGuyed As Boolean, IsHot As Boolean)
        Dim AddDisclaimer As Boolean = False
        Dim StressFac As Double

        Combos.Automatic = True
        Combos.Description.Add("Wind Combinations:")

        ' When WindConversion.ASD is True, StressFac stays 1 and Combos.ASD is set to False;
        ' otherwise StressFac is 1 / 1.5 = 2/3 ≈ 0.667. Combos.ASD is written only in the first
        ' branch.
        If Codes().WindConversion.ASD = True Then
            Combos.ASD = False ' false because NBCC is an LRFD basis
            StressFac = 1

            With Combos.Description
                ' Only the Code_Wind_NBCC10 wind code counts as native here; any other wind code
                ' on this branch sets AddDisclaimer.
                If Codes().Code_Wind = "Code_Wind_NBCC10" Then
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
        ' This is the only case built with AddStandard, which is not given IsGuyed, so when
        ' IsGuyed is True the guy pretension enters through the AddGuyPT factor of 1 in this set.
        LoadSet.AddDead(1.4)
        If IsGuyed Then LoadSet.AddGuyPT(1)
        Combos.AddStandard("1.4 * D", True, False, True, StressFac, LoadSet)

        ' The six cases that follow pair D of 1.25 or 0.9 with L/W factors of 1.5/0.4, 0.5/0.4 and
        ' 0.5/1.4, each in its own new collection and all using the StressFac chosen above.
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
        ' Labels are literal text, so a changed factor needs its label edited by hand.
        Combos.AddGuyorSelf("1.25*D+0.5L+1.4W", True, False, StressFac, LoadSet, IsGuyed)

        LoadSet = New ClsLoadFac_Collection
        LoadSet.AddDead(0.9)
        LoadSet.AddLive(0.5)
        LoadSet.AddWind(1.4)
        Combos.AddGuyorSelf("0.9*D+0.5*L+1.4*W", True, False, StressFac, LoadSet, IsGuyed)

        ' Deflection
        ' the book says deflection check is 1.0*D+1.0W, but that ignores the needs to use Iw=0.75 per 4.1.7.3.  When a user chooses to use an importance
        ' factor for stress design, which is the same wind loads for deflection, then you have to describe to the user how they should manually change 
        ' the load factor to achieve Iw = 0.75.
        StressFac = 1
        Dim ConceptImportance As Double = Codes().Wind_NBCC10.Importance.Places3
        ' Makes the deflection case act as if Iw were 0.75: Iw = 1.15 gives 0.75 / 1.15 ≈ 0.652,
        ' shown as 0.652 by the 0.0## format, and Iw = 1.0 gives 0.75.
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
        ' The flag pair is False, True, the reverse of every strength case and the same as the
        ' D+0.67E seismic case; StressFac is 1 here.
        Combos.AddGuyorSelf("D+W", False, True, StressFac, DxLoadSet, IsGuyed) ' not guyed

        If Codes().Code_Seismic <> "Code_Seismic_None" Then
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")

            ' StressFac still holds 1 from the deflection step, and only the ASD basis changes it,
            ' to 1.5; moving the deflection block after this switch would leave the other bases
            ' with the wind value, 1 or 2/3.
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
                    ' Any non-ASD seismic code other than Code_Seismic_NBCC10 sets AddDisclaimer.
                    If Codes().Code_Seismic = "Code_Seismic_NBCC10" Then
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
            ' The 2010 seismic strength case adds 0.5L.
            LoadSet.AddLive(0.5)
            Combos.AddGuyorSelf("D+E+0.5L", True, False, StressFac, LoadSet, IsGuyed)

            LoadSet = New ClsLoadFac_Collection
            LoadSet.AddDead(1.0)
            LoadSet.AddSeismic(2 / 3)
            ' Scales E by 2/3 ≈ 0.667 and passes a fixed stress factor of 1.0, so the basis switch
            ' above has no effect on this case.
            Combos.AddGuyorSelf("D+0.67E", False, True, 1.0, LoadSet, IsGuyed)
        End If
        If AddDisclaimer Then Combos.AddDisclaimer()
    End Sub

End Class
