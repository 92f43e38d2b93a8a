''' <summary>
''' Sets up stress checking to ASME STS-1-2021 on top of ClsStress_STS16, with its own title fields
''' and constructor defaults, and builds that standard's default load combinations. The constructor
''' sets the code identifiers and calls Defaults() before overriding one factor. Clone makes a fresh
''' instance and fills it through CloneBase. StdLoadCombinations writes description lines and wind,
''' seismic and vortex combinations into the caller's collection. Each combination is a new
''' ClsLoadFac_Collection passed to AddGuyorSelf with a stress factor, and the guyed flag is passed
''' on unchanged.
''' </summary>
<Serializable()> Public Class ClsStress_STS21
    Inherits ClsStress_STS16
    Private _Title As String
    Private _TitleUI As UIEntry
    Public Overrides Property Title() As String
        Get
            Return _Title
        End Get
        Set(ByVal value As String)
            _Title = value
        End Set
    End Property

    Public Overrides Property TitleUI() As UIEntry
        Get
            Return _TitleUI
        End Get
        Set(ByVal value As UIEntry)
            _TitleUI = value
        End Set
    End Property

    Sub New()

        Title = "Standard: ASME STS-1-2021"
        ' TitleUI is built from Title, so Title must be assigned first or the UI entry would carry
        ' the old value.
        TitleUI = New UIEntry(Me, "Title", UITypes.Title, Unit.String, Title, "ASME STS-1-2021 'Steel Stack Design'") With {.Description = Title}

        Code_Stress = "STS21"
        Defaults() ' 8 th edition
        Header = "Stress ASME STS-1-2021"
        CodeDesc = "ASME STS-1-2021"

        ' Assigned after Defaults() so that any value Defaults gives this factor is replaced by
        ' 0.6.
        StaticRingQzFactor.Value = 0.6#
    End Sub

    Public Function Clone() As ClsStress_STS21
        ' need cloud function since Clone() not working 
        Dim R = New ClsStress_STS21

        ' R starts from constructor defaults, and CloneBase then fills it from this instance, so
        ' the copy comes back typed as ClsStress_STS21.
        CloneBase(R)

        Return R
    End Function


    Public Overrides Sub StdLoadCombinations(ByRef Combos As ClsLoadCombo_Collection, ByVal IsGuyed As Boolean, ByVal IsHot As Boolean)

        Dim OKSTS16 As Boolean = True

        '13.2.1 and 8.5.1
        '
        ' Old code used Allowable stress design and so don't need to multiply by 0.6 in load combos
        ' New code uses stength and so need 0.6 in load combos. Stress factors unchanged

        '############### Wind Combinations ############################
        Dim DisableSTS As Boolean
        ' The ASCE 7-16 disable flag is read only when the standard is STS21 or the wind code is
        ' ASCE 7-16. Otherwise DisableSTS is forced True, so the ASD wind branch falls back to
        ' ASCE 7-05 combinations.
        If Codes.Code_Standard = "Code_Std_STS21" Or Codes.Code_Wind = "Code_Wind_ASCE716" Then   ' can always dis-regard STS-1-2021
            DisableSTS = Codes.Wind_ASCE716.Disable_STS_Wind
        Else
            DisableSTS = True
        End If

        ' Marks the collection as ASD and automatically generated before any combinations are
        ' added.
        Combos.ASD = True
        Combos.Automatic = True

        Dim Sfact As Double
        Dim Doparasep As Boolean = False


        Dim Lf As ClsLoadFac_Collection


        ' This stress factor of 1.5 is shared by all wind and seismic combinations. Only the
        ' vortex section assigns a new value.
        Sfact = 1.5
        Combos.Description.Add("Wind Combinations:")
        ' When WindConversion.ASD is False, three combinations are added, each with stress factor
        ' 1.5: D+L, 0.6D+0.6W and D+0.6W.
        Select Case Codes.WindConversion.ASD
            Case False
                Combos.Description.Add("  Load Combinations per ASME STS-1-2021 Para 4.3.9")

                Lf = New ClsLoadFac_Collection
                Lf.AddDead(1.0#)
                Lf.AddLive(1.0#)
                Combos.AddGuyorSelf("D+L", True, True, Sfact, Lf, IsGuyed)

                Lf = New ClsLoadFac_Collection
                Lf.AddDead(0.6#)
                Lf.AddWind(0.6#)
                Combos.AddGuyorSelf("0.6D+0.6W", True, True, Sfact, Lf, IsGuyed)

                Lf = New ClsLoadFac_Collection
                Lf.AddDead(1.0#)
                Lf.AddWind(0.6#)
                Combos.AddGuyorSelf("D+0.6W", True, True, Sfact, Lf, IsGuyed)

                Doparasep = False

            ' OKSTS16 is always True, so this branch runs exactly when WindConversion.ASD is True
            ' and uses unreduced wind factors of 1.0.
            Case OKSTS16  'Cell 137 Comment 'next sheet
                If DisableSTS = False Then   ' can always dis-regard STS-1-2016
                    Combos.Description.Add("  Based upon ASME STS-1-2016 Table 4.4.6-1 (Old STS used ASD wind)")
                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddWind(1.0#)
                    Combos.AddGuyorSelf("D+W", True, True, Sfact, Lf, IsGuyed)

                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddWind(1.0#)
                    Lf.AddLive(1.0#)
                    Combos.AddGuyorSelf("D+L+W", True, True, Sfact, Lf, IsGuyed)
                Else
                    Combos.Description.Add("  STS-1 is disabled and so apply wind combos per ASCE 7-05")
                    Dim W05 As New ClsWind_ASCE705
                    ' The ASCE 7-05 wind class adds its combinations straight into the same
                    ' Combos, with the same stress factor and guyed flag.
                    W05.StdWindCombinations(Combos, True, Sfact, IsGuyed)
                End If
        End Select

        '############### Seismic Combinations ############################
        '

        If Codes.Code_Seismic <> "Code_Seismic_None" Then
            ' Four combinations cross dead factors of 0.6 and 1.0 with vertical seismic at +0.7
            ' and -0.7. This covers both senses of vertical acceleration, while horizontal seismic
            ' stays at 0.7.
            Combos.Description.Add("")
            Combos.Description.Add("Seismic Combinations:")
            Lf = New ClsLoadFac_Collection

            Lf.AddDead(0.6#)
            Lf.AddSeismic(0.7#)
            Lf.AddSeismicVer(0.7#)
            Combos.AddGuyorSelf("0.6D+0.7(Eh+Ev)", True, True, Sfact, Lf, IsGuyed)

            Lf = New ClsLoadFac_Collection
            Lf.AddDead(0.6#)
            Lf.AddSeismic(0.7#)
            Lf.AddSeismicVer(-0.7#)
            Combos.AddGuyorSelf("0.6D+0.7(Eh-Ev)", True, True, Sfact, Lf, IsGuyed)

            Lf = New ClsLoadFac_Collection
            Lf.AddDead(1.0#)
            Lf.AddSeismic(0.7#)
            Lf.AddSeismicVer(0.7#)
            Combos.AddGuyorSelf("D+0.7(Eh+Ev)", True, True, Sfact, Lf, IsGuyed)

            Lf = New ClsLoadFac_Collection
            Lf.AddDead(1.0#)
            Lf.AddSeismic(0.7#)
            Lf.AddSeismicVer(-0.7#)
            Combos.AddGuyorSelf("D+0.7(Eh-Ev)", True, True, Sfact, Lf, IsGuyed)

        End If

        '############### Vortex Combinations ############################
        '
        ' 7th removed Vortex from combinations

        If Codes.Code_Vortex <> "Code_Vortex_Disable" And StackSys.DampCriteria.Vortex_Device <> "Helical Strakes" And Codes.CurrentVortex.Disable_Vortex = False Then

            ' This section is reached only when the vortex code is not disabled, the vortex device
            ' is not "Helical Strakes" and the current vortex disable flag is False.
            Combos.Description.Add("")
            Combos.Description.Add("Vortex Combinations:")

            Select Case Codes.CurrentVortex.DescriptionBasis
                Case "ASD"
                    Combos.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.5")
                    ' An "ASD" basis gives stress factor 1.5, and any other basis string gives
                    ' 1.0. The load factors are the same in both cases.
                    Sfact = 1.5#

                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddVortex(1.0#)
                    ' The third argument is False here, while every wind and seismic combination
                    ' passes True.
                    Combos.AddGuyorSelf("D+V", True, False, Sfact, Lf, IsGuyed)

                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddVortex(1.0#)
                    Lf.AddLive(1.0#)
                    Combos.AddGuyorSelf("D+L+V", True, False, Sfact, Lf, IsGuyed)
                Case Else
                    Combos.Description.Add(" Since Vortex Loads are based upon ASD we use load factors of 1 and Stress Factor of 1.0")
                    Sfact = 1.0#

                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddVortex(1.0#)
                    Combos.AddGuyorSelf("D+V", True, False, Sfact, Lf, IsGuyed)

                    Lf = New ClsLoadFac_Collection
                    Lf.AddDead(1.0#)
                    Lf.AddVortex(1.0#)
                    Lf.AddLive(1.0#)
                    Combos.AddGuyorSelf("D+L+V", True, False, Sfact, Lf, IsGuyed)
            End Select

        End If

        ' The disclaimer is appended only when Doparasep is True.
        If Doparasep Then Combos.AddDisclaimer()

    End Sub

End Class
