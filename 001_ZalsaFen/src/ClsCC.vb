' Models one components-and-cladding entry: its width, span, zone and elevation, and the wind
' coefficients and pressures derived from them. Every calculation reads the global ASCE object,
' and the Part accessors pick out the analysis part for each method. PGeneric dispatches on the CC
' basis setting (with canopy and global-overhang cases checked first), passes the part's pressure
' through PminCheck, and Puplift/Pdown expose the results. Zones ending in "_P" take a separate
' parapet path through P1–P4, the net pressures and the GCp2Dictionary that GCp2Values rebuilds on
' each read. Assigning Zone runs Validate, which flags bad zones and raises the change
' notifications the UI relies on.
Imports ZalsaDex
Imports ZalsaDex.Units
Imports System.Windows.Media

''' <summary>
''' Width, Span, Area, Area_Override, Description and DisableValidation are not declared in this
''' class, but the class uses them throughout for area, labels and validation control.
''' </summary>
<Serializable>
Public Class ClsCC
    Inherits ClsCCEntryBase
    Implements IUserInput

#Region "Entries"

    ''' <summary>
    ''' Finds the collection that holds this entry. The result can be Nothing, so callers go through
    ''' ?. or HasItems before using it.
    ''' </summary>
    Private Function CC_Collection() As ClsCC_Collection
        Return Parents.GetParent(Of ClsCC_Collection)(Me)
    End Function

    ''' <summary>
    ''' Written out by FileIO. The two-argument-string constructor sets it to False, and nothing
    ''' else in this class reads it.
    ''' </summary>
    Public Property IsElev As Boolean

#Region "Availability of Parts"

    ''' <summary>
    ''' Each Part accessor null-propagates through ASCE, Standard and CCAnalysis, so it returns
    ''' Nothing whenever any link is missing. Callers therefore use ?., and a missing part makes the
    ''' whole call chain yield Nothing.
    ''' </summary>
    Private ReadOnly Property Part1 As ICC_LowRise
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCLowRise
        End Get
    End Property

    Private ReadOnly Property Part2 As ICC_LowRiseSimplified
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCLowRiseSimplified
        End Get
    End Property

    Private ReadOnly Property Part3 As ICC_HiRise
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCHiRise
        End Get
    End Property

    Private ReadOnly Property Part3a As ICC_HiRiseSpecial
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCHiRiseSpecial
        End Get
    End Property

    Private ReadOnly Property Part4 As ICC_HiRiseSimplified
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCHiRiseSimplified
        End Get
    End Property

    Private ReadOnly Property Part5 As ICC_Open
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCOpen
        End Get
    End Property

    Private ReadOnly Property Part6 As ICC_Appurtenance
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCAppurtenance
        End Get
    End Property

    ''' <summary>
    ''' Uses the same interface as Part6 but returns the canopy-alternate implementation rather than
    ''' the appurtenance one.
    ''' </summary>
    Private ReadOnly Property Part4a As ICC_Appurtenance
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCCanopyAlternate
        End Get
    End Property

    Private ReadOnly Property Part7 As ICC_Other
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCOther
        End Get
    End Property

#End Region

#Region "General"

    ''' <summary>
    ''' Precedence matters: parapet zones are checked first, then the hi-rise simplified basis, then
    ''' bin floors, and only then the basis switch. A parapet entry under a hi-rise simplified basis
    ''' therefore still gets the parapet reference.
    ''' </summary>
    Public ReadOnly Property Reference As String
        Get
            If IsParapet() Then
                Return ReferenceParapet()
            ElseIf CCBasis() = CCBases.HiRiseSimplified Then
                Return Part4?.Reference()
            ElseIf IsBin() AndAlso CCBinSurface = CCBinSurfaces.Floor Then
                Return Ref.Ch30.Bin.Floor
            End If
            Select Case CCBasis()

                Case CCBases.LowRiseSimplified
                    Return Part2?.Figure()

                Case CCBases.HiRiseSimplified
                    Return Part4?.Reference()

                Case CCBases.Open
                    Return Part5?.Reference()

                Case CCBases.FBC17
                    Return FBC17.ReferenceTable

                Case Else
                    If CCFigure IsNot Nothing Then
                        ' The figure's reference for the zone gets a trailing "*" when the wall
                        ' reduction applies. For example, a reference "R" becomes "R*";
                        ' ReferenceCheckOut removes the marker again.
                        Return $"{CCFigure.GetReference(Zone)}{If(IsWallReduction(), "*", "")}"
                    Else
                        Return ""
                    End If
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Binds by name to Reference, so the displayed text is recomputed from the current zone and
    ''' basis rather than stored.
    ''' </summary>
    Public Property ReferenceUI As New UIString(Me, NameOf(Reference), NameOf(Reference), "Reference where pressure was obtained.", NameOf(ReferenceUI)) With {
       .Description = "Applicable Reference from Standard",
       .TextAlignment = TextAlignment.Left
   }

    ''' <summary>
    ''' Returns Reference in a form suitable for output: Nothing or blank becomes "", and every
    ''' wall-reduction asterisk is removed.
    ''' </summary>
    Public Function ReferenceCheckOut() As String
        Dim Ref_String As String = Reference

        If Ref_String Is Nothing OrElse ValretroFunctions.IsBlank(Ref_String) Then
            Ref_String = ""
        End If

        If Ref_String.Contains("*") Then
            Ref_String = Ref_String.Replace("*", "")
        End If

        Return Ref_String

    End Function

    ''' <summary>
    ''' Under Ch 30 Pt 4 the reference comes straight from Part4. Otherwise it joins the wall and
    ''' roof parapet figure references as "wall/roof", and it returns "" when either figure is
    ''' missing.
    ''' </summary>
    Private Function ReferenceParapet() As String
        If IsParapetCh30Pt4() Then
            Return Part4.Reference()
        End If

        ' CCFigureParapet appends "_P". Zone "4_P" therefore gives wall zone "4" and looks up
        ' figure "4_P", while the roof zone chosen by ParapetRoofZone (say "2e") looks up "2e_P".
        Dim wallFigure As CCFigureBase = CCFigureParapet(ParapetWallZone)
        Dim roofFigure As CCFigureBase = CCFigureParapet(ParapetRoofZone)

        If wallFigure IsNot Nothing AndAlso roofFigure IsNot Nothing Then
            Return $"{wallFigure.Reference}/{roofFigure.Reference}"
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Figure for the current zone. It is Nothing when the analysis is unavailable or has no figure
    ''' for that zone, and callers fall back to 0 or "" in that case.
    ''' </summary>
    Private ReadOnly Property CCFigure As CCFigureBase
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure(Zone)
        End Get
    End Property

    Private ReadOnly Property CCFigureParapet(ParapetZone As String) As CCFigureBase
        Get
            Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure($"{ParapetZone}_P")
        End Get
    End Property

    Private Function CCBasis() As CCBases
        Return MainMenuGlobal.ASCE?.CCSettings?.CCBasis
    End Function

    ''' <summary>
    ''' Moves the figure's a dimension for this zone onto this entry under the name "a". When no
    ''' figure exists, it returns a fresh empty Length so that bindings always receive an object.
    ''' </summary>
    Public ReadOnly Property a As Length
        Get
            Return If(CCFigure?.a(Zone).MoveTo(Me, NameOf(a)), New Length(Me, NameOf(a)))
        End Get
    End Property

    ''' <summary>
    ''' Builds the internal coefficient from Standard.GCpi with a ± default and two decimal places.
    ''' It returns Nothing when the standard provides none, unlike GCpitu and GCpitd, which return
    ''' 0.
    ''' </summary>
    Public ReadOnly Property GCpi As Dimensionless
        Get
            Dim GCpi_Value = MainMenuGlobal.ASCE?.Standard?.GCpi(False, True)
            If GCpi_Value Is Nothing Then Return Nothing
            Dim temp = New Dimensionless(Me, GCpi_Value.Parameter, GCpi_Value.Description, Nothing, PublicConst.Sign.None, NameOf(GCpi)) With {
                            .SetDefaultValue = Dimensionless.From.Places2(GCpi_Value.Value),
                            .SetDefaultPlusOrMinus = True
            }
            ' The "+" is removed from the description because the value is flagged as
            ' plus-or-minus.
            temp.Description = temp.Description.Replace("+", "")
            ' When the parent collection is missing, the ?. yields Nothing, which If treats as
            ' False, so the coefficient is kept.
            If CC_Collection()?.UseGCpiZero() Then temp.Places2.Value = 0
            Return temp
        End Get
    End Property

    Public ReadOnly Property GCpitu As Dimensionless
        Get
            ' Tornado internal coefficient for the upward case: the first argument is True here
            ' and False in GCpitd. When the standard has no value, it falls back to a plain 0.
            Dim GCpi_Value = MainMenuGlobal.ASCE?.Standard?.GCpit(True, True)
            If GCpi_Value Is Nothing Then Return Dimensionless.From.Places2(0)
            Dim temp = New Dimensionless(Me, GCpi_Value.Parameter, GCpi_Value.Description, Nothing, PublicConst.Sign.None, NameOf(GCpitu)) With {
                            .SetDefaultValue = Dimensionless.From.Places2(GCpi_Value.Value),
                            .SetDefaultPlaces2 = True
            }
            If CC_Collection()?.UseGCpiZero() Then temp.Places2.Value = 0
            Return temp
        End Get
    End Property

    Public ReadOnly Property GCpitd As Dimensionless
        Get
            Dim GCpi_Value = MainMenuGlobal.ASCE?.Standard?.GCpit(False, True)
            If GCpi_Value Is Nothing Then Return Dimensionless.From.Places2(0)
            Dim temp = New Dimensionless(Me, GCpi_Value.Parameter, GCpi_Value.Description, Nothing, PublicConst.Sign.None, NameOf(GCpitd)) With {
                            .SetDefaultValue = Dimensionless.From.Places2(GCpi_Value.Value),
                            .SetDefaultPlaces2 = True
            }
            If CC_Collection()?.UseGCpiZero() Then temp.Places2.Value = 0
            Return temp
        End Get
    End Property

    ''' <summary>
    ''' Parapet coefficient from the building, copied onto this entry under the name GCpip; the sign
    ''' choice is passed straight through.
    ''' </summary>
    Public ReadOnly Property GCpip(UsePositiveGCpip As Boolean) As Dimensionless
        Get
            Return MainMenuGlobal.ASCE?.Building?.Parapet?.GCpip(UsePositiveGCpip).CopyTo(Me, NameOf(GCpip))
        End Get
    End Property

#End Region

#Region "Wind Pressure"

    ''' <summary>
    ''' Wraps Part3's qi(True) value, in psf, as a WindPress owned by this entry. It returns an
    ''' empty WindPress when there is no ASCE object.
    ''' </summary>
    Public ReadOnly Property qid As WindPress
        Get
            Dim qh_parameter = Part3?.qi(True)
            If MainMenuGlobal.ASCE IsNot Nothing Then
                Dim tempVal = New WindPress(Me, qh_parameter.Parameter, qh_parameter.Description, Nothing, PublicConst.Sign.None, NameOf(qid)) With {.SetDefaultPsfKPa = True}
                tempVal.SetDefaultValue = WindPress.From.Psf(qh_parameter.Value)
                Return tempVal
            Else
                Return New WindPress
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same as qid but takes qi(False).
    ''' </summary>
    Public ReadOnly Property qiu As WindPress
        Get
            Try
                Dim qh_parameter = Part3?.qi(False)
                If MainMenuGlobal.ASCE IsNot Nothing Then
                    Dim tempVal = New WindPress(Me, qh_parameter.Parameter, qh_parameter.Description, Nothing, PublicConst.Sign.None, NameOf(qiu))
                    tempVal.SetDefaultPsfKPa = True
                    tempVal.SetDefaultValue = WindPress.From.Psf(qh_parameter.Value)
                    Return tempVal
                Else
                    Return New WindPress()
                End If
            Catch ex As Exception
                Throw
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The base value is computed lazily by the lambda for whichever entry owns the property, using
    ''' that entry's Elevation in feet. A change to Elevation is therefore picked up on the next
    ''' read.
    ''' </summary>
    Public ReadOnly Property qz As WindPress = New WindPress(Me, Html.Subscript("q", "z"), "Wind Pressure @ Elevation", "", PublicConst.Sign.None, NameOf(qz)) With {
        .BaseOverrideGet = Function(x As ClsCC) MainMenuGlobal.ASCE?.Standard?.Qz(False, x.Elevation.Feet.Value, False, "").Value
    }

    ''' <summary>
    ''' Differs from qz only in the first Qz argument and in passing the Elevation feet object
    ''' rather than its Value.
    ''' </summary>
    Public ReadOnly Property qh As WindPress = New WindPress(Me, Html.Subscript("q", "h"), "Wind Pressure @ Mean Roof Height", "", PublicConst.Sign.None, NameOf(qh)) With {
        .BaseOverrideGet = Function(x As ClsCC) MainMenuGlobal.ASCE?.Standard?.Qz(True, x.Elevation.Feet, False, "").Value
    }

    ''' <summary>
    ''' Once the setter runs, the stored value replaces the computed one for good, because nothing
    ''' in this class clears the flag.
    ''' </summary>
    Private GCpdWasSet As Boolean = False

    ''' <summary>
    ''' Resolution order: an explicitly set value, then the fixed bin-floor coefficients, then the
    ''' zone figure. The figure lookup uses the effective area with the one-third rule applied and
    ''' returns 0 when no figure exists.
    ''' </summary>
    Public Property GCpdValue() As Double
        Get
            If GCpdWasSet Then
                Return _GCpdValue
            ElseIf IsBin() AndAlso CCBinSurface = CCBinSurfaces.Floor Then
                Return GCpFloor(False)
            Else
                Return If(CCFigure Is Nothing, 0, CCFigure.GetGCp(Zone, Eff_Area(True), True))
            End If
        End Get
        Set(value As Double)
            _GCpdValue = value
            GCpdWasSet = True
        End Set
    End Property
    ''' <summary>
    ''' Backing value for GCpdValue; it is only read after GCpdWasSet is True.
    ''' </summary>
    Dim _GCpdValue As Double

    ''' <summary>
    ''' BaseOverride names GCpdValue, so this coefficient reads its default from that property by
    ''' name and follows all three resolution cases.
    ''' </summary>
    Public Property GCpd As New Dimensionless(Me, Html.Subscript("GC", "pd"), "Down (+) External Coefficient", "", PublicConst.Sign.None, NameOf(GCpd)) With {
                                                                            .BaseOverride = NameOf(GCpdValue),
                                                                            .SetDefaultPlaces2 = True
    }

    ''' <summary>
    ''' Unit-valued placeholder whose description embeds the current Reference. For example, with
    ''' Reference "R" it reads "External Pressure Coefficient per R".
    ''' </summary>
    Public Function GCp() As Parameter
        Return New Parameter(1, Html.Subscript("GC", "p"), $"External Pressure Coefficient per {Reference}", PublicUnits.Unit.None.Places3)
    End Function

    Private GCpuWasSet As Boolean = False

    ''' <summary>
    ''' Mirror of GCpdValue for uplift: it passes False to GetGCp and True to GCpFloor.
    ''' </summary>
    Public Property GCpuValue() As Double
        Get
            If GCpuWasSet Then
                Return _GCpuValue
            ElseIf IsBin() AndAlso CCBinSurface = CCBinSurfaces.Floor Then
                Return GCpFloor(True)
            Else
                Return If(CCFigure?.GetGCp(Zone, Eff_Area(True), False), 0)
            End If
        End Get
        Set(value As Double)
            _GCpuValue = value
            GCpuWasSet = True
        End Set
    End Property
    Dim _GCpuValue As Double

    Public Property GCpu As New Dimensionless(Me, Html.Subscript("GC", "pu"), "Uplift (-) External Coefficient", "", PublicConst.Sign.None, NameOf(GCpu)) With {
                                                                            .BaseOverride = NameOf(GCpuValue),
                                                                            .SetDefaultPlaces2 = True
    }

    ''' <summary>
    ''' Uses the same base value as GCpu. It is the coefficient PGeneric passes to Part7 for non-bin
    ''' entries under the Other basis, in both directions.
    ''' </summary>
    Public Property CLnet As New Dimensionless(Me, Html.Subscript("C", "Lnet"), "Uplift (-) External Coefficient", "", PublicConst.Sign.None, NameOf(CLnet)) With {
                                                                            .BaseOverride = NameOf(GCpuValue)
    }

    ''' <summary>
    ''' The second KvT argument is True only for a non-floor entry whose downward coefficient is
    ''' negative. For example, a wall zone with GCpdValue -0.9 gives True. And is not
    ''' short-circuiting, so both sides are evaluated.
    ''' </summary>
    Public ReadOnly Property Kvtd As Dimensionless
        Get
            Return New Dimensionless(Me, Html.Subscript("K", "vTd"), "Tornado Coef Acting Downward", "", PublicConst.Sign.Positive, NameOf(Kvtd)) With {
                .BaseOverrideGet = Function(x As ClsCC) MainMenuGlobal.ASCE.Standard.KvT(x.IsRoof(), Not x.IsFloor() And x.GCpdValue < 0, True, x.Zone, False)
            }
        End Get
    End Property

    ''' <summary>
    ''' Same as Kvtd but tests GCpuValue.
    ''' </summary>
    Public ReadOnly Property Kvtu As Dimensionless
        Get
            Return New Dimensionless(Me, Html.Subscript("K", "vTu"), "Tornado Coef Acting Upward", "", PublicConst.Sign.Positive, NameOf(Kvtu)) With {
                .BaseOverrideGet = Function(x As ClsCC) MainMenuGlobal.ASCE.Standard.KvT(x.IsRoof(), Not x.IsFloor() And x.GCpuValue < 0, True, x.Zone, False)
            }
        End Get
    End Property

    ''' <summary>
    ''' Feeds the standard's Kd(True, "") into KdT together with this entry's zone.
    ''' </summary>
    Public ReadOnly Property Kdt As Dimensionless
        Get
            Return New Dimensionless(Me, Html.Subscript("K", "dT"), $"Tornado Directionality {Ref.Ch32.Kdt.Subscript}", Nothing, PublicConst.Sign.None, NameOf(Kdt)) With {
                .BaseOverrideGet = Function(x As ClsCC) MainMenuGlobal.ASCE?.Standard.KdT(MainMenuGlobal.ASCE?.Standard.Kd(True, ""), True, x.Zone)
            }
        End Get
    End Property

#End Region

#Region "Low Rise"

    ''' <summary>
    ''' Low-rise simplified pressures supplied by Part2 for this entry. Because ?. short-circuits
    ''' the whole chain, CopyTo is skipped and the result is Nothing when Part2 is absent.
    ''' </summary>
    Public ReadOnly Property Pdn30 As WindPress
        Get
            Return Part2?.Pdn30(Me).CopyTo(Me, NameOf(Pdn30))
        End Get
    End Property

    Public ReadOnly Property Pun30 As WindPress
        Get
            Return Part2?.Pun30(Me).CopyTo(Me, NameOf(Pun30))
        End Get
    End Property

#End Region

#Region "High Rise"

#Region "Downward"

    ''' <summary>
    ''' Passed to every downward Part4 lookup ("d" key) so that they agree on direction.
    ''' </summary>
    Private ReadOnly PdIsUplift = False

    ''' <summary>
    ''' The reduction factor for the downward table, looked up by the "d" key, the zone and the
    ''' entry's raw Area rather than Eff_Area.
    ''' </summary>
    Public ReadOnly Property RFd As Dimensionless
        Get
            Return Part4?.ReductionFactor("d", Zone, Area, PdIsUplift).CopyTo(Me, NameOf(RFd))
        End Get
    End Property

    ''' <summary>
    ''' The table letter that accompanies RFd; unlike the factor, it does not depend on area.
    ''' </summary>
    Public ReadOnly Property RFdLtr As Units.String
        Get
            Return Part4?.ReductionFactorLetter("d", Zone, PdIsUplift).CopyTo(Me, NameOf(RFdLtr))
        End Get
    End Property

    ''' <summary>
    ''' Table pressure for the downward case; the final False means the lookup is never run as a
    ''' parapet one here.
    ''' </summary>
    Public ReadOnly Property PTabled As WindPress
        Get
            Return Part4?.Ptable("d", Zone, Area, PdIsUplift, False).CopyTo(Me, NameOf(PTabled))
        End Get
    End Property

#End Region

#Region "Upward"

    ''' <summary>
    ''' Passed to every upward Part4 lookup ("u" key).
    ''' </summary>
    Private ReadOnly PuIsUplift = True

    Public ReadOnly Property RFu As Dimensionless
        Get
            Return Part4?.ReductionFactor("u", Zone, Area, PuIsUplift).CopyTo(Me, NameOf(RFu))
        End Get
    End Property

    Public ReadOnly Property RFuLtr As Units.String
        Get
            Return Part4?.ReductionFactorLetter("u", Zone, PuIsUplift).CopyTo(Me, NameOf(RFuLtr))
        End Get
    End Property

    Public ReadOnly Property PTableu As WindPress
        Get
            Return Part4?.Ptable("u", Zone, Area, PuIsUplift, False).CopyTo(Me, NameOf(PTableu))
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Part4 factor for the current zone; it is Nothing when Part4 is absent.
    ''' </summary>
    Public ReadOnly Property FOH As Dimensionless
        Get
            Return Part4?.FOH(Zone).CopyTo(Me, NameOf(FOH))
        End Get
    End Property

    ''' <summary>
    ''' True only when the appurtenance type is "Ch 30 Pt 4". That switches the parapet pressures,
    ''' reference and roof zone to the Part4 tables. It returns False when there is no ASCE object.
    ''' </summary>
    Private Function IsParapetCh30Pt4() As Boolean
        If MainMenuGlobal.ASCE Is Nothing Then Return False
        Return MainMenuGlobal.ASCE.Standard.CCAnalysis.CCTypeAppurtenance.In({"Ch 30 Pt 4"})
    End Function

#End Region

#Region "Open"
    ''' <summary>
    ''' Open-building net coefficients from Part5: True gives uplift and False gives downward.
    ''' </summary>
    Public ReadOnly Property Cnu As Dimensionless
        Get
            Return Part5?.Cn(Me, True).CopyTo(Me, NameOf(Cnu))
        End Get
    End Property

    Public ReadOnly Property Cnd As Dimensionless
        Get
            Return Part5?.Cn(Me, False).CopyTo(Me, NameOf(Cnd))
        End Get
    End Property

#End Region

#Region "Appurtenance"

    ''' <summary>
    ''' HTML-subscripted labels used to build the combined names of the parapet pressures, such as
    ''' "P1/P3/P5".
    ''' </summary>
    Private ReadOnly zP1 = Html.Subscript("P", "1")
    Private ReadOnly zP2 = Html.Subscript("P", "2")
    Private ReadOnly zP3 = Html.Subscript("P", "3")
    Private ReadOnly zP4 = Html.Subscript("P", "4")
    Private ReadOnly zP5 = Html.Subscript("P", "5")
    Private ReadOnly zP6 = Html.Subscript("P", "6")
    Private ReadOnly zP7 = Html.Subscript("P", "7")

    ''' <summary>
    ''' Strips the parapet suffix, so "4_P" becomes "4". A Nothing zone gives "".
    ''' </summary>
    Public ReadOnly Property ParapetWallZone As String
        Get
            Return If(Zone Is Nothing, "", Zone.Replace("_P", ""))
        End Get
    End Property

    'Used for Ch30 Pt 2
    Private ReadOnly Property ParapetRoofZones As IEnumerable(Of String)
        Get
            ' Only "4_P" maps to the zone-2 roof family; every other zone, including "5_P", gets
            ' the zone-3 family.
            If Zone = "4_P" Then
                Return New List(Of String) From {"2", "2e", "2'"}
            Else
                Return New List(Of String) From {"3", "3e", "3A", "3'"}
            End If
        End Get
    End Property

    ''' <summary>
    ''' Positive wall coefficient from the parapet wall figure at the raw Area in square feet; it is
    ''' 0 when the figure is missing.
    ''' </summary>
    Public Property GCp1 As New Dimensionless(Me, Html.Subscript("GC", "p1"), "+ Wall Pressure for Zone 4 or 5", "", PublicConst.Sign.None, NameOf(GCp1)) With {
        .BaseOverrideGet = Function(x As ClsCC) If(x.CCFigureParapet(x.ParapetWallZone) Is Nothing, 0, x.CCFigureParapet(x.ParapetWallZone)?.GetGCp(x.ParapetWallZone, x.Area.SquareFeet, True))
    }

    ''' <summary>
    ''' Rebuilds GCp2Dictionary on every call. It skips roof zones without a figure and results
    ''' equal to 99. When two zones give the same coefficient, the first one in candidate order
    ''' keeps the dictionary entry.
    ''' </summary>
    Private Function GCp2Values() As IEnumerable(Of Double)
        GCp2Dictionary.Clear()
        Dim values As New List(Of Double)
        For Each RoofZone In ParapetRoofZones
            Dim obj = CCFigureParapet(RoofZone)?.GetGCp(RoofZone, Area.SquareFeet, False)
            If obj IsNot Nothing AndAlso obj <> 99 Then
                values.Add(obj)
                If Not GCp2Dictionary.ContainsKey(obj) Then GCp2Dictionary.Add(obj, RoofZone)
            End If
        Next
        Return values
    End Function

    ''' <summary>
    ''' Picks the most negative roof coefficient, or 0 when none qualify. For example, candidates
    ''' "2" at -1.8 and "2e" at -2.3 give -2.3, and the dictionary then maps -2.3 to "2e".
    ''' </summary>
    Public ReadOnly Property GCp2Value() As Double
        Get
            Dim values = GCp2Values()
            If values Is Nothing OrElse Not values.HasItems Then Return 0
            Return values.Min
        End Get
    End Property

    ''' <summary>
    ''' Maps a coefficient to the roof zone that produced it. It is valid only right after
    ''' GCp2Values runs, which every GCp2Value read ensures.
    ''' </summary>
    Private ReadOnly GCp2Dictionary As New Dictionary(Of Double, String)
    Public Property GCp2 As New Dimensionless(Me, Html.Subscript("GC", "p2"), "- Roof Pressure for Zone 2 or 3", "", PublicConst.Sign.None, NameOf(GCp2)) With {
        .BaseOverride = NameOf(GCp2Value)
    }
    ''' <summary>
    ''' Computed the same way as GCp1.
    ''' </summary>
    Public Property GCp3 As New Dimensionless(Me, Html.Subscript("GC", "p3"), "+ Wall Pressure for Zone 4 or 5", "", PublicConst.Sign.None, NameOf(GCp3)) With {
        .BaseOverrideGet = Function(x As ClsCC) If(x.CCFigureParapet(x.ParapetWallZone) Is Nothing, 0, x.CCFigureParapet(x.ParapetWallZone)?.GetGCp(x.ParapetWallZone, x.Area.SquareFeet, True))
    }
    ''' <summary>
    ''' Negative wall coefficient (False to GetGCp); it falls back to 0 when the figure lookup
    ''' yields Nothing.
    ''' </summary>
    Public Property GCp4 As New Dimensionless(Me, Html.Subscript("GC", "p4"), "- Wall Pressure for Zone 4 or 5", "", PublicConst.Sign.None, NameOf(GCp4)) With {
        .BaseOverrideGet = Function(x As ClsCC) If(x.CCFigureParapet(x.ParapetWallZone)?.GetGCp(x.ParapetWallZone, x.Area.SquareFeet, False), 0)
    }

#Region "Wind Pressure"

    ''' <summary>
    ''' Under Ch 30 Pt 4 this uses Part4's "1" table for the wall zone. Otherwise Part6 combines
    ''' GCp1 with internal pressure, and the sign flag sent to Part6 is the inverse of
    ''' UsePositiveGCpi. The default False therefore sends True.
    ''' </summary>
    Public ReadOnly Property P1(Optional UsePositiveGCpi As Boolean = False) As WindPress
        Get
            Dim newName = $"{zP1}/{zP3}/{zP5}"
            If IsParapetCh30Pt4() Then
                Return Part4?.Pressure("1", ParapetWallZone, Area, P1IsUplift, IsParapet(), newName).CopyTo(Me, NameOf(P1))
            Else
                Return Part6?.Pressure(newName, GCp1, Not UsePositiveGCpi).CopyTo(Me, NameOf(P1))
            End If

        End Get
    End Property

    ''' <summary>
    ''' The roof zone comes from ParapetRoofZone(). Under Pt 4 that is "2" or "3"; otherwise it is
    ''' the zone that gave the governing GCp2.
    ''' </summary>
    Public ReadOnly Property P2(Optional UsePositiveGCpi As Boolean = False) As WindPress
        Get
            Dim newName = $"{zP2}/{zP7}"
            If IsParapetCh30Pt4() Then
                Return Part4?.Pressure("2", ParapetRoofZone(), Area, P2IsUplift, IsParapet(), newName).CopyTo(Me, NameOf(P2))
            Else
                Return Part6?.Pressure(newName, GCp2, Not UsePositiveGCpi).CopyTo(Me, NameOf(P2))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Passes a literal False for uplift, where P1, P2 and P4 use their flag fields.
    ''' </summary>
    Public ReadOnly Property P3(Optional UsePositiveGCpi As Boolean = False) As WindPress
        Get
            Dim newName = $"{zP3}"
            If IsParapetCh30Pt4() Then
                Return Part4?.Pressure("3", ParapetWallZone, Area, False, IsParapet(), newName).CopyTo(Me, NameOf(P3))
            Else
                Return Part6?.Pressure(newName, GCp3, Not UsePositiveGCpi).CopyTo(Me, NameOf(P3))
            End If

        End Get
    End Property

    Public ReadOnly Property P4(Optional UsePositiveGCpi As Boolean = False) As WindPress
        Get
            Dim newName = $"{zP4}/{zP6}"
            If IsParapetCh30Pt4() Then
                Return Part4?.Pressure("4", ParapetWallZone, Area, P4IsUplift, IsParapet(), newName).CopyTo(Me, NameOf(P4))
            Else
                Return Part6?.Pressure(newName, GCp4, Not UsePositiveGCpi).CopyTo(Me, NameOf(P4))
            End If

        End Get
    End Property

#End Region

#Region "Net Pressures"

    ''' <summary>
    ''' Windward net pressure in psf from P1 minus P2, both read with the default UsePositiveGCpi
    ''' False. For example, P1 at 40 and P2 at -25 give 65.
    ''' </summary>
    Public Property PnetA As WindPress = New WindPress(Me, Html.Subscript("P", "netA"), $"Load Case A Windward Net Press: {zP1}-{zP2}", "", PublicConst.Sign.None, NameOf(PnetA)) With {
        .BaseOverrideGet = Function(x As ClsCC) x.P1.Psf - x.P2.Psf
    }

    ''' <summary>
    ''' Leeward net pressure from P3 minus P4, evaluated the same way.
    ''' </summary>
    Public Property PnetB As WindPress = New WindPress(Me, Html.Subscript("P", "netB"), $"Load Case B Leeward Net Press: {zP3}-{zP4}", "", PublicConst.Sign.None, NameOf(PnetB)) With {
        .BaseOverrideGet = Function(x) x.P3.Psf - x.P4.Psf
    }

#End Region

#Region "Parapet"

    ''' <summary>
    ''' Direction flags for the parapet tables: wall case 1 is downward, while roof case 2 and wall
    ''' case 4 are uplift.
    ''' </summary>
    Private ReadOnly P1IsUplift = False
    Private ReadOnly P2IsUplift = True
    Private ReadOnly P4IsUplift = True

    'Used for Ch30 Pt 4
    Public Function ParapetRoofZone() As String
        ' Under Pt 4 the roof zone is fixed by the parapet wall zone: "4_P" gives "2", and any
        ' other zone gives "3".
        If IsParapetCh30Pt4() Then
            Return If(Zone = "4_P", "2", "3")
        End If
        ' Reading GCp2Value rebuilds the dictionary before it is indexed, so the key is present. A
        ' zero coefficient means no roof zone qualified, so "" is returned.
        Return If(GCp2Value.IsNotZero(), GCp2Dictionary(GCp2Value), "")
    End Function

    ''' <summary>
    ''' Reduction factor for parapet wall case "1", keyed by the wall zone and raw Area.
    ''' </summary>
    Public ReadOnly Property RF1 As Dimensionless
        Get
            Return Part4?.ReductionFactor("1", ParapetWallZone, Area, P1IsUplift).CopyTo(Me, NameOf(RF1))
        End Get
    End Property

    Public ReadOnly Property RF1Ltr As Units.String
        Get
            Return Part4?.ReductionFactorLetter("1", ParapetWallZone, P1IsUplift).CopyTo(Me, NameOf(RF1Ltr))
        End Get
    End Property

    Public ReadOnly Property PTable1 As WindPress
        Get
            Return Part4?.Ptable("1", ParapetWallZone, Area, P1IsUplift, IsParapet()).CopyTo(Me, NameOf(PTable1))
        End Get
    End Property

    ''' <summary>
    ''' Reduction factor for roof case "2". Its zone comes from ParapetRoofZone(), which may rebuild
    ''' GCp2Dictionary.
    ''' </summary>
    Public ReadOnly Property RF2 As Dimensionless
        Get
            Return Part4?.ReductionFactor("2", ParapetRoofZone(), Area, P2IsUplift).CopyTo(Me, NameOf(RF2))
        End Get
    End Property

    Public ReadOnly Property RF2Ltr As Units.String
        Get
            Return Part4?.ReductionFactorLetter("2", ParapetRoofZone(), P2IsUplift).CopyTo(Me, NameOf(RF2Ltr))
        End Get
    End Property

    Public ReadOnly Property PTable2 As WindPress
        Get
            Return Part4?.Ptable("2", ParapetRoofZone(), Area, P2IsUplift, IsParapet()).CopyTo(Me, NameOf(PTable2))
        End Get
    End Property

    ''' <summary>
    ''' Reduction factor for wall case "4" (uplift).
    ''' </summary>
    Public ReadOnly Property RF4 As Dimensionless
        Get
            Return Part4?.ReductionFactor("4", ParapetWallZone, Area, P4IsUplift).CopyTo(Me, NameOf(RF4))
        End Get
    End Property

    Public ReadOnly Property RF4Ltr As Units.String
        Get
            Return Part4?.ReductionFactorLetter("4", ParapetWallZone, P4IsUplift).CopyTo(Me, NameOf(RF4Ltr))
        End Get
    End Property

    Public ReadOnly Property PTable4 As WindPress
        Get
            Return Part4?.Ptable("4", ParapetWallZone, Area, P4IsUplift, IsParapet()).CopyTo(Me, NameOf(PTable4))
        End Get
    End Property

    ''' <summary>
    ''' Passes whether the zone is a parapet zone; it returns an empty Dimensionless when Part4 is
    ''' absent.
    ''' </summary>
    Public ReadOnly Property EAF As Dimensionless
        Get
            Return If(Part4 Is Nothing, New Dimensionless, Part4.EAF(IsParapet))
        End Get
    End Property

    ''' <summary>
    ''' Topographic factor evaluated at the parapet height; it falls back to an empty Dimensionless
    ''' when the chain yields Nothing.
    ''' </summary>
    Private Function Kzt() As Parameter
        Return If(MainMenuGlobal.ASCE?.Standard?.Kzt(MainMenuGlobal.ASCE?.Building?.HtParapet()), New Units.Dimensionless())
    End Function

#End Region

#End Region

#Region "Other"

    ''' <summary>
    ''' Surface from the parent collection; it is Wall when there is no collection.
    ''' </summary>
    Private ReadOnly Property CCBinSurface() As CCBinSurfaces
        Get
            Return If(HasItems(CC_Collection()), CC_Collection().CCBinSurface, CCBinSurfaces.Wall)
        End Get
    End Property

    ''' <summary>
    ''' The current structure item cast to ClsBin, only when the structure is a bin; otherwise it is
    ''' Nothing.
    ''' </summary>
    Protected ReadOnly Property Bin() As ClsBin
        Get
            Return If(MainMenuGlobal.ASCE IsNot Nothing AndAlso IsBin(), CType(MainMenuGlobal.ASCE.Standard.Structures.CurrentItem, ClsBin), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Wall angle fed to Part7.GCpa for isolated bin walls; the Alpha constructor also uses it to
    ''' form the zone name.
    ''' </summary>
    Public Property Alpha As New Angular(Me, "α", "Angle from wind  direction to point on wall", Nothing, PublicConst.Sign.None, NameOf(Alpha))

    Public Property GCpa As New Dimensionless(Me, Html.Subscript("GC", "pα"), $"External Pressure Coefficient {Ref.Ch30.Bin.Isolated.Wall.Subscript()}", Nothing, PublicConst.Sign.None, NameOf(GCpa)) With {
                                                                            .BaseOverrideGet = Function(x As ClsCC) x.Part7.GCpa(x.Alpha),
                                                                            .SetDefaultPlaces3 = True
    }

    ''' <summary>
    ''' Fixed bin-floor coefficients. Uplift is positive and downward negative, the reverse of the
    ''' roof convention, which is why PminCheck flips its clamps for bin floors. For example, zone
    ''' "3" gives 1.2 up and -0.9 down, and unknown zones give 0.
    ''' </summary>
    Private Function GCpFloor(IsUplift As Boolean) As Double
        Select Case Zone
            Case "1"
                Return If(IsUplift, 0.8, -0.6)
            Case "2"
                Return If(IsUplift, 0.8, -0.6)
            Case "3"
                Return If(IsUplift, 1.2, -0.9)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Each entry owns its own FBC17 helper. The FBC17 basis uses it for the reference, pressure
    ''' and net coefficients.
    ''' </summary>
    Private ReadOnly Property FBC17 As New ClsFBC17_CC1609

    ''' <summary>
    ''' Net downward coefficient from the FBC17 table, looked up by zone and raw Area in square
    ''' feet, with three decimal places.
    ''' </summary>
    Public Property Cnetd As New Dimensionless(Me, Html.Subscript("C", "netD"),
        $"Net Down (+) Pressure Coeff {Html.Subscript(FBC17.ReferenceTable)}",
        Nothing, PublicConst.Sign.None, NameOf(Cnetd)) With {
        .BaseOverrideGet = Function(x As ClsCC) x.FBC17.Cnetd(x.Zone, x.Area.SquareFeet),
        .SetDefaultPlaces3 = True
    }

    Public Property Cnetu As New Dimensionless(Me, Html.Subscript("C", "netU"),
        $"Net Uplift (-) Pressure Coeff {Html.Subscript(FBC17.ReferenceTable)}",
        Nothing, PublicConst.Sign.None, NameOf(Cnetu)) With {
        .BaseOverrideGet = Function(x As ClsCC) x.FBC17.Cnetu(x.Zone, x.Area.SquareFeet),
        .SetDefaultPlaces3 = True
    }

    ''' <summary>
    ''' For bins the floor flag follows the bin surface; otherwise the parent collection decides,
    ''' and it is False without one.
    ''' </summary>
    Public Function IsFloor() As Boolean
        If IsBin() Then
            Return CCBinSurface = CCBinSurfaces.Floor
        Else
            Return HasItems(CC_Collection()) AndAlso CC_Collection().IsFloor()
        End If
    End Function

    ''' <summary>
    ''' For bins only zones 1, 2, 3a, 3b and 4 count as roof. Otherwise any zone other than exactly
    ''' "4" or "5" counts, so "4_P" and "None" give True. Floors are never roof.
    ''' </summary>
    Public Function IsRoof() As Boolean
        If IsBin() Then
            Return Zone.In({"1", "2", "3a", "3b", "4"}) AndAlso Not IsFloor()
        Else
            Return Not Zone.In({"4", "5"}) AndAlso Not IsFloor()
        End If
    End Function

    Public Function IsWall() As Boolean
        Return Zone.In({"4", "5"}) AndAlso Not IsFloor()
    End Function

    ''' <summary>
    ''' The wall reduction never applies to the low-rise, low-rise simplified or Other bases.
    ''' Otherwise it needs a wall zone, a slope of at most 10 degrees (10 qualifies, 10.5 does not)
    ''' and a roof type other than Domed or Arched.
    ''' </summary>
    Public Function IsWallReduction() As Boolean
        Select Case CCBasis()
            Case CCBases.LowRise, CCBases.LowRiseSimplified, CCBases.Other
                Return False

            Case Else
                Return IsWall() AndAlso
                        MainMenuGlobal.ASCE.Standard.ActiveBuilding.Slope_Deg <= 10 AndAlso
                        MainMenuGlobal.ASCE.Standard.ActiveBuilding.RoofType.NotIn({"Domed", "Arched"})

        End Select
    End Function

    Public Function IsOverhang() As Boolean
        Return CCExtensions.IsOverhang(Zone)
    End Function

    ''' <summary>
    ''' Needs both an overhang zone and the collection's global-overhang flag. CBool turns a missing
    ''' collection into False.
    ''' </summary>
    Private Function IsOverhangGlobalMethod()
        Return IsOverhang() AndAlso CBool(CC_Collection()?.IsOverhangGlobalMethod())
    End Function

    ''' <summary>
    ''' A missing ASCE or structure yields a Nothing name, which does not equal "Canopy", so the
    ''' result is False.
    ''' </summary>
    Private Function IsCanopy() As Boolean
        Return MainMenuGlobal.ASCE?.Structure?.Name = "Canopy"
    End Function

    Private Function IsBin() As Boolean
        Return CBool(MainMenuGlobal.ASCE?.IsBin())
    End Function

    ''' <summary>
    ''' A bin counts as isolated when its Group flag is not set; a non-bin is never isolated.
    ''' </summary>
    Private Function IsBinIsolated() As Boolean
        Return If(IsBin(), Not Bin?.Group, False)
    End Function

    Public Function IsParapet() As Boolean
        Return CCExtensions.IsParapet(Zone)
    End Function

    ''' <summary>
    ''' Enforces the minimum magnitude Pmin in the direction of the load. Normally uplift is held at
    ''' or below -Pmin and downward at or above Pmin. For example, with Pmin 10, an uplift of -7
    ''' becomes -10 and a downward 25 stays 25. Bin floors reverse both clamps to match GCpFloor's
    ''' signs. A Nothing input gives an empty WindPress.
    ''' </summary>
    Private Function PminCheck(Press As WindPress, IsUplift As Boolean) As WindPress
        If Press Is Nothing Then Return New WindPress
        Dim Pmin = MainMenuGlobal.ASCE?.Standard?.MinimumPressCC.Value
        Dim mag As Double = If(IsFloor() AndAlso IsBin(),
                               If(IsUplift, {Press.Psf.Value, Pmin}.Max(), {Press.Psf.Value, -Pmin}.Min()),
                               If(IsUplift, {Press.Psf.Value, -Pmin}.Min(), {Press.Psf.Value, Pmin}.Max()))
        Dim PminApplied = New WindPress(Me, Press.Parameter, Press.Description, Nothing, PublicConst.Sign.None, NameOf(PminCheck)) With {
            .SetDefaultValue = WindPress.From.Psf(mag),
            .SetDefaultPsfKPa = True
        }
        Return PminApplied
    End Function

    Private ReadOnly Property PGeneric(IsUplift) As WindPress
        Get
            ' Canopy and global-overhang entries are checked before the basis and override it.
            If IsCanopy() Then : Return PminCheck(Part6?.PressureCanopy(Me, IsUplift), IsUplift)
            ElseIf IsOverhangGlobalMethod() Then : Return PminCheck(Part6?.PressureOverhang(Me, IsUplift), IsUplift)
            Else
                Select Case CCBasis()
                    ' The low-rise and hi-rise special bases both use Part1.
                    Case CCBases.LowRise, CCBases.HiRiseSpecial
                        Return PminCheck(Part1?.Pressure(Me, IsUplift), IsUplift)
                    Case CCBases.LowRiseSimplified
                        Return PminCheck(Part2?.Pressure(Me, IsUplift), IsUplift)
                    Case CCBases.HiRise
                        Return PminCheck(Part3?.Pressure(Me, IsUplift, IsFloor()), IsUplift)
                    Case CCBases.HiRiseSimplified
                        ' The Part4 table key is "u" or "d" to match the direction, with no custom
                        ' name.
                        Return PminCheck(Part4?.Pressure(If(IsUplift, "u", "d"), Zone, Area, IsUplift, IsParapet(), Nothing), IsUplift)
                    Case CCBases.Open
                        Return PminCheck(Part5?.Pressure(Me, IsUplift), IsUplift)
                    Case CCBases.FBC17
                        Return PminCheck(FBC17.Pressure(Me, IsUplift), IsUplift)
                    Case CCBases.Other
                        ' Under the Other basis, isolated bin walls use the angle-based GCpa,
                        ' other bin surfaces use GCpu or GCpd by direction, and non-bin entries
                        ' use CLnet.
                        If IsBin() Then
                            If IsBinIsolated() AndAlso CCBinSurface = CCBinSurfaces.Wall Then
                                Return PminCheck(Part7?.Pressure(GCpa, IsUplift, IsRoof(), IsFloor()), IsUplift)
                            Else
                                Return PminCheck(Part7?.Pressure(If(IsUplift, GCpu, GCpd), IsUplift, IsRoof(), IsFloor()), IsUplift)
                            End If
                        Else
                            Return PminCheck(Part7?.Pressure(CLnet, IsUplift, IsRoof(), IsFloor()), IsUplift)
                        End If
                End Select
            End If
            ' Reached only when the basis matches no case. A missing Part still goes through
            ' PminCheck, which returns an empty WindPress.
            Return New WindPress
        End Get
    End Property

    ''' <summary>
    ''' Uplift pressure after the minimum check, copied onto this entry under its own name.
    ''' </summary>
    Public ReadOnly Property Puplift As WindPress
        Get
            Return PGeneric(True).CopyTo(Me, NameOf(Puplift))
        End Get
    End Property

    Public ReadOnly Property Pdown As WindPress
        Get
            Return PGeneric(False).CopyTo(Me, NameOf(Pdown))
        End Get
    End Property

#End Region

#End Region

#Region "Loaded"

    Public Overrides Property DescriptionUI As New UIString(Me, NameOf(Description), NameOf(Description), "Description of the Component and Cladding.  Some examples of descriptions would be window, door, CMU panel, etc...", NameOf(DescriptionUI)) With {
        .Description = "Description of C&C"
    }

    ''' <summary>
    ''' The getter reports the stored zone only when the current ZoneList contains it or unit
    ''' testing is active; otherwise it reports "None". For example, a stored "3e" missing from the
    ''' list reads as "None", and FileIO then saves "None".
    ''' </summary>
    Public Property Zone As String
        Get
            If ZalsaDex.GlobalInfo.UnitTestingActive OrElse _Zone.In(ZoneList) Then Return _Zone
            Return "None"
        End Get
        Set(value As String)
            ' Nothing is ignored. Any other value is stored and validated at once; the
            ' constructors that set _Zone directly skip this validation.
            If value Is Nothing Then Exit Property
            _Zone = value
            Validate()
        End Set
    End Property
    Private _Zone As String

    ''' <summary>
    ''' Zones offered by the current analysis, always including "None"; an empty list is used when
    ''' the analysis is unavailable.
    ''' </summary>
    Public Overridable ReadOnly Property ZoneList As IEnumerable(Of String)
        Get
            Dim tempZoneList = MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.ZoneList
            If tempZoneList Is Nothing Then tempZoneList = New List(Of String)
            If Not tempZoneList.Contains("None") Then tempZoneList.Add("None")
            Return tempZoneList
        End Get
    End Property

    ''' <summary>
    ''' Zones the parent collection allows for the building's dimensions; it is empty without a
    ''' collection.
    ''' </summary>
    Public ReadOnly Property ValidZoneList As IEnumerable(Of String)
        Get
            Return If(CC_Collection()?.ValidZoneList, Enumerable.Empty(Of String))
        End Get
    End Property

    ''' <summary>
    ''' The drop-down binds its items to ZoneList by name, so the choices follow the active
    ''' analysis.
    ''' </summary>
    Public Property ZoneUI() As New UIDropDown(Me, NameOf(Zone), NameOf(Zone), "Specify the zone for the component and cladding. The zones with _OH are for overhangs and _P are for Parapet.", NameOf(ZoneUI)) With {
                                                                            .BindItemSource = NameOf(ZoneList),
                                                                            .Description = "Applicable Zone per Figure",
                                                                            .TextAlignment = TextAlignment.Center
                        }

#Region "Elevations"

    ''' <summary>
    ''' Elevation input only matters for wall zones 4 and 5, and only when the analysis uses
    ''' elevations on walls.
    ''' </summary>
    Private ReadOnly Property IsElevsApplicable As Boolean
        Get
            Dim tempBool = MainMenuGlobal.ASCE?.Standard.CCAnalysis.UseElevationOnWalls()
            Return If(Not tempBool, False, If(Zone.In({"4", "5"}), tempBool, False))
        End Get
    End Property

    ''' <summary>
    ''' The button is enabled only for a "Building" structure whose elevation control is "Local".
    ''' </summary>
    Public ReadOnly Property ElevsEnable As Boolean
        Get
            If Not IsElevsApplicable Then Return False
            Return If(MainMenuGlobal.ASCE?.Standard?.Structures?.CurrentItem?.Name = "Building", MainMenuGlobal.ASCE?.CCSettings.ElevationControl = "Local", False)
        End Get
    End Property

    Public ReadOnly Property ElevsDesc As String
        Get
            If Not IsElevsApplicable Then Return "N/A"

            Return Elevs.ElevType
        End Get
    End Property

    ''' <summary>
    ''' Under "Global" elevation control this returns the shared settings' Elevs, so edits made
    ''' through this entry affect the shared object. The setter always writes the local field.
    ''' </summary>
    Public Property Elevs() As ClsGenerate_Elevs
        Get
            If MainMenuGlobal.ASCE?.Standard.CCSettings.ElevationControl = "Global" Then
                Return MainMenuGlobal.ASCE?.Standard.CCSettings.Elevs
            End If
            Return _Elevs
        End Get
        Set(value As ClsGenerate_Elevs)
            _Elevs = value
        End Set
    End Property

    Dim _Elevs As ClsGenerate_Elevs

    Public Property ElevsUI As New UIButton(Me, NameOf(ElevsDesc), "Elevations", "A C&C Method has been selected which requires the entry of an elevation associated with the component and cladding entry, " &
                               "please click this button to see the options.  If the button indicates N/A then it is not applicable, either because it is not a wall zone or because the C&C method selected does not require an elevation be entered.", NameOf(ElevsUI)) With {
                                                                             .ClickMethod = AddressOf ElevsClick,
                                                                             .Description = "Elevations",
                                                                             .SetEnable = Function(x As ClsCC) x.ElevsEnable
    }

    ''' <summary>
    ''' Opens the elevation editor on whichever Elevs object applies, then raises a change for
    ''' ElevsDesc so that the button caption refreshes.
    ''' </summary>
    Private Sub ElevsClick()
        Dim ElevsToOC = New WPFGenerateElevs
        ElevsToOC.LaunchForm(Elevs, "Enter Elevations for C&C", True)
        RaisePropertyChanged(NameOf(ElevsDesc))
    End Sub


#End Region

    ''' <summary>
    ''' Defaults to 0 ft; qz and qh read it in feet.
    ''' </summary>
    Public Property Elevation As New Units.Length(Me, "z", "Elevation of C&C", "", PublicConst.Sign.None, NameOf(Elevation)) With {
        .SetDefaultValue = Units.Length.From.Feet(0),
        .SetDefaultFeetMeters = True
    }

#Region "Not Loaded"

    Public Property IsWindwardWall As Boolean = False

#End Region

#End Region

#Region "Help"

    ''' <summary>
    ''' The entry fields in display order; Help passes the same array to the help builder.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {DescriptionUI, Width, EffectiveWidth, Span, Area, ZoneUI, ElevsUI}
        End Get
    End Property

    ''' <summary>
    ''' Builds the example text for width and span entries, then hands it to the standard help
    ''' builder along with UIEntries.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0,
                                            Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment =
                                            System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim HelpResult As New ClsOutput_Collection

            HelpResult.AddLine($"Examples of Entries:", Colors.Blue, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            HelpResult.AddLineMulti("ASCE 7 defines Components and Cladding as Elements of the building envelope that do not qualify as part of the Main Wind Force Resisting System (MWFRS). This would include windows, doors, CMU panel, etc..  Here are some examples of the width and span that would be entered for different situations", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            HelpResult.AddBlank()
            HelpResult.AddLine($"Roof Joist:", Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            HelpResult.AddLineMulti("If you were designing roof joists that span 30 ft and are spaced 5 ft apart, then the Span would be 30 ft and the width would be 5 ft.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            HelpResult.AddBlank()
            HelpResult.AddLine($"Roof Panels:", Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            HelpResult.AddLineMulti("Let’s say you have roof panels which are 20 ft long, 2 ft wide and span 5 ft between joists.  In this case the Span would be 5 ft and the width would be 2 ft.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            HelpResult.AddBlank()
            HelpResult.AddLine($"Window:", Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            HelpResult.AddLineMulti("A window 10 ft tall And 2 ft wide, would be entered as a span of 2 ft And width of 10 ft.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            HelpResult.AddBlank()
            HelpResult.AddLine($"Cladding fasteners", Colors.Goldenrod, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal)
            HelpResult.AddLineMulti("The effective wind area shall Not be greater than the area that Is tributary to an individual fastener.", Nothing, System.Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            HelpResult.AddBlank()


            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Components And Cladding Entry Help", "Components And Cladding Entry Help", "", "",
                                                     HelpResult.With(), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Zone geometries always come from figure "1", whatever this entry's zone is.
    ''' </summary>
    Public Function ZoneGeometries() As ClsZoneGeometryCollection
        Return MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.GetFigure("1").ZoneGeometries
    End Function

    ''' <summary>
    ''' DisableValidation works as a re-entrancy guard, because raising property changes can lead
    ''' back here. It must be reset on every exit path, including the early exit for a CC type of
    ''' "None".
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ClearErrors(NameOf(Zone))
        If MainMenuGlobal.ASCE?.Standard?.CCAnalysis?.CCType = "None" Then
            DisableValidation = False
            Exit Sub
        End If

        ClearErrors(NameOf(Zone))

        Dim vzl = ValidZoneList
        Dim vpzl = ValidParapetZones(vzl)
        Dim vozl = ZoneGeometries()?.ApplicableOverhangZones

        ' Because the Zone getter already maps unlisted zones to "None", an unlisted stored zone
        ' reports as Invalid Zone "None". The warning applies only when the global validation flag
        ' is on and the zone is absent from all three allowed lists.
        If (Zone.NotIn(ZoneList)) OrElse (Zone = "None") Then
            AddError(NameOf(Zone), $"Invalid Zone ""{Zone}""", NameOf(Zone))
        ElseIf Flags.Wind.CCZoneValidation AndAlso Zone.NotIn(vzl) AndAlso Zone.NotIn(vpzl) AndAlso Zone.NotIn(vozl) Then
            AddWarning(NameOf(Zone), $"It is not possible to have zone ""{Zone}"" based upon the dimensions of the building", NameOf(Zone))
        End If

        ' Refreshes the dependent displays and the CC locations after every validation, whether or
        ' not an error was added.
        RaisePropertyChanged(NameOf(Zone))
        RaisePropertyChanged(NameOf(ZoneList))
        EffectiveWidth.RaisePropertyChanged()
        Area?.RaisePropertyChanged()
        MainMenuGlobal.ASCE?.CCSettings?.UpdateCCLoc()

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' A parapet zone is possible only when its wall zone is: "4" allows "4_P", and "5" allows
    ''' "5_P".
    ''' </summary>
    Private Function ValidParapetZones(vzl As IEnumerable(Of String)) As List(Of String)
        Dim ParapetList As New List(Of String)
        If vzl.Contains("4") Then ParapetList.Add("4_P")
        If vzl.Contains("5") Then ParapetList.Add("5_P")
        Return ParapetList
    End Function

    ''' <summary>
    ''' Returns the first listed zone that shares the current zone's first character, or the first
    ''' zone in the list. For example, "3e" matches the first entry that starts with "3".
    ''' </summary>
    Private Function FindClosestZone() As String
        Return ZoneList.FirstOrDefault(Function(zoneItem) Zone.StartsWith(zoneItem.Substring(0, 1)), ZoneList.First())
    End Function

    ''' <summary>
    ''' Assigns Zone through the property, so the zone is validated, then clears DisableValidation
    ''' so that later edits validate.
    ''' </summary>
    Public Sub New()
        Description = ""
        Width.Feet.Value = 1
        Span.Feet.Value = 1
        Zone = "4"
        Elevs = New ClsGenerate_Elevs
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Sets _Zone directly, so the given zone is stored without validation and the Zone getter
    ''' still filters it against ZoneList.
    ''' </summary>
    Public Sub New(_Description As String, _Width As Double, _Length As Double, _Zone As String)
        Description = _Description
        Width.Feet.Value = _Width
        Span.Feet.Value = _Length
        Me._Zone = _Zone
        IsElev = False
        _Elevs = New ClsGenerate_Elevs()
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Used for a fixed-area entry: the area override takes precedence over width times span in
    ''' Eff_Area, and the elevations default to "Mean Ht".
    ''' </summary>
    Public Sub New(_Zone As String, _AreaOverride As Double)
        Me._Zone = _Zone
        Area_Override.SquareFeet.Value = _AreaOverride
        Elevs = New ClsGenerate_Elevs
        Elevs.ElevType = "Mean Ht"
    End Sub

    ''' <summary>
    ''' For an angle-defined bin wall entry. The zone becomes the angle's text, so 45 degrees gives
    ''' zone "45", and the description records the angle.
    ''' </summary>
    Public Sub New(_Alpha As Units.Angular)
        Alpha = _Alpha
        Description = $"Wall Angle = {_Alpha.Degrees.Value}"
        Zone = _Alpha.Degrees.Value.ToString
        DisableValidation = False
    End Sub

#Region "Effective Area"

    ''' <summary>
    ''' A positive area override wins and leaves OneThirdRule_Applicable unchanged. Otherwise the
    ''' flag records whether the rule was applied. For example, width 2 and span 30 give 2 &lt; 10,
    ''' so the area is 10 × 30 = 300 instead of 60.
    ''' </summary>
    Public Function Eff_Area(Apply_OneThirdRule As Boolean, ByRef OneThirdRule_Applicable As Boolean) As Double
        Dim EffArea As Double

        If Area_Override.SquareFeet > 0 Then

            EffArea = Area_Override.SquareFeet

        Else

            OneThirdRule_Applicable = Apply_OneThirdRule AndAlso Is_OneThirdRule()
            EffArea = If(OneThirdRule_Applicable, Span.Feet / 3 * Span.Feet, Width.Feet * Span.Feet)

        End If

        Return EffArea

    End Function

    ''' <summary>
    ''' Same area rule as the overload above, without reporting whether the one-third rule was used.
    ''' </summary>
    Public Function Eff_Area(Apply_OneThirdRule As Boolean) As Double
        Dim EffArea As Double

        If Area_Override.SquareFeet > 0 Then
            EffArea = Area_Override.SquareFeet
        Else
            EffArea = If(Apply_OneThirdRule AndAlso Is_OneThirdRule(), Span.Feet / 3 * Span.Feet, Width.Feet * Span.Feet)
        End If

        Return EffArea

    End Function

    ''' <summary>
    ''' Strictly less than: a width exactly equal to span/3 does not trigger the rule.
    ''' </summary>
    Public Function Is_OneThirdRule() As Boolean
        Return (Width.Feet < Span.Feet / 3)
    End Function

    Public ReadOnly Property OneThirdRule As String
        Get
            Return If(Is_OneThirdRule(), "Yes", "No")
        End Get
    End Property

    Public Property OneThirdRuleUI As New UIString(Me, NameOf(OneThirdRule), "1/3 Rule", "", NameOf(OneThirdRuleUI)) With {
        .Description = "Width limited to Span/3",
        .TextAlignment = TextAlignment.Left
    }

#End Region

    ''' <summary>
    ''' Each field goes through LineIO under the prefix plus a key. Span uses the key "Length"
    ''' rather than its property name, and Zone goes through the getter, so an unlisted zone is
    ''' handled as "None".
    ''' </summary>
    Public Overrides Sub FileIO(prefix As String)
        ValretroFileIO.LineIO(String.Concat(prefix, NameOf(Description)), Description, "")
        Width.Feet.LineIO(String.Concat(prefix, NameOf(Width)), 0)
        Span.Feet.LineIO(String.Concat(prefix, "Length"), 0)
        ValretroFileIO.LineIO(String.Concat(prefix, NameOf(Zone)), Zone, "")
        ValretroFileIO.LineIO(String.Concat(prefix, NameOf(IsElev)), IsElev, False)
        Elevs.FileIO(prefix)
    End Sub

End Class
