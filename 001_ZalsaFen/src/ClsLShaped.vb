' Models an L-shaped enclosed building with two roof wings that meet at a common ridge height, for
' the wind-load parts of the program. End # 1 spans L1 and End # 2 spans L4. Editing any pitch,
' slope or the ridge height recomputes the other pitches and slopes so both wings keep one ridge
' height, and RE records which of those was entered last. Validate is the hub for changes: it
' pushes the geometry into the "End 1" and "End 2" sub-buildings, rechecks the inputs and
' refreshes the views. Generate_Roof_Panels and Panels build Eyeshot geometry in a frame centred
' on the ridge intersection, which the dimension and windward-distance methods share.
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot.Labels
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.PublicConst
Imports ZalsaDex.PublicUnits
Imports ZalsaDex.Utility

''' <summary>
''' Stores four plan lengths, two roof types and two hip pitches, and derives the rest (ridge
''' height, slopes, mean height, panels) from them when asked.
''' </summary>
<Serializable()>
Public Class ClsLShaped
    Inherits EnclosedRoofTypeBase
    Implements IUserInput

#Region "Enclosed End # 1 Main Variables and Properties"

    ''' <summary>
    ''' L1 through L4 are the plan dimensions in feet: L1 is the width of End # 1, L2 the run along
    ''' the back, L3 the side width and L4 the width of End # 2; Validate requires all four to be
    ''' &gt; 0 and L3 &gt; L1.
    ''' </summary>
    Public Property L1 As New Units.Length(Me, "L1", "Width of End # 1", $"Enter the Building Width, which is the dimension perpendicular to the Ridge of the Building (Not including any roof overhang).", PublicConst.Sign.Positive, "L1") With {.Col0Color = Brushes.LightGoldenrodYellow, .SetDefaultFeetMeters = True}
    Public Property L2 As New Units.Length(Me, "L2", "Length along the back", $"Enter the Building Length, which is the dimension of the building along the Ridge", PublicConst.Sign.Positive, "L2") With {.Col0Color = Brushes.LightGoldenrodYellow, .SetDefaultFeetMeters = True}
    Public Property L3 As New Units.Length(Me, "L3", "Width along side", $"Enter the Building Width, which is the dimension perpendicular to the Ridge of the Building (Not including any roof overhang).", PublicConst.Sign.Positive, "L3") With {.Col0Color = Brushes.LightGoldenrodYellow, .SetDefaultFeetMeters = True}
    Public Property L4 As New Units.Length(Me, "L4", "Width of End # 2", $"Enter the Building Length, which is the dimension of the building along the Ridge.", PublicConst.Sign.Positive, "L4") With {.Col0Color = Brushes.LightGoldenrodYellow, .SetDefaultFeetMeters = True}
    ''' <summary>
    ''' The backing value for Pitch1, given as rise per 12 horizontal, e.g. 4 for a 4:12 roof; the
    ''' setters of Slope1, Pitch2, Slope2 and RHt also write it directly.
    ''' </summary>
    Dim _Pitch1 As Double = 0
    Public Property Pitch1 As Double
        Get
            Return _Pitch1
        End Get
        Set(value As Double)
            ' RE records which of Pitch1, Slope1, Pitch2, Slope2 or "Ridge" was set last; FileIO
            ' uses it to choose the one value it stores.
            RE = "Pitch1"
            _Pitch1 = value
            _Slope1 = PitchToDeg(value)
            ' The ridge is End # 1's half width plus the wall soffit width, run at Pitch1; e.g.
            ' EHt 20, L1 30, soffit 0 and pitch 4 gives 20 + 15 * 4 / 12 = 25.
            _RHt = EHt + ((L1.Feet / 2 + Overhang_Walls.WidthSoffit) * _Pitch1 / 12)
            ' End # 2's pitch is back-solved from the same ridge rise over its own half width:
            ' with the numbers above and L4 = 40, Pitch2 = 12 * 5 / 20 = 3.
            _Pitch2 = (12 * (_RHt - EHt)) / (L4.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Slope2 = PitchToDeg(_Pitch2)
            ' Validate runs only when DisableValidation is False; during construction and loading
            ' the new values are stored without the building being rechecked.
            Me.Validate()
        End Set
    End Property
    Public Property Pitch1UI As New UIEntry(Me, "Pitch1", UITypes.Text, Unit.Angular.Pitch, "Pitch1",
                                   $"Enter the pitch of the roof on End # 1, and then the ridge height will be calculated automatically.   A 3:12 roof pitch is entered as 3.", "Pitch1UI") With {.Description = "Pitch of Roof on End # 1", .Col0Color = Brushes.LightGray}
    ''' <summary>
    ''' Slope of End # 1 in degrees, kept in step with _Pitch1 by every setter that changes either
    ''' one.
    ''' </summary>
    Protected _Slope1 As Double = 0

    Public Overridable Property Slope1() As Double
        Get
            Return _Slope1
        End Get
        Set(value As Double)
            RE = "Slope1"
            _Slope1 = value
            ' Setting the angle converts it to a pitch first, so the ridge and End # 2 are derived
            ' in the same way as in the Pitch1 setter.
            _Pitch1 = DegToPitch(value)
            _RHt = EHt + ((L1.Feet / 2 + Overhang_Walls.WidthSoffit) * _Pitch1 / 12)
            _Pitch2 = (12 * (_RHt - EHt)) / (L4.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Slope2 = PitchToDeg(_Pitch2)
            Me.Validate()
        End Set
    End Property
    ''' <summary>
    ''' The radian form of Slope1, used by the RHt getter and by the eave drop under a non-soffit
    ''' wall overhang.
    ''' </summary>
    Private ReadOnly Property Slope_Main1_Rad As Double
        Get
            Return DegToRad(_Slope1)
        End Get
    End Property
    Public Property Slope1UI As New UIEntry(Me, "Slope1", UITypes.Text, Unit.Angular.Degrees.Places2, "Slope1",
                                      $"The calculated slope of the roof on end # 1.", "Slope1UI") With {.Description = "Slope of Roof on End # 1", .Col0Color = Brushes.LightGray}
    ''' <summary>
    ''' The choices offered by the End # 1 drop-down; the first item is the fallback for any value
    ''' that is not in the list.
    ''' </summary>
    Public ReadOnly Property RoofType1List As IEnumerable(Of String) = {"Gabled", "Hipped"}
    Protected _RoofType1 As String = "Gabled"
    Public Property RoofType1 As String
        Get
            Return _RoofType1
        End Get
        Set(value As String)
            ' An unknown roof type becomes "Gabled" and is not rejected, so a bad value in a file
            ' still leaves a valid state.
            If Not value.In(RoofType1List) Then value = RoofType1List(0)
            _RoofType1 = value

            Me.Validate()
        End Set
    End Property
    Public Property RoofType1UI As New UIDropDown(Me, "RoofType1", "End1",
                    $"Select the roof type on End # 1.", "RoofType1UI") With {.Description = "Roof Type on End # 1", .BindItemSource = NameOf(RoofType1List), .Col0Color = Brushes.LightGray}
    Dim _hipPitchEnd1 As Double = 5
    Public Property HipPitchEnd1 As Double
        Get
            Return _hipPitchEnd1
        End Get
        Set(value As Double)
            _hipPitchEnd1 = value
            Me.Validate()
        End Set
    End Property
    ''' <summary>
    ''' The hip slope of End # 1 in radians, used to set back the start of the End # 1 ridge when
    ''' that end is hipped.
    ''' </summary>
    Private ReadOnly Property Hip1_Rad As Double
        Get
            ' A zero or negative pitch is replaced by 0.01 through the property, which also runs
            ' Validate, so the Tan used by the caller is never zero.
            If HipPitchEnd1 <= 0 Then HipPitchEnd1 = 0.01
            Return DegToRad(PitchToDeg(HipPitchEnd1))
        End Get
    End Property
    ''' <summary>
    ''' The hip pitch row appears only when End # 1 is not gabled.
    ''' </summary>
    Public Property HipPitchEnd1UI As New UIEntry(Me, "HipPitchEnd1", UITypes.Text, Unit.Angular.Pitch, "HP1",
                                             $"The pitch of hipped end # 1.", "HipPitchEnd1UI") With {.Description = "Hip Pitch on End # 1", .Col0Color = Brushes.LightGray, .SetVisibility = Function(x As ClsLShaped) x.RoofType1 <> "Gabled"}

#End Region

#Region "Enclosed End # 2 Main Variables and Properties"

    ''' <summary>
    ''' Backing pitch of End # 2, derived by the End # 1 setters and the RHt setter, or set directly
    ''' through Pitch2.
    ''' </summary>
    Dim _Pitch2 As Double = 0
    Public Property Pitch2 As Double
        Get
            Return _Pitch2
        End Get
        Set(value As Double)
            RE = "Pitch2"
            _Pitch2 = value
            _Slope2 = PitchToDeg(value)

            ' Mirror of the End # 1 rule: the ridge comes from End # 2's half width, then End # 1
            ' is back-solved; e.g. EHt 20, L4 40, pitch 3 gives a ridge of 25 and, with L1 30,
            ' Pitch1 = 12 * 5 / 15 = 4.
            _RHt = EHt + ((L4.Feet / 2 + Overhang_Walls.WidthSoffit) * _Pitch2 / 12)
            _Pitch1 = (12 * (_RHt - EHt)) / (L1.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Slope1 = PitchToDeg(_Pitch1)


            Me.Validate()
        End Set
    End Property
    Public Property Pitch2UI As New UIEntry(Me, "Pitch2", UITypes.Text, Unit.Angular.Pitch, "Pitch2",
                                         $"Enter the pitch of the roof on End # 2, and then the ridge height will be calculated automatically.   A 3:12 roof pitch is entered as 3.", "Pitch2UI") With {.Description = "Pitch of Roof on End # 2", .Col0Color = Brushes.Honeydew}
    Protected _Slope2 As Double = 0

    Public Overridable Property Slope2() As Double
        Get
            Return _Slope2
        End Get
        Set(value As Double)
            RE = "Slope2"
            _Slope2 = value
            _Pitch2 = DegToPitch(value)

            ' Same derivation as the Pitch2 setter, starting from the angle converted to a pitch.
            _RHt = EHt + ((L4.Feet / 2 + Overhang_Walls.WidthSoffit) * _Pitch2 / 12)
            _Pitch1 = (12 * (_RHt - EHt)) / (L1.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Slope1 = PitchToDeg(_Pitch1)

            Me.Validate()
        End Set
    End Property
    Public Property Slope2UI As New UIEntry(Me, "Slope2", UITypes.Text, Unit.Angular.Degrees.Places2, "Slope2",
                                           $"The calculated slope of the roof on end # 2.", "Slope2UI") With {.Description = "Slope of Roof on End # 2", .Col0Color = Brushes.Honeydew}

    Public ReadOnly Property RoofType2List As IEnumerable(Of String) = {"Gabled", "Hipped"}
    Dim _RoofType2 As String = "Gabled"
    Public Property RoofType2 As String
        Get
            Return _RoofType2
        End Get
        Set(value As String)
            If Not value.In(RoofType2List) Then value = RoofType2List(0)
            _RoofType2 = value

            Me.Validate()
        End Set
    End Property

    Public Property RoofType2UI As New UIDropDown(Me, "RoofType2", "End2",
                                            $"Select the roof type on End # 2.", "RoofType2UI") With {.Description = "Roof Type on End # 2", .BindItemSource = NameOf(RoofType2List), .Col0Color = Brushes.Honeydew}
    Dim _hipPitchEnd2 As Double = 5
    Public Property HipPitchEnd2 As Double
        Get
            Return _hipPitchEnd2
        End Get
        Set(value As Double)
            _hipPitchEnd2 = value

            Me.Validate()
        End Set
    End Property

    ''' <summary>
    ''' Hip slope of End # 2 in radians, used to set back the End # 2 ridge along Y.
    ''' </summary>
    Private ReadOnly Property Hip2_Rad As Double
        Get
            ' The same clamp as for End # 1: a non-positive pitch becomes 0.01 through the
            ' property setter.
            If HipPitchEnd2 <= 0 Then HipPitchEnd2 = 0.01
            Return DegToRad(PitchToDeg(HipPitchEnd2))
        End Get
    End Property
    Public Property HipPitchEnd2UI As New UIEntry(Me, "HipPitchEnd2", UITypes.Text, Unit.Angular.Pitch, "HP2",
                                                     $"The pitch of hipped end # 2.", "HipPitchEnd2UI") With {.Description = "Hip Pitch on End # 2", .Col0Color = Brushes.Honeydew, .SetVisibility = Function(x As ClsLShaped) x.RoofType2 <> "Gabled"}
#End Region

    ''' <summary>
    ''' The smaller of L3 and L2; e.g. L2 100 and L3 50 give 50.
    ''' </summary>
    Public Overrides ReadOnly Property Least_Hor_Dim As Double
        Get
            Return Min(L3.Feet.Value, L2.Feet.Value)
        End Get
    End Property

    ''' <summary>
    ''' Unless Overhangs.Y is Nothing, the getter ignores _RHt and recomputes the ridge from L1 and
    ''' Slope1, so any stored value is replaced by this result.
    ''' </summary>
    Public Overrides Property RHt As Double
        Get
            Dim OH As ClsOverhang = Overhangs.Y
            If OH Is Nothing Then Return _RHt
            Select Case OH.OverhangType
                ' A soffit adds its width to End # 1's half width; at a 4:12 slope with L1 30 and
                ' a 2 ft soffit the rise is (15 + 2) / 3 = 5.667, giving a ridge of 25.667 over an
                ' eave of 20.
                Case "Soffit"
                    Dim Opposite As Double = (0.5 * L1.Feet + OH.Width) * Math.Tan(Slope_Main1_Rad)
                    Return EHt + Opposite
                Case Else
                    ' Without a soffit only the half width counts: (0.5 * 30) / 3 = 5, giving a
                    ' ridge of 25.
                    Dim Opposite As Double = (0.5 * L1.Feet) * Math.Tan(Slope_Main1_Rad)
                    Return EHt + Opposite
            End Select
        End Get
        Set(value As Double)

            ' Entering a ridge height makes it the stored input, so both pitches are back-solved
            ' from it over their own half widths plus the soffit width.
            RE = "Ridge"
            _RHt = value
            _Pitch1 = (12 * (_RHt - EHt)) / (L1.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Pitch2 = (12 * (_RHt - EHt)) / (L4.Feet / 2 + Overhang_Walls.WidthSoffit)
            _Slope1 = PitchToDeg(_Pitch1)
            _Slope2 = PitchToDeg(_Pitch2)

            Me.Validate()
        End Set
    End Property

    Public Overrides Property SlopeValue As Double
        Get
            ' The reported slope is always the flatter of the two wings; e.g. slopes of 18.4° and
            ' 14.0° report 14.0°.
            _SlopeValue = Min(Slope1, Slope2)
            Return _SlopeValue
        End Get
        Set(value As Double)
            ' The value passed in is ignored; the setter only recomputes the minimum and then,
            ' when validation is on, revalidates and refreshes the components and cladding view.
            _SlopeValue = Min(Slope1, Slope2)
            If DisableValidation Then Return
            Validate()

            MainMenuGlobal.RefreshCC()
        End Set
    End Property

    ''' <summary>
    ''' Gives the mean roof height h and, when Output is supplied, logs the values and the rule
    ''' used.
    ''' </summary>
    Public Overrides Function Ht(Optional ByVal Output As ClsOutput_Collection = Nothing) As Double
        ' A manual override takes priority over the geometry.
        If Htover Then
            Output?.Add("h", "Mean Roof Height manually specified by User", Htman, "ENGLISH", Unit.Length.Ft_m_3places)

            Return Htman
        End If

        ' With both slopes zero there is no rise, so the eave height is returned.
        If IsZero(Slope1) AndAlso IsZero(Slope2) Then
            Output?.Add("h", "Mean Roof Height", EHt, "ENGLISH", Unit.Length.Ft_m_3places)

            Return EHt
        End If

        ' With both slopes at 10° or less, h is also the eave height; one steeper wing is enough
        ' to move on to the mean.
        If IsLessThanOrEqual(Slope1, 10) AndAlso IsLessThanOrEqual(Slope2, 10) Then
            Output?.Add("h", "Mean Roof Height: Both Slopes ≤ 10° use Eave Height", EHt, "ENGLISH", Unit.Length.Ft_m_3places)

            Return EHt
        End If
        ' The average of ridge and eave, e.g. (25 + 20) / 2 = 22.5; RHt here is the overhang-aware
        ' getter, not the stored field.
        Dim hmean = 0.5 * (RHt + EHt)
        Output?.Add("EHt", "Eave Height", EHt, "ENGLISH", Unit.Length.Ft_m_3places)
        Output?.Add("RHt", "Ridge Height", RHt, "ENGLISH", Unit.Length.Ft_m_3places)
        Output?.Add("h", "Mean Roof Height:  0.5*(EHt+RHt)", hmean, "ENGLISH", Unit.Length.Ft_m_3places)

        Return hmean
    End Function

#Region "Overhang"
    ''' <summary>
    ''' With the standard overhang layout one "All" overhang serves every edge; otherwise the
    ''' separate wall overhang is used.
    ''' </summary>
    Private ReadOnly Property Overhang_Walls As ClsOverhang
        Get
            Return If(Overhangs.IsStd, Overhangs.All, Overhangs.Walls)
        End Get
    End Property

    ''' <summary>
    ''' The end overhangs fall back to the shared wall overhang in the standard layout, so geometry
    ''' code can read either without checking the mode.
    ''' </summary>
    Public ReadOnly Property Overhang_End1 As ClsOverhang
        Get
            Return If(Overhangs.IsStd, Overhang_Walls, Overhangs.End1_NegY)
        End Get
    End Property

    Public ReadOnly Property Overhang_End2 As ClsOverhang
        Get
            Return If(Overhangs.IsStd, Overhang_Walls, Overhangs.End2_NegX)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The order here is the row order of the input grid: dimensions first, then each wing's pitch,
    ''' slope, type and hip pitch, then overhang, enclosure and height/area groups.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return IEntries(New Object() {HelpButtonUI, RHtUI, EhtUI, L1, L2, L3, L4,
                                          Pitch1UI, Slope1UI, RoofType1UI, HipPitchEnd1UI,
                                          Pitch2UI, Slope2UI, RoofType2UI, HipPitchEnd2UI,
                                          UIEntriesOH, UIEntriesPartialEncl, UIEntriesHtRA})
        End Get
    End Property

    ''' <summary>
    ''' Builds the help page from the same entries shown in the grid, with the L-shaped key image
    ''' added.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0,
                                            Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim ImagesOutput = New ClsOutput_Collection
            ImagesOutput.AddImage("LShapedBuilding", 350, HorizontalAlignment.Center)

            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "L-Shaped Building", "L-Shaped Building", "",
                                                     "A special template offered in the Pro version of ZalsaFen that addresses an 'L' Shaped building.",
                                                     ImagesOutput,
                                                     TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    ''' <summary>
    ''' Central update after any input change; DisableValidation guards against re-entry, since the
    ''' property sets and refreshes below would otherwise call Validate again.
    ''' </summary>
    Public Overrides Sub Validate()
        If Not DisableValidation Then
            DisableValidation = True
            ' The sub-buildings are synced before errors are cleared and rechecked, so they
            ' already hold the new geometry when the wider building validation below runs.
            BuildingUpdate()
            MyBase.ClearErrorsAll()

            ' Each plan length must be positive; the last argument is the tolerance used for the
            ' comparison.
            L1.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            L2.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            L3.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            L4.Feet.ValueMeets(">", 0, "", True, False, 0.01)
            ' L3 must exceed L1; when it does not, the wings do not form an L, and this message
            ' explains why.
            L3.Feet.ValueMeets(">", CDbl(L1.Feet), "If L3 is less or equal to L1 then it is not technically an L-Shaped building", True, True, 0.01)

            ' Hip limits are checked only for hipped ends.
            If RoofType1 <> "Gabled" Then
                MyBase.ValueMeets("HipPitchEnd1", HipPitchEnd1, ">", 0, Unit.None.Places4, Header, "", True, False, 0.01)
                MyBase.ValueMeets("HipPitchEnd1", HipPitchEnd1, "<=", 6.92, Unit.None.Places4, Header, "", False, True, 0.01)
                MyBase.ValueMeets("HipPitchEnd1", HipPitchEnd1, "<", 68755, Unit.None.Places4, Header, "", False, False, 0.01)
                ' The lowest hip pitch at which End # 1's hip still meets the End # 2 roof: the
                ' ridge rise over the run from End # 1 to the ridge of End # 2. E.g. rise 5, L2
                ' 100, L4 40 and no overhang give 12 * 5 / 80 = 0.75, so a hip pitch of 0.75 or
                ' less is an error.
                Dim minPitch1 As Double = 12 * (_RHt - EHt) / (L2.Feet - L4.Feet / 2 + Overhang_End1.Width)
                If minPitch1 > HipPitchEnd1 Then
                    ' The message shows the required minimum to two decimals.
                    MyBase.AddError("HipPitchEnd1", $"End 1 Hip Pitch is too low to allow End 1 and End 2 Roofs to intersect.  (HS1) Hip Pitch on End # 1 must be > {minPitch1:0.##}", Header)
                End If
            End If

            If RoofType2 <> "Gabled" Then
                MyBase.ValueMeets("HipPitchEnd2", HipPitchEnd2, ">", 0, Unit.None.Places4, Header, "", True, False, 0.01)
                MyBase.ValueMeets("HipPitchEnd2", HipPitchEnd2, "<=", 6.92, Unit.None.Places4, Header, "", False, True, 0.01)
                MyBase.ValueMeets("HipPitchEnd2", HipPitchEnd2, "<", 68755, Unit.None.Places4, Header, "", False, False, 0.01)
                ' Same check for End # 2, with the run from End # 2 to End # 1's ridge: L3 - L1 /
                ' 2 plus the End # 2 overhang.
                Dim minPitch2 As Double = 12 * (_RHt - EHt) / (L3.Feet - L1.Feet / 2 + Overhang_End2.Width)
                If minPitch2 > HipPitchEnd2 Then
                    MyBase.AddError("HipPitchEnd2", $"End 2 Hip Pitch is too low to allow End 1 and End 2 Roofs to intersect.  (HS2) Hip Pitch on End # 2 must be > {minPitch2:0.##}", Header)
                End If
            End If

            ' The wider building and the criteria are revalidated only when the standard object
            ' exists, which it may not during startup.
            If MainMenuGlobal.ASCE IsNot Nothing Then
                MainMenuGlobal.ASCE.Standard.Building.Validate()
                MainMenuGlobal.ASCE.Settings.ValidateCriteria()
            End If

            ' The derived values were written through their fields, so these notifications make
            ' bound controls reread them.
            RaisePropertyChanged("HipPitchEnd1")
            RaisePropertyChanged("HipPitchEnd2")
            RaisePropertyChanged("Slope1")
            RaisePropertyChanged("Slope2")
            RaisePropertyChanged("Pitch1")
            RaisePropertyChanged("Pitch2")
            RaisePropertyChanged("RHt")
            IEntryHelper.RaisePropertyChangedAll(Me)

            ' Redraw the 3D model and the C&C diagram, recheck settings and recolor tabs;
            ' DisableValidation is cleared last so these calls cannot re-enter.
            EyeShotWind1.UpdateEyeshot()
            MainMenuGlobal.MainWindowCCDiagramUpdate()
            MainMenuGlobal.ASCE?.Settings.ValidateCriteria()
            MainMenuGlobal.ASCE?.CCSettings.Validate()
            MainMenuGlobal.MainWindowMaster?.UpdateTabColor()
            DisableValidation = False
        End If
    End Sub

    ''' <summary>
    ''' Copies this building's geometry into the component and cladding sub-buildings named "End 1"
    ''' and "End 2", each set up as its own gabled or hipped building.
    ''' </summary>
    Private Sub BuildingUpdate()
        ' If there is no location list or no "End 1" building, nothing is synced.
        Dim BuildingEnd1 As ClsBuilding = CC.CCLocations?.GetBuilding("End 1")
        If BuildingEnd1 IsNot Nothing Then
            ' The sub-building's roof type follows the wing's type; only the matching Gabled or
            ' Hipped child is filled in.
            If RoofType1 = "Gabled" Then
                BuildingEnd1.RoofType = "Gabled"
                With BuildingEnd1.Gabled
                    .Overhangs = Overhangs.Clone()
                    .Eht = EHt
                    .W.Feet.Value = CDbl(L1.Feet)
                    ' RE is set to "Ridge" before RHt is assigned, so the child records the ridge
                    ' as its entered value; its width is L1 and its slope is End # 1's slope.
                    .RE = "Ridge"
                    .RHt = RHt
                    .SlopeValue = Slope1
                End With
            Else
                BuildingEnd1.RoofType = "Hipped"
                With BuildingEnd1.Hipped
                    .Overhangs = Overhangs.Clone()
                    .Eht = EHt
                    .W.Feet.Value = CDbl(L1.Feet)
                    .RE = "Ridge"
                    .RHt = RHt
                    .SlopeValue = Slope1
                End With
            End If

            ' End # 2 gets the same treatment with L4 as its width and Slope2 as its slope,
            ' sharing the same eave and ridge.
            Dim BuildingEnd2 As ClsBuilding = CC.CCLocations?.GetBuilding("End 2")
            If RoofType2 = "Gabled" Then
                BuildingEnd2.RoofType = "Gabled"
                With BuildingEnd2.Gabled
                    .Overhangs = Overhangs.Clone()
                    .Eht = EHt
                    .W.Feet.Value = CDbl(L4.Feet)
                    .RE = "Ridge"
                    .RHt = RHt
                    .SlopeValue = Slope2
                End With
            Else
                BuildingEnd2.RoofType = "Hipped"
                With BuildingEnd2.Hipped
                    .Overhangs = Overhangs.Clone()
                    .Eht = EHt
                    .W.Feet.Value = CDbl(L4.Feet)
                    .RE = "Ridge"
                    .RHt = RHt
                    .SlopeValue = Slope2
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets default geometry without running validation on each step.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Kept True until the end so the assignments below do not start Validate before the object
        ' is complete.
        DisableValidation = True
        ' Initialize The Base to L-Shaped
        Header = "L-Shaped Roof"
        RoofTypeName = "L-Shaped"

        ' Defaults: eave 20 ft, ridge 25 ft, both ends gabled.
        _Eht = 20
        _RHt = 25
        _Pitch = 5
        _RoofType1 = "Gabled"
        _RoofType2 = "Gabled"
        _KeyDiagram = "pack://application:,,,/ZalsaFen;component/Resources/General/LShaped/LShapedBuilding.png"

        ' The overhang collection is built in its "L-Shaped" form, which supplies the End1 and
        ' End2 members used throughout this class.
        Overhangs = New ClsOverhang_Collection("L-Shaped")
        W_Validation = False
        L_Validation = False
        DisableValidation = False

    End Sub

#Region "L-Shaped Building MWFRS Coefficients"

    ''' <summary>
    ''' Reads or writes this building's settings with the given key prefix; the last argument of
    ''' each LineIO call is its default.
    ''' </summary>
    Public Overrides Sub FileIO(ByVal prefix As String)
        Parapet.FileIO(prefix)
        Overhangs.FileIO(prefix)

        ' Manual height and roof area overrides are handled together with their checkboxes.
        Htover.All.LineIO($"{prefix}Override_Ht_Checkbox", False)
        LineIO($"{prefix}Override_Ht", _Htman, 0)
        RAover.All.LineIO($"{prefix}Override_RoofArea_Checkbox", False)
        LineIO($"{prefix}Override_RoofArea", _RAman, 0)

        ' Dimensions and eave height are handled before the entry type, so a pitch, slope or ridge
        ' value restored through its property is derived from the loaded sizes.
        L1.Feet.LineIO($"{prefix}L1", 30)
        L2.Feet.LineIO($"{prefix}L2", 100)
        L3.Feet.LineIO($"{prefix}L3", 50)
        L4.Feet.LineIO($"{prefix}L4", 40)
        LineIO($"{prefix}EaveHt", _Eht, 20)

        ' Only the value named by RE is kept in the file; the other pitch, slopes and ridge are
        ' derived again from it.
        LineIO($"{prefix}EntryType", RE, $"Pitch1")
        Select Case RE
            Case "Ridge"
                LineIO($"{prefix}RidgeHt", RHt, 30)
            Case $"Pitch1"
                LineIO($"{prefix}PitchEnd1", Pitch1, 1)
            Case $"Slope1"
                LineIO($"{prefix}SlopeEnd1", Slope1, 30)
            Case $"Pitch2"
                LineIO($"{prefix}PitchEnd2", Pitch2, 1)
            Case $"Slope2"
                LineIO($"{prefix}SlopeEnd2", Slope2, 30)
        End Select

        ' Roof types and hip pitches go through their fields, so no Validate runs while a file is
        ' read; the default hip pitch is 8.
        LineIO($"{prefix}End1", _RoofType1, "Gabled")
        LineIO($"{prefix}Hip_Slope_End1", _hipPitchEnd1, 8.0)
        LineIO($"{prefix}End2", _RoofType2, "Gabled")
        LineIO($"{prefix}Hip_Slope_End2", _hipPitchEnd2, 8.0)


    End Sub

#Region "Eave Height Adjusted for Overhang"
    ''' <summary>
    ''' Eave height where the roof plane crosses the wall line, taken from the wall overhang at End
    ''' # 1's slope; without an overhang it is the plain eave height.
    ''' </summary>
    Public Function EHt_Adj() As Double
        If Overhang_Walls Is Nothing Then Return EHt

        Return Overhang_Walls.HtAtWall(EHt, Slope1)
    End Function
    ''' <summary>
    ''' Gives the same value as EHt_Adj: wall overhang at Slope1.
    ''' </summary>
    Public Function EHtAdjEnd1() As Double
        If Overhang_Walls Is Nothing Then Return EHt

        Return Overhang_Walls.HtAtWall(EHt, Slope1)
    End Function
    ''' <summary>
    ''' Same, but at End # 2's slope.
    ''' </summary>
    Public Function EHtAdjEnd2() As Double
        If Overhang_Walls Is Nothing Then Return EHt

        Return Overhang_Walls.HtAtWall(EHt, Slope2)
    End Function

#End Region


    ''' <summary>
    ''' Builds the roof and overhang surfaces as panels, working from numbered points with the plan
    ''' corner at the origin, then shifting them so the ridge intersection sits at X = 0, Y = 0.
    ''' </summary>
    Public Function Generate_Roof_Panels() As ClsPanel_Collection

        ' Each index names a point; the faces below refer to these indices, so moving a point
        ' changes every face that uses it.
        Dim XArr(100) As Point3D

        ' Points 6 to 11 are the six L corners at the adjusted eave. With L1 30, L2 100, L3 50 and
        ' L4 40 they are (0,20), (0,50), (100,50), (100,0), (60,0) and (60,20).
        XArr(6) = New Point3D(0, (L3.Feet - L1.Feet), EHt_Adj())
        XArr(7) = New Point3D(0, L3.Feet, EHt_Adj())
        XArr(8) = New Point3D(L2.Feet, L3.Feet, EHt_Adj())
        XArr(9) = New Point3D(L2.Feet, 0, EHt_Adj())
        XArr(10) = New Point3D((L2.Feet - L4.Feet), 0, EHt_Adj())
        XArr(11) = New Point3D((L2.Feet - L4.Feet), (L3.Feet - L1.Feet), EHt_Adj())
        Dim eWall As Double
        Dim eEnd1 As Double

        ' Point 12 starts the End # 1 ridge, at the wall for a gable; e.g. (0, 35).
        If RoofType1 = "Gabled" Then
            XArr(12) = New Point3D(0, (L3.Feet - L1.Feet / 2), RHt)
        Else
            ' For a hip, the eave under the hip is taken at the hip slope through the End # 1
            ' overhang, or plain EHt when there is none.
            eWall = If(Overhang_End1 IsNot Nothing, Overhang_End1.HtAtWall(EHt, PitchToDeg(HipPitchEnd1)), EHt)
            ' The hip climbs from that eave to the ridge, so the ridge starts inset by rise / tan;
            ' e.g. rise 5 at a 5:12 hip gives 5 / (5 / 12) = 12 ft.
            Dim x1 As Double = (RHt - eWall) / Math.Tan(Hip1_Rad)
            XArr(12) = New Point3D(x1, (L3.Feet - L1.Feet / 2), RHt)
        End If
        ' Point 13 is where the two ridges meet, (L2 - L4 / 2, L3 - L1 / 2), e.g. (80, 35); after
        ' the shift it becomes the origin.
        XArr(13) = New Point3D((L2.Feet - L4.Feet / 2), (L3.Feet - L1.Feet / 2), RHt)
        ' Point 14 starts the End # 2 ridge: at Y = 0 for a gable, or set back along Y by the End
        ' # 2 hip run.
        If RoofType2 = "Gabled" Then
            XArr(14) = New Point3D((L2.Feet - L4.Feet / 2), 0, RHt)
        Else
            eWall = If(Overhang_End2 IsNot Nothing, Overhang_End2.HtAtWall(EHt, PitchToDeg(HipPitchEnd2)), EHt)
            Dim x3 As Double = (RHt - eWall) / Math.Tan(Hip2_Rad)
            XArr(14) = New Point3D((L2.Feet - L4.Feet / 2), x3, RHt)
        End If


#Region "Overhangs"
        ' Overhang points are built only when the wall overhang type is neither empty nor "None".
        If Not Overhang_Walls.OverhangType.In({"", "None"}) Then
            Dim EH_End_Corner As Double = Overhang_Walls.Width
            Dim eEnd2 As Double
            ' A soffit keeps its outer edge at the eave height; any other overhang continues the
            ' roof plane outward, dropping width * tan(slope); e.g. 2 ft at 4:12 drops 0.667 to
            ' 19.333.
            If Overhang_Walls.OverhangType = "Soffit" Then
                eEnd1 = EHt
            Else
                eEnd1 = EHt - Overhang_Walls.Width * Math.Tan(Slope_Main1_Rad)
            End If
            ' Both ends use the End # 1 drop.
            eEnd2 = eEnd1

            ' A gabled End # 1 keeps its side overhang edges at X = 0; a hipped one extends them
            ' out to the corner width.
            If RoofType1 = "Gabled" Then
                XArr(15) = New Point3D(0, (L3.Feet - L1.Feet - Overhang_Walls.Width), eEnd1)
                XArr(16) = New Point3D(0, (L3.Feet + Overhang_Walls.Width), eEnd1)
            Else
                XArr(15) = New Point3D(-EH_End_Corner, (L3.Feet - L1.Feet - Overhang_Walls.Width), eEnd1)
                XArr(16) = New Point3D(-EH_End_Corner, (L3.Feet + Overhang_Walls.Width), eEnd1)
            End If

            ' Points 15 to 30 lie on the outer edge of the overhang; 17 is the far outside corner
            ' at (L2 + w, L3 + w).
            XArr(17) = New Point3D((L2.Feet + EH_End_Corner), (L3.Feet + EH_End_Corner), eEnd2)

            XArr(20) = New Point3D((L2.Feet - L4.Feet - Overhang_Walls.Width), (L3.Feet - L1.Feet - EH_End_Corner), eEnd2)
            XArr(62) = New Point3D((L2.Feet - L4.Feet), (L3.Feet - L1.Feet - EH_End_Corner), EHt)
            ' These extra points use indices above 40, which the shift loop below does not touch.
            XArr(71) = XArr(16)
            XArr(81) = New Point3D(L2.Feet, L3.Feet + EH_End_Corner, EHt)
            XArr(82) = New Point3D(L2.Feet + EH_End_Corner, L3.Feet, EHt)


            If RoofType2 = "Gabled" Then
                XArr(18) = New Point3D((L2.Feet + EH_End_Corner), 0, eEnd2)
                XArr(19) = New Point3D((L2.Feet - L4.Feet - EH_End_Corner), 0, eEnd2)
            Else
                XArr(18) = New Point3D((L2.Feet + EH_End_Corner), -EH_End_Corner, EHt_Adj())
                XArr(19) = New Point3D((L2.Feet - L4.Feet - EH_End_Corner), -EH_End_Corner, EHt_Adj())
            End If

            ' Points 21 to 23 form the End # 1 overhang edge: for a gable, 22 rises to the ridge;
            ' for a hip, all three stay at the overhang eave.
            If RoofType1 = "Gabled" Then
                XArr(21) = New Point3D(-Overhang_End1.Width, (L3.Feet - L1.Feet - Overhang_Walls.Width), eEnd1)
                XArr(22) = New Point3D(-Overhang_End1.Width, (L3.Feet - L1.Feet / 2), RHt)
                XArr(23) = New Point3D(-Overhang_End1.Width, (L3.Feet + EH_End_Corner), eEnd1)
            ElseIf RoofType1 = "Hipped" Then
                XArr(21) = New Point3D(-EH_End_Corner, (L3.Feet - L1.Feet - EH_End_Corner), eEnd1)
                XArr(22) = New Point3D(-EH_End_Corner, (L3.Feet - L1.Feet / 2), eEnd1)
                XArr(23) = New Point3D(-EH_End_Corner, (L3.Feet + EH_End_Corner), eEnd1)
            End If
            ' Points 29 and 30 are where the side overhangs meet X = 0; the overhang faces near
            ' End # 1 use them.
            XArr(29) = New Point3D(0, (L3.Feet - L1.Feet - Overhang_Walls.Width), eEnd1)
            XArr(30) = New Point3D(0, (L3.Feet + Overhang_Walls.Width), eEnd1)

            ' The End # 2 overhang points mirror End # 1 along Y; 31 and 32 exist only for a
            ' gabled End # 2.
            If RoofType2 = "Gabled" Then
                XArr(24) = New Point3D((L2.Feet - L4.Feet - EH_End_Corner), -Overhang_End2.Width, eEnd2)
                XArr(25) = New Point3D((L2.Feet - L4.Feet / 2), -Overhang_End2.Width, RHt)
                XArr(26) = New Point3D((L2.Feet + EH_End_Corner), -Overhang_End2.Width, eEnd2)
                XArr(31) = New Point3D((L2.Feet - L4.Feet), -Overhang_Walls.Width, EHt_Adj())
                XArr(32) = New Point3D((L2.Feet), -Overhang_Walls.Width, EHt_Adj())
            ElseIf RoofType2 = "Hipped" Then
                XArr(24) = New Point3D((L2.Feet - L4.Feet - EH_End_Corner), -EH_End_Corner, eEnd2)
                XArr(25) = New Point3D((L2.Feet - L4.Feet / 2), -EH_End_Corner, RHt)
                XArr(26) = New Point3D((L2.Feet + EH_End_Corner), -EH_End_Corner, eEnd2)
            End If
            XArr(27) = New Point3D((L2.Feet - L4.Feet - Overhang_Walls.Width), 0, eEnd2)
            XArr(28) = New Point3D((L2.Feet + Overhang_Walls.Width), 0, eEnd2)
        End If
#End Region


        ' Moving points 1 to 40 by the ridge intersection puts it at the origin, e.g. (80, 35)
        ' becomes (0, 0); the walls, dimensions and windward distances all use this frame.
        For i As Integer = 1 To 40
            If XArr(i) IsNot Nothing Then
                XArr(i).X -= (L2.Feet - L4.Feet / 2)
                XArr(i).Y -= (L3.Feet - L1.Feet / 2)
            End If
        Next


        ' The panel collection reads corners by index from this array.
        Dim Col As New ClsPanel_Collection With {
                    .Point3DArray = XArr
                }
        ' The four main roof planes: two on End # 1's ridge (-Y, +Y) and two on End # 2's ridge
        ' (-X, +X), each joined at point 13.
        Col.AddTrap("Roof_-Y", 6, 11, 12, 13)
        Col.AddTrap("Roof_+Y", 8, 7, 13, 12)
        ' When L1 equals L3, points 10 and 11 coincide at Y = 0, so the inner -X plane becomes a
        ' triangle.
        If L1.Feet.IsEqual(L3.Feet.Value, 0.01) Then
            Col.AddTri("Roof_-X", 11, 14, 13)
        Else
            Col.AddTrap("Roof_-X", 11, 10, 13, 14)
        End If
        Col.AddTrap("Roof_+X", 9, 8, 14, 13)

        ' A hipped end adds its triangular hip face between the two eave corners and the set-back
        ' ridge start.
        If RoofType1 = "Hipped" Then
            Col.AddTri("RoofLocations.End1", 7, 6, 12)
        End If
        If RoofType2 = "Hipped" Then
            Col.AddTri("RoofLocations.End2", 10, 9, 14)
        End If

        ' With no overhang on the walls or either end, only the roof planes are returned.
        If Overhang_Walls.OverhangType = "None" AndAlso Overhang_End1.OverhangType = "None" AndAlso Overhang_End2.OverhangType = "None" Then
            Return Col
        End If

        ' The soffit depth is the gap between the adjusted eave and the overhang edge height;
        ' SoffVector pushes the soffit copies down by it. It is zero for a soffit-type overhang
        ' whose edge sits at EHt.
        Dim SoffitThick As Double = EHt_Adj() - eEnd1
        Dim SoffVector As New Point3D(0, 0, -SoffitThick)

        ' Side overhang strips connect the outer edge points to the eave corners; soffit types add
        ' a copy of each, moved by SoffVector.
        If Not Overhang_Walls.OverhangType.In({"", "None"}) Then
            Col.AddTrap("OH_-Y", 29, 20, 6, 11)
            Col.AddTrap("OH_-X", 20, 27, 11, 10)
            Col.AddTrap("OH_+Y", 17, 30, 8, 7)
            Col.AddTrap("OH_+X", 8, 9, 17, 28)
            If Overhang_Walls.OverhangType = "Soffit" Then
                Col.AddTrap("Soffit_-Y", 29, 20, 6, 11, SoffVector)
                Col.AddTrap("Soffit_-X", 20, 27, 11, 10, SoffVector)
                Col.AddTrap("Soffit_+Y", 17, 30, 8, 7, SoffVector)
                Col.AddTrap("Soffit_+X", 17, 28, 8, 9, SoffVector)
            End If
            ' End # 1 overhangs: a gable gets two sloped rake strips meeting at the ridge point,
            ' while a hip gets one flat strip plus two corner triangles.
            If RoofType1 = "Gabled" And Overhang_End1.OverhangType <> "None" Then
                Col.AddTrap("OH_END1_-Y", 29, 12, 21, 22)
                Col.AddTrap("OH_END1_+Y", 12, 30, 22, 23)
            ElseIf RoofType1 = "Hipped" And Overhang_End1.OverhangType <> "None" Then
                Col.AddTrap("OH_END1_-X", 23, 21, 7, 6)
                Col.AddTri("OH_+Y", 7, 30, 23)
                Col.AddTri("OH_-Y", 29, 6, 21)
                If Overhang_Walls.OverhangType = "Soffit" Then
                    Col.AddTrap("Soffit_-X", 23, 21, 7, 6, SoffVector)
                    Col.AddTri("Soffit_-X", 7, 30, 23, SoffVector)
                    Col.AddTri("Soffit_-X", 6, 29, 21, SoffVector)
                End If
            End If

            ' End # 2 overhangs: a gable gets four strips split at points 31 and 32, while a hip
            ' gets one strip plus corner triangles, as at End # 1.
            If RoofType2 = "Gabled" And Overhang_End2.OverhangType <> "None" Then
                Col.AddTrap("OH_END2_-X", 31, 25, 10, 14)
                Col.AddTrap("OH_END2_-X", 24, 31, 27, 10)
                Col.AddTrap("OH_END2_+X", 25, 32, 14, 9)
                Col.AddTrap("OH_END2_+X", 32, 26, 9, 28)
            ElseIf RoofType2 = "Hipped" And Overhang_End2.OverhangType <> "None" Then
                Col.AddTrap("OH_END2_-X", 24, 26, 10, 9)
                Col.AddTri("OH_-X", 27, 10, 24)
                Col.AddTri("OH_+X", 9, 28, 26)
                If Overhang_Walls.OverhangType = "Soffit" Then
                    Col.AddTrap("Soffit_-X", 24, 26, 10, 9, SoffVector)
                    Col.AddTri("Soffit_-X", 10, 27, 24, SoffVector)
                    Col.AddTri("Soffit_-X", 9, 28, 26, SoffVector)
                End If
            End If
        End If

        Return Col
    End Function

    ''' <summary>
    ''' Returns all building panels: four straight walls, one wall for each end (gabled or
    ''' rectangular) and the roof panels, all in the frame centred on the ridge intersection.
    ''' </summary>
    Public Overrides Function Panels() As ClsPanel_Collection
        Dim Col As New ClsPanel_Collection

        ' Wall sizes use the distances from the origin to each edge, e.g. L1/2 = 15 and L2 - L4/2
        ' = 80.
        Call Col.Add_Wall_Rect("Wall_+Y", L1.Feet / 2, L4.Feet / 2, L2.Feet - L4.Feet / 2, EHt, 0)
        Call Col.Add_Wall_Rect("Wall_+X", L4.Feet / 2, L3.Feet - L1.Feet / 2, L1.Feet / 2, EHt, 0)

        ' The -Y and -X walls use the _Act variant with negated offsets, as they lie on the
        ' negative side of the origin.
        Call Col.Add_Wall_Rect_Act("Wall_-Y", L1.Feet / 2, -(L2.Feet - L4.Feet / 2), -(L4.Feet / 2), EHt)
        Call Col.Add_Wall_Rect_Act("Wall_-X", L4.Feet / 2, -(L1.Feet / 2), -(L3.Feet - L1.Feet / 2), EHt)


        ' A gabled End # 1 wall rises to the ridge between its two side overhangs; a hipped end
        ' wall is a plain rectangle up to the eave.
        If RoofType1 = "Gabled" Then
            Call Col.Add_Wall_GabledEnd("Wall_-X", Overhangs.End1_PosY, Overhangs.End1_NegY, L2.Feet - L4.Feet / 2, RHt, EHt, CDbl(L1.Feet), 0)
        Else
            Call Col.Add_Wall_Rect("Wall_-X", L2.Feet - L4.Feet / 2, L1.Feet / 2, L1.Feet / 2, EHt, 0)
        End If
        If RoofType2 = "Gabled" Then
            Call Col.Add_Wall_GabledEnd("Wall_-Y", Overhangs.End2_NegX, Overhangs.End2_PosX, L3.Feet - L1.Feet / 2, RHt, EHt, CDbl(L4.Feet), 0)
        Else
            Call Col.Add_Wall_Rect("Wall_-Y", L3.Feet - L1.Feet / 2, L4.Feet / 2, L4.Feet / 2, EHt, 0)
        End If
        ' The roof panels come last, after all walls.
        Col.Add(Generate_Roof_Panels())
        Return Col
    End Function

    ''' <summary>
    ''' Builds the dimension lines for L1 to L4 and the eave and ridge heights, placed on the
    ''' building's edges in the same shifted frame.
    ''' </summary>
    Public Overrides Function DimensionsEntities(ByVal TextSize As Double) As EntityList
        Dim EntList As New EntityList
        Dim CET As New ClsEntityTransformation
        ' L1 is drawn across End # 1 at X = L4/2 - L2, e.g. 20 - 100 = -80, which is X = 0 moved
        ' by the -80 shift.
        EntList.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.YX,
                                               New Point3D(L4.Feet / 2 - L2.Feet, -L1.Feet / 2, 0),
                                               New Point3D(L4.Feet / 2 - L2.Feet, L1.Feet / 2, 0),
                                               L1.Feet, Unit.Length.Ft_m_3places, "L1", CET, TextSize,
                                               -0.15 * L4.Feet, True, True, True, True), "Dimensions")
        EntList.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.XY, New Point3D(L4.Feet / 2 - L2.Feet, L1.Feet / 2, 0), New Point3D(L4.Feet / 2, L1.Feet / 2, 0), L2.Feet, Unit.Length.Ft_m_3places, "L2", CET, TextSize, 0.25 * L1.Feet, True, True, False, True),
                                                 "Dimensions")
        EntList.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.YX, New Point3D(L4.Feet / 2, -L3.Feet + L1.Feet / 2, 0), New Point3D(L4.Feet / 2, L1.Feet / 2, 0), L3.Feet, Unit.Length.Ft_m_3places, "L3", CET, TextSize, 0.25 * L4.Feet, True, True, True, True),
                    "Dimensions")
        EntList.Add(DimensionHorizontal.Create(devDept.Geometry.Plane.XY, New Point3D(-L4.Feet / 2, (-L3.Feet + L1.Feet / 2), 0), New Point3D(L4.Feet / 2, -L3.Feet + L1.Feet / 2, 0), L4.Feet, Unit.Length.Ft_m_3places, "L4", CET, TextSize, -0.25 * L3.Feet, True, True, False, True),
                                                 "Dimensions")


        ' Heights come from the active building in MainMenuGlobal.ASCE rather than from this
        ' instance's fields.
        Dim EHz As Double = MainMenuGlobal.ASCE.Standard.Building.EHt
        Dim RHz As Double = MainMenuGlobal.ASCE.Standard.Building.RHt

        EntList.Add(DimensionVertical.Create(devDept.Geometry.Plane.ZY, New Point3D(L4.Feet / 2, L1.Feet / 2, 0), New Point3D(L4.Feet / 2, L1.Feet / 2,
                                             EHz), EHz, Unit.Length.Ft_m_3places, "EHt", CET, TextSize, 0.25 * L3.Feet, True, True), "Dimensions")
        ' The ridge dimension is drawn only when the ridge is above the eave.
        If EHz < RHz Then
            EntList.Add(DimensionVertical.Create(devDept.Geometry.Plane.ZY, New Point3D(L4.Feet / 2, L1.Feet / 2 - L3.Feet, 0), New Point3D(L4.Feet / 2, L1.Feet / 2 - L3.Feet, RHz), RHz, Unit.Length.Ft_m_3places, "RHt", CET, TextSize, -0.5 * L3.Feet, True, True), "Dimensions")
        End If

        Return EntList

    End Function

#Region "Length of Ridge and Width of Normal to Building"
    ''' <summary>
    ''' L2 counts as the ridge length and L3 as the width normal to it.
    ''' </summary>
    Public Overrides Function Length_Of_Ridge() As Double
        Return L2.Feet.Value
    End Function
    Public Overrides Function WidthNorm_To_Ridge() As Double
        Return L3.Feet.Value
    End Function

#End Region

    ''' <summary>
    ''' Distance from the windward edge to the origin at the ridge intersection, plus that edge's
    ''' overhang width; unknown directions give 0.
    ''' </summary>
    Public Overrides Function Dist_Windward_Edge_To_Centroid(ByVal WindDirection As String, ByVal Panel As ClsPanel) As Double
        Select Case WindDirection
            ' For +X wind, panels on the End # 2 wing measure from the near edge, e.g. L4/2 = 20;
            ' the rest measure from End # 1, e.g. 100 - 20 = 80.
            Case "Parallel to Ridge", "Wind Dir +X"
                If Panel.Location = "RoofLocations.End2" OrElse Panel.Location = "OH_END2_-X" OrElse Panel.Location = "Roof_-X" OrElse Panel.Location = "Roof_+X" OrElse Panel.Location = "OH_-X" OrElse Panel.Location = "OH_+X" Then
                    Return L4.Feet / 2 + Overhangs.End1_NegX.Width
                Else
                    Return (L2.Feet - L4.Feet / 2) + Overhangs.End1_NegX.Width
                End If
            Case "Parallel to Ridge -X", "Wind Dir -X"
                Return L4.Feet / 2 + Overhangs.End1_NegX.Width
            Case "Normal to Ridge", "Wind Dir +Y"
                Return (L3.Feet - L1.Feet / 2) + Overhangs.End2_NegX.Width
            Case "Normal to Eave", "Wind Dir -Y"
                Return L1.Feet / 2 + Overhangs.Walls.Width
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Both roof Cp builders return Nothing for this shape.
    ''' </summary>
    Public Overrides Function Cp_Roof_ParRidge(ByVal WindDirection As String, ByVal determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, ByVal determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, ByVal determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward, Optional ByVal IsFloor As Boolean = False) As ClsCp_Roof_Collection
        Return Nothing
    End Function

    Public Overrides Function Cp_Roof_NormRidge(ByVal WindDirection As String, ByVal determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, ByVal determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, ByVal determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection
        Return Nothing
    End Function


    ''' <summary>
    ''' Fills the chapter 27 part 1 MWFRS list with four wind cases, one for each ±X and ±Y
    ''' direction.
    ''' </summary>
    Public Overrides Sub CreateMWFRSCh27Pt1Col()

        Dim ElevList1 As List(Of Double)
        Dim ElevList2 As List(Of Double)
        Dim ElevList3 As List(Of Double)
        Dim ElevList4 As List(Of Double)
        ' Elevation lists stop at the ridge when the windward end for that direction is a gable,
        ' since its wall goes up to the ridge; otherwise they stop at the eave.
        ElevList1 = If(Building.LShaped.RoofType1 = "Gabled", List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, RHt), List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, EHt))
        ElevList2 = List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, EHt)
        ElevList3 = List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, EHt)

        ElevList4 = If(Building.LShaped.RoofType2 = "Gabled", List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, RHt), List_InRange(MainMenuGlobal.ASCE.Elev_List, 0.0, EHt))


        ' X cases use Slope2 and pass L3 before L2; Y cases use Slope1 and pass L2 before L3.
        With MainMenuGlobal.ASCE.Standard.MWFRSCh27Pt1Col
            .ClearItems()
            .Add("MWFRS Wind Direction +X", Slope2, L3.Feet, L2.Feet, Building.Ht(Nothing), RoofArea.SquareFeet, "Wind Dir +X", Building, ElevList1, Nothing, Nothing)
            .Add("MWFRS Wind Direction -Y", Slope1, L2.Feet, L3.Feet, Building.Ht(Nothing), RoofArea.SquareFeet, "Wind Dir -Y", Building, ElevList2, Nothing, Nothing)
            .Add("MWFRS Wind Direction -X", Slope2, L3.Feet, L2.Feet, Building.Ht(Nothing), RoofArea.SquareFeet, "Wind Dir -X", Building, ElevList3, Nothing, Nothing)
            .Add("MWFRS Wind Direction +Y", Slope1, L2.Feet, L3.Feet, Building.Ht(Nothing), RoofArea.SquareFeet, "Wind Dir +Y", Building, ElevList4, Nothing, Nothing)
        End With
    End Sub

#Region "Wall Panels"
    ''' <summary>
    ''' Adds the interior wall panels to the wall groups set up by the base class.
    ''' </summary>
    Public Overrides Function WallPanels(ByVal Panels1 As ClsPanel_Collection, ByVal WindDirection As String, ByVal Zmax As Double, ByVal Zmin As Double,
                                         ByVal IsParapet As Boolean, ByVal IsSubStruc As Boolean) As ClsWallPanels

        Dim WallPans As ClsWallPanels = MyBase.WallPanels(Panels1, WindDirection, Zmax, Zmin, IsParapet, IsSubStruc)

        With WallPans
            ' For -Y and -X wind they are leeward, for +X wind windward within Zmax to Zmin, and
            ' for any other direction side walls.
            Select Case WindDirection
                Case "Normal to Eave", "Wind Dir -Y"
                    .Leeward.Add(Panels().Find_Panels("WallLocations.Interior", 0, 0))
                Case "Parallel to Ridge", "Wind Dir +X"
                    .Windward.Add(Panels().Find_Panels("WallLocations.Interior", Zmax, Zmin))
                Case "Parallel to Ridge -X", "Wind Dir -X"
                    .Leeward.Add(Panels().Find_Panels("WallLocations.Interior", 0, 0))
                Case Else
                    .Side.Add(Panels().Find_Panels("WallLocations.Interior", 0, 0))
            End Select

        End With
        Return WallPans
    End Function


#End Region

#End Region

End Class
