' Models an enclosed building with a circular-segment arched roof. It is defined by width W,
' length L, eave height Eht, arch rise H and radius R. It keeps R and H consistent with W and
' checks their ranges. It also builds the wall, roof and overhang panels and produces roof
' pressure-coefficient collections for wind parallel and normal to the ridge. Setting R or H
' recomputes the other from the chord relation and then calls Validate, which uses
' DisableValidation to block re-entry. SlopeValue, derived from W and R, feeds the Cp delegates,
' the overhang-height check, panel building and MWFRS setup.
Imports System.Windows
Imports System.Windows.Media
Imports ZalsaDex
Imports The_Units = ZalsaDex.PublicUnits

<Serializable>
Public Class ClsArched
    Inherits EnclosedRoofTypeBase
    Implements ZalsaDex.IUserInput

    ''' <summary>
    ''' UI entries bound by name to the "R" and "H" properties so the user can type either one; they
    ''' are built in the constructor and excluded from serialization.
    ''' </summary>
    <NonSerialized> Public Shadows WithEvents RUI As UIEntry
    <NonSerialized> Public Shadows WithEvents HUI As UIEntry

#Region " Property Entrys "
    Public Property SlopeOverride As Double
    Public ReadOnly Property Elevated As Boolean
        Get
            ' A positive eave height marks the building as raised on walls; this flag is passed to
            ' ClsMWFRSArched.
            Return Eht > 0
        End Get
    End Property
    Public Shadows Property R As Double
        Get
            Return _R
        End Get
        Set(ByVal Value As Double)

            ' The field is written first because the H calculation below reads R back through this
            ' property.
            _R = Value
            'Also correct H to keep the width the same.
            Dim a As Double = ((R ^ 2) - ((0.5 * W.Feet.Value) ^ 2)) ^ 0.5
            ' a is the distance from the circle centre to the chord of width W; the two segments
            ' have rises R+a and R-a, and Min keeps the shallower one. Example W=20, R=13:
            ' a=sqrt(169-100)=8.307, so H=4.693; with R=10, a=0 and H=10 (a semicircle). If R is
            ' below W/2 the root is of a negative number and H becomes NaN. Changing W later does
            ' not recompute R or H here.
            _H = Math.Min((R + a), (R - a))

            Validate()

        End Set
    End Property
    Public Overrides Property RHt() As Double
        Get
            ' Ridge height is Eht plus the segment rise R(1-cos(θ/2)), where θ is the chord angle.
            ' For W=20 and R=13, cos(θ/2)=8.307/13, so the rise is 4.693, the same as H from the R
            ' setter. The setter is empty, so assigned values are ignored.
            Return Eht + (R - (R * Math.Cos(Chord_Ang_Rad() * 0.5)))
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Shadows Property H As Double 'rise of the arch
        Get
            Return _H
        End Get
        Set(ByVal Value As Double)

            _H = Value
            'Also correct R to keep the width the same.
            _R = ((H ^ 2) + ((0.5 * W.Feet.Value) ^ 2)) / (2 * H)

            Validate()

        End Set
    End Property
    Public Overrides Property W As Units.Length
    Public Overrides Property L As Units.Length
#End Region

    ''' <summary>
    ''' _H and _R are backing fields shared by both setters. The constructor and FileIO write them
    ''' directly, which bypasses the recalculation and Validate calls in the setters.
    ''' </summary>
    Private _H As Double 'rise of the arch
    Private _R As Double 'radius of the arch

    Public Sub New()
        'R UIEntry
        RUI = New UIEntry(
            _ParentUserInput:=Me, sourceProperty:="R", uiType:=ZalsaDex.PublicConst.UITypes.Txt_Entry, unitType:=The_Units.Unit.Length.Ft_m_3places,
            headerText:="R", toolTip:="The Radius of the Arch, which is not necessarily the same as the Height of the Arch (H) shown.  If the Radius of the Arch is 1/2 of the building width, then the Radius (R) and Height (H) are the same value; however, for all other values of H that are less than W/2 the Radius (R) will be larger since the arch represents a segment of the total circle.  The Radius of Arch must be at least ½ of the Building Width (W) or greater.", memberName:="RUI") With {
            .Description = "Radius of the Arch",
            .Col0Color = Brushes.LightSlateGray
        }

        'h UIEntry
        HUI = New UIEntry(
            _ParentUserInput:=Me, sourceProperty:="H", uiType:=ZalsaDex.PublicConst.UITypes.Txt_Entry, unitType:=The_Units.Unit.Length.Ft_m_3places,
            headerText:="H", toolTip:="The Height of the Arch from the top of building wall to the peak of the arch, as shown in the image.  The Height of Arch (H) may not exceed ½ of Building Width (W).", memberName:="HUI") With {
            .Description = "Height of the Arch",
            .Col0Color = Brushes.LightSlateGray
        }

        ' The override runs when W is set. It recomputes the pitch from Eht and WidthSlope and
        ' stores the matching angle in _SlopeValue. The SlopeValue getter below recomputes
        ' _SlopeValue from W and R on each read unless SlopeOverride is set.
        W = New Units.Length(parent:=Me, Symbol:="W", Description:="Building Width", ToolTip:="Enter the width of the building which is the plan dimension in the plane of the arch.", parameter:="W") With {
            .Col0Color = Brushes.LightCyan,
            .BaseOverrideSet = Sub(x As ClsArched, Value As Double)
                                   x.SlopeUpdate()
                                   x._Pitch = PitchCalc(x.Eht, x.WidthSlope)
                                   x._SlopeValue = PitchToDeg(x._Pitch) 'this maybe superflous, but I do want to have _pitch correctly set up in it's proper place
                               End Sub,
            .SetDefaultFeetMeters = True
        }

        L = New Units.Length(parent:=Me, Symbol:="L", Description:="Building Length", ToolTip:="Enter the length of the building, which is the plan dimension that is along the length of the arch ridge.", parameter:="L") With {
            .Col0Color = Brushes.LightCyan,
            .SetDefaultFeetMeters = True
        }

        ' Zero means SlopeValue is derived from W and R; any positive value replaces that derived
        ' angle.
        SlopeOverride = 0.0 'arbitrarily picked.
        Header = "Arched Roof"
        RoofTypeName = "Arched"
        Overhangs = New ClsOverhang_Collection("Arched")
        W_Validation = False
        Slope_Validation = False
        RHt_Validation = False
        _Eht = 10.0 'set a default value for the eave height
        _H = 10.0 'set a default value for the Rise of arch
        W.Feet.Value = 20.0 'set a default value for the width
        L.Feet.Value = 50.0 'set a default value for the length
        ' These defaults form a semicircle (W=20, R=H=10), so R>=W/2 and H<=W/2 in Validate both
        ' hold exactly at their limits.
        _R = W.Feet / 2 'set a default value for the radius of the arch
        DisableValidation = False

    End Sub
    Private Function Chord_Ang_Rad() As Double

        Dim Output As Double

        'calculate the chord angle of the arch.
        Try
            '2*Asin((W/2)/R)

            Dim Val1 As Double = (0.5 * Me.W.Feet.Value)
            Dim Val2 As Double = R

            ' The chord angle is 2·asin((W/2)/R). For W=20, R=10 it is 2·asin(1)=π; for R=13 it is
            ' about 1.755 rad. The method returns -1 when R is not positive, W is negative or W/2
            ' exceeds R. RHt uses the result directly.
            If (Val1 >= 0) And (Val2 > 0) And ((Val1 / Val2) <= 1) Then Output = (2 * Math.Asin(Val1 / Val2)) Else Output = -1
        Catch ex As Exception
            ValretroBox.Show("A combination of R, W, RHt and EHT have been entered which do not produce an arch.  Please check inputs.")
            ' An exception shows a message and yields 0 rather than propagating.
            Return 0
        End Try

        Return Output

    End Function

#Region " Geometry And Interface Support "

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Both H and R are offered so either can be entered; the other follows from the
            ' property setters.
            Return (New Object() {HelpButtonUI, HUI, RUI, EhtUI, W, L, OHUI, Aog, Vi, RiUI, Zi, Htover, HtmanUI, RAover, RAmanUI, UIEntriesElevated}).IEntries()
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            ' The help consists of intro text and the arch image, wrapped by the standard builder
            ' around the current UIEntries.
            Output.AddLineMulti("An Arched roof is a building with walls that has an arched roof running along the length 'L'.  The arched roof can be entered in one of two ways, you can either specify the radius of the arch directly (Manual) or you and specify the height of the arch (Automatic) and the software will automatically calculate the radius of the roof.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Normal, 105)
            Output.AddBlank()
            Output.AddImage("Arch_Depth", 350, HorizontalAlignment.Center)
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Arched Roof", "Arched Roof", "", "", Output.With(), TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

#Region " Validation "
    Public Overrides Sub Validate()
        If DisableValidation = True Then Exit Sub
        ' The flag is raised before the checks so that a Validate triggered during them returns at
        ' once; it is cleared at the end.
        DisableValidation = True 'ordered and grouped
        ValidateAllRoofTypes()

        L.Feet.ValueMeets(">", 0)
        W.Feet.ValueMeets(">", 0)

        ValueMeets("H", H, ">", 0, The_Units.Unit.Length.Ft_m_3places, Header)
        ' These pairs state the same limits from both sides (R>=W/2 with W<=2R, and H<=W/2 with
        ' W>=2H) so the error is attached to each property involved.
        ValueMeets("R", R, ">=", W.Feet.Value / 2, The_Units.Unit.Length.Ft_m_3places, Header, "R must be >= W/2")

        W.Feet.ValueMeets("<=", R * 2, "W must be <= 2*R")

        ValueMeets("H", H, "<=", (W.Feet.Value / 2), The_Units.Unit.Length.Ft_m_3places, Header, "H must be <= W/2")
        W.Feet.ValueMeets(">=", H * 2, "W must be >= 2*H")

        ' This is the vertical drop across each Y overhang at the eave slope: width·tan(slope).
        ' Example: a 2 ft overhang at 30° gives 1.155 ft. At a semicircle the slope is about 90°,
        ' so tan is huge and any nonzero Y overhang exceeds Eht; a zero width still gives 0.
        Dim OH_Max As Double = {Overhangs.PosY.Width * Math.Tan(DegToRad(SlopeValue)), Overhangs.NegY.Width * Math.Tan(DegToRad(SlopeValue))}.Max

        If OH_Max > Eht Then
            AddError(
                propertyName:="OH",
                errorMessage:=$"OH height ({The_Units.Unit.Length.Ft_m_3places.SendStrToForm(OH_Max)}) exceeds the building eve height ({The_Units.Unit.Length.Ft_m_3places.SendStrToForm(Eht)}) with current building geometry.",
                header:=Header)
        End If

        'ODDS CASES

        'Case 1: Has an overhang AND Width = R*2 so that the arch points down into the wall
        If (Overhangs.Y.OverhangType <> "None") Then
            ' This is an exact Double comparison, so it triggers only when W equals 2R exactly, as
            ' it does for the default semicircle. At that point the arch meets the wall
            ' vertically.
            If W.Feet.Value = R * 2 Then
                W.AddError("When there is an overhang for the length of the building, the Arch of the building cannot point down into the wall. Adjust the Width or the Radius to correct this issue")
                AddError(propertyName:="R", errorMessage:="When there is an overhang for the length of the building, the Arch of the building cannot point down into the wall. Adjust the Width or the Radius to correct this issue", header:=Header)
            End If
        End If


        ' The setters write the fields and each one changes the other value, so both notifications
        ' are raised here to refresh bound R and H entries.
        RaisePropertyChanged("R") 'per reason R is there in the first place..... This mandatory change must be manually triggered.
        RaisePropertyChanged("H") 'per reason R is there in the first place..... This mandatory change must be manually triggered.
        DisableValidation = False

    End Sub
#End Region

    Public Overrides Function HtWall(WindDirection As String) As Double

        ' Wind along the ridge uses the ridge height; any other direction string returns the eave
        ' height.
        If WindDirection = "Parallel to Ridge" Then
            Return RHt
        Else
            Return Eht
        End If

    End Function

#End Region

#Region " Chp 27 22 Title 24 "

#Region " Enclosed Arch Roof "

    Public Overrides Function Cp_Roof_ParRidge(WindDirection As String, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward, Optional IsFloor As Boolean = False) As ClsCp_Roof_Collection

        'Finds the Cp_Roof Collection for the two types of building geometries due to the introduction of an overhang.
        Dim Output As New ClsCp_Roof_Collection(WindDirection)

        Dim Roof As ClsPanel_Collection = Panels.Find_Panels("Roof")
        Dim OH_Bot As ClsPanel_Collection = Panels.Find_Panels("OH_-X")
        Dim OH_Top As ClsPanel_Collection = Panels.Find_Panels("OH_+X")
        Dim OH_Left As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")
        Dim OH_Right As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")

        ' The roof gets one Cp from the delegate under location "1".
        Output.AddRange(determineRoofCpParRidge.Invoke("Roof", "Roof", "1", Roof))
        ' The last item is extended with locations 2 and 3, so that single coefficient covers all
        ' three roof zones. This only happens when the delegate returned at least one item.
        If Output.Count - 1 >= 0 Then
            Output.Item(Output.Count - 1).Locations.Add("2")
            Output.Item(Output.Count - 1).Locations.Add("3")
        End If

        ' The X overhangs at the ridge ends are labelled 7 and 6, and the Y eave overhangs are
        ' labelled 5 and 4. All are computed as "OH_Top" with the overhang's GCPI.
        If Overhangs.X.OverhangType <> "None" Then
            Output.Add(determineRoofCpParRidge.Invoke("OH_Top", "Overhang Top", "7", OH_Top), Overhangs.X.GCPI)
            Output.Add(determineRoofCpParRidge.Invoke("OH_Top", "Overhang Top", "6", OH_Bot), Overhangs.X.GCPI)
        End If

        If Overhangs.Y.OverhangType <> "None" Then
            Output.Add(determineRoofCpParRidge.Invoke("OH_Top", "Overhang Top", "5", OH_Right), Overhangs.Y.GCPI)
            Output.Add(determineRoofCpParRidge.Invoke("OH_Top", "Overhang Top", "4", OH_Left), Overhangs.Y.GCPI)
        End If

        ' Only the "Overhang" type gets an underside. It is a copy of the -X overhang panels
        ' flipped about X, with a fixed Cp of 0.8 and zero GCpi.
        If Overhangs.X.OverhangType = "Overhang" Then
            Dim OH_BotBot As ClsPanel_Collection = OH_Bot.Clone
            OH_BotBot.Chg_Desc("Overhang Bottom")
            OH_BotBot.Flip_About_X()
            Output.Add_Norm(Var:="OH_Bot", Description:="Overhang Bottom", x0:=0, x1:=Overhangs.X.Width, Cp0:=0.8, Cp01:=0.8, Panels:=OH_BotBot, GCpi:=0, Location:="6")
        End If

        Return Output

    End Function
    Public Overrides Function Cp_Roof_NormRidge(WindDirection As String, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineRoofCpParRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpParRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection

        'Finds the Cp_Roof Collection for the two types of building geometries due to the introduction of an overhang.
        Dim Output As New ClsCp_Roof_Collection(WindDirection)
        Dim OH_Bot As ClsPanel_Collection = Panels.Find_Panels("OH_-X")
        Dim OH_Top As ClsPanel_Collection = Panels.Find_Panels("OH_+X")
        Dim OH_Left As ClsPanel_Collection = Panels.Find_Panels("OH_-Y")
        Dim OH_Right As ClsPanel_Collection = Panels.Find_Panels("OH_+Y")
        Dim Roof_Col As ClsPanel_Collection = Panels.Find_Panels("Roof")

        ' The windward and leeward quarter coefficients are fetched once here for the Y eave
        ' overhangs, which lie outside the quarter split done in Get_CpCol_Cp_NormRidge.
        Dim Cp_1_4 As Double = determineRoofCpNormRidge.Invoke("Windward Quarter", SlopeValue, 0, 0)
        Dim Cp_Flat As Double = determineRoofCpNormRidge.Invoke("Leeward Quarter", SlopeValue, 0, 0)

        ' The roof is split into windward, centre and leeward bands, offset by the Y overhang
        ' width when that overhang exists.
        Output.AddRange(Get_CpCol_Cp_NormRidge(Var:="Roof", Description:="Roof", Panels:=Roof_Col, Leading_Edge_Overhang:=Overhangs.Y, Location_WQ:="1", Location_CH:="2", Location_LQ:="3", determineRoofCpNormRidge:=determineRoofCpNormRidge, determineWallCpWindward:=determineWallCpWindward))

        ' x runs in the wind direction from the windward overhang edge. The left overhang spans 0
        ' to OH and the right spans L_Width+OH to L_Width+2·OH; for L_Width=30 and OH=2 that is
        ' 0–2 and 32–34.
        Dim L_Width As Parameter = L_WidthParToWind(WindDirection)


        ' An overhang type of Nothing is skipped as well as "None".
        If Overhangs.Y.OverhangType IsNot Nothing Then
            If Overhangs.Y.OverhangType <> "None" Then
                Output.Add_Norm(Var:="OH_Top", Description:="Overhang Top Windward Quarter", x0:=0, x1:=Overhangs.Y.Width, Cp0:=Cp_1_4, Cp01:=Cp_1_4, Panels:=OH_Left, GCpi:=Overhangs.Y.GCPI, Location:="4")
                Output.Add_Norm(Var:="OH_Top", Description:="Overhang Top Leeward Quarter", x0:=L_Width + Overhangs.Y.Width, x1:=L_Width + Overhangs.Y.Width * 2, Cp0:=Cp_Flat, Cp01:=Cp_Flat, Panels:=OH_Right, GCpi:=Overhangs.Y.GCPI, Location:="5")
            End If
        End If

        If Overhangs.X.OverhangType IsNot Nothing Then
            If Overhangs.X.OverhangType <> "None" Then
                ' Each X end overhang is split into quarters like the roof, but all three bands
                ' share one location ("6" or "7"). Its description lacks "Roof", so no x offset is
                ' applied.
                Output.Add(Get_CpCol_Cp_NormRidge(Var:="OH_Top", Description:="Overhang Top", Panels:=OH_Bot, Leading_Edge_Overhang:=Overhangs.X, Location_WQ:="6", Location_CH:="6", Location_LQ:="6", determineRoofCpNormRidge:=determineRoofCpNormRidge, determineWallCpWindward:=determineWallCpWindward), Overhangs.X.GCPI)
                Output.Add(Get_CpCol_Cp_NormRidge(Var:="OH_Top", Description:="Overhang Top", Panels:=OH_Top, Leading_Edge_Overhang:=Overhangs.X, Location_WQ:="7", Location_CH:="7", Location_LQ:="7", determineRoofCpNormRidge:=determineRoofCpNormRidge, determineWallCpWindward:=determineWallCpWindward), Overhangs.X.GCPI)
            End If
        End If

        ' The underside of the windward Y overhang is a flipped copy of the -Y panels with a fixed
        ' Cp of 0.8 and zero GCpi, at location "4".
        If Overhangs.Y.OverhangType = "Overhang" Then
            Dim OH_BotBot As ClsPanel_Collection = OH_Left.Clone
            OH_BotBot.Chg_Desc("Overhang Bottom")
            OH_BotBot.Flip_About_Y()
            Output.Add_Norm(Var:="OH_Bot", Description:="Overhang Bottom", x0:=0, x1:=Overhangs.Y.Width, Cp0:=0.8, Cp01:=0.8, Panels:=OH_BotBot, GCpi:=0, Location:="4")
        End If

        Return Output

    End Function

    Private Function Get_CpCol_Cp_NormRidge(Var As String, Description As String, Panels As ClsPanel_Collection, Leading_Edge_Overhang As ClsOverhang, Location_WQ As String, Location_CH As String, Location_LQ As String, determineRoofCpNormRidge As EnclosedRoofDelegate.DelegateDetermineRoofCpNormRidge, determineWallCpWindward As EnclosedRoofDelegate.DelegateDetermineWallCpWindward) As ClsCp_Roof_Collection

        ' Despite their names, these are the band boundaries -W/4 and +W/4 in panel Y coordinates,
        ' centred on the ridge.
        Dim W_4 As Double = -Me.W.Feet.Value / 4
        Dim W3_4 As Double = Me.W.Feet.Value / 4
        Dim Cp_1_4 As Double = determineRoofCpNormRidge.Invoke("Windward Quarter", SlopeValue, 0, 0)
        Dim Cp_Half As Double = determineRoofCpNormRidge.Invoke("Center Half", SlopeValue, 0, 0)
        Dim Cp_Flat As Double = determineRoofCpNormRidge.Invoke("Leeward Quarter", SlopeValue, 0, 0)

        Dim Output As New ClsCp_Roof_Collection("Normal to Ridge")

        Dim Col_1_4 As New ClsPanel_Collection
        Dim Col_LQ As New ClsPanel_Collection
        Dim Col_CH As New ClsPanel_Collection

        ' A panel lying wholly at or below -W/4 goes to the windward quarter, and one wholly at or
        ' above +W/4 goes to the leeward quarter. Any panel crossing either boundary counts as
        ' centre half. For W=20 the cuts are at -5 and +5.
        For Each TempPanel As ClsPanel In Panels
            If TempPanel.Y_max <= W_4 Then
                Col_1_4.Add(TempPanel)
            ElseIf TempPanel.Y_min >= W3_4 Then
                Col_LQ.Add(TempPanel)
            Else
                Col_CH.Add(TempPanel)
            End If
        Next

        Dim x_Offset As Double = 0
        If Leading_Edge_Overhang IsNot Nothing Then
            If Leading_Edge_Overhang.OverhangType <> "None" Then
                x_Offset = Leading_Edge_Overhang.Width
            End If
        End If

        'here is where we create the x_Offset that will be applied if there is an Overhang
        Dim x_OffsetRoof As Double = If(Description.Contains("Roof"), x_Offset, 0)

        ' The x ranges are offset to offset+W/4, offset+W/4 to offset+3W/4, and offset+3W/4 to
        ' offset+W; for W=20 and no overhang that is 0–5, 5–15 and 15–20. An empty band adds no
        ' entry.
        If Col_1_4.Count > 0 Then Output.Add_Norm(Var:=Var, Description:=$"{Description} Windward Quarter", x0:=x_OffsetRoof, x1:=x_OffsetRoof + Me.W.Feet.Value / 2 + W_4, Cp0:=Cp_1_4, Cp01:=Cp_1_4, Panels:=Col_1_4, Location:=Location_WQ) 'Windward Quarter
        If Col_CH.Count > 0 Then Output.Add_Norm(Var:=Var, Description:=$"{Description} Center Half", x0:=x_OffsetRoof + Me.W.Feet.Value / 2 + W_4, x1:=x_OffsetRoof + Me.W.Feet.Value / 2 + W3_4, Cp0:=Cp_Half, Cp01:=Cp_Half, Panels:=Col_CH, Location:=Location_CH) 'Center Half
        If Col_LQ.Count > 0 Then Output.Add_Norm(Var:=Var, Description:=$"{Description} Leeward Quarter", x0:=x_OffsetRoof + Me.W.Feet.Value / 2 + W3_4, x1:=x_OffsetRoof + Me.W.Feet.Value, Cp0:=Cp_Flat, Cp01:=Cp_Flat, Panels:=Col_LQ, Location:=Location_LQ) 'Leeward Quarter

        Return Output

    End Function

#End Region

#End Region

#Region " File IO "
    Public Overrides Sub FileIO(prefix As String)

        ' R, H and eave height are passed as fields, so the R/H setters and Validate are not
        ' involved. W and L map to the "BldgWidth" and "BldgDepth" keys.
        LineIO(prefix & "R", _R, 10.0)
        LineIO(prefix & "H", _H, 1.0)
        W.Feet.LineIO(prefix & "BldgWidth", 50.0)
        L.Feet.LineIO(prefix & "BldgDepth", 100.0)

        LineIO(prefix & "EaveHt", _Eht, 20.0)
        Overhangs.FileIO(prefix)
        Htover.All.LineIO(prefix & "Override_Ht_Checkbox", False)
        LineIO(prefix & "Override_Ht", _Htman, 0.0)
        RAover.All.LineIO(prefix & "Override_RoofArea_Checkbox", False)
        LineIO(prefix & "Override_RoofArea", _RAman, 0.0)

    End Sub
#End Region

#Region " Ch 26 ASCE 7 16 "

#Region " Roof Geometry "
    Public Overrides Function Panels() As ClsPanel_Collection

        Dim Output As New ClsPanel_Collection
        'create +/-Y walls
        If Eht > 0 Then 'do not create walls if area is 0
            Output.Add_Wall_Rect("Wall_-Y", W.Feet.Value / 2, L.Feet.Value / 2, L.Feet.Value / 2, Eht, 0)
            Output.Add_Wall_Rect("Wall_+Y", W.Feet.Value / 2, L.Feet.Value / 2, L.Feet.Value / 2, Eht, 0)

            'create +/-X walls
            Output.Add_Wall_Rect("Wall_-X", L.Feet.Value / 2, W.Feet.Value / 2, W.Feet.Value / 2, Eht, 0)
            Output.Add_Wall_Rect("Wall_+X", L.Feet.Value / 2, W.Feet.Value / 2, W.Feet.Value / 2, Eht, 0)

        End If

        Output.Add_Arch_Wall("Wall_+X", L.Feet.Value / 2, W.Feet.Value, R, Eht)
        Output.Add_Arch_Wall("Wall_-X", L.Feet.Value / 2, W.Feet.Value, R, Eht)

        'create roof
        Output.Arched_Roof("Roof", W.Feet.Value, R, -L.Feet.Value / 2, L.Feet.Value / 2, Eht)

        'create Overhangs including Eave & Ridge
        If Overhangs.NegX.OverhangType <> "None" Then
            If Eht > 0 Then 'do not create overhangs if area is 0
                ' End overhangs continue the arch profile beyond ±L/2 by each overhang's width.
                Output.Arched_Roof("OH_-X", W.Feet.Value, R, -L.Feet.Value / 2, -L.Feet.Value / 2 - Overhangs.NegX.Width, Eht)
            End If
        End If
        If Overhangs.PosX.OverhangType <> "None" Then
            If Eht > 0 Then 'do not create overhangs if area is 0
                Output.Arched_Roof("OH_+X", W.Feet.Value, R, L.Feet.Value / 2, L.Feet.Value / 2 + Overhangs.PosX.Width, Eht)
            End If
        End If

        'Only build if does not have a 90 degree slope.
        If Overhangs.NegY.OverhangType <> "None" Then
            ' At a slope of 90° the arch meets the wall vertically, as in a semicircle, so no eave
            ' overhang is built. Each eave overhang runs the length plus both end-overhang widths.
            If SlopeValue < 90 Then
                If Eht > 0 Then
                    Output.Add_Overhang_EaveRidge(Overhangs, "OH_-Y", Eht, SlopeValue, W.Feet.Value, L.Feet.Value + Overhangs.PosX.Width + Overhangs.NegX.Width, True)
                End If
            End If
        End If
        'Only build if does not have a 90 degree slope.
        If Overhangs.PosY.OverhangType <> "None" Then
            If SlopeValue < 90 Then
                If Eht > 0 Then
                    Output.Add_Overhang_EaveRidge(Overhangs, "OH_+Y", Eht, SlopeValue, W.Feet.Value, L.Feet.Value + Overhangs.PosX.Width + Overhangs.NegX.Width, True)
                End If
            End If
        End If

        PanelsElevated(Output)

        Return Output

    End Function
    Public Overrides Property SlopeValue As Double
        Get
            If SlopeOverride > 0.0 Then Return SlopeOverride
            ' The slope is the eave tangent angle asin(W/(2R)) in degrees, which is half the chord
            ' angle. Example W=20: R=13 gives about 50.3°, and R=10 gives 90°. A radius below W/2
            ' makes Asin return NaN.
            _SlopeValue = (Math.Asin(0.5 * W.Feet.Value / R) * 180) / Math.PI 'convert it into Degrees.
            Return _SlopeValue
        End Get
        Set(Value As Double)
            _SlopeValue = Value

        End Set
    End Property

    Public Property ArchRiseToSpanOverride As Double


    Public Overrides ReadOnly Property ArchRiseToSpan As Double
        Get
            ' Without an override this is (RHt-Eht)/W, which is H/W: 0.5 for a semicircle, and
            ' 4.693/20≈0.235 for W=20, R=13.
            Return If(ArchRiseToSpanOverride.IsNotZero, ArchRiseToSpanOverride, (RHt - Eht) / ({W.Feet.Value, W.Feet.Value}).Max)
        End Get
    End Property

    Public Function RiseToSpan() As Units.Dimensionless

        Dim Output As New Units.Dimensionless(parent:=Me, Symbol:="r", Description:="Rise to Span Ratio", parameter:="RiseToSpan")
        ' The ratio is wrapped as a dimensionless value shown to three places.
        Output.SetDefaultValue = Units.Dimensionless.From.Places3(ArchRiseToSpan)
        Output.SetDefaultPlaces3 = True

        Return Output

    End Function

    Public Overrides Function Ht(Optional Output As ClsOutput_Collection = Nothing) As Double
        If Htover Then 'use manual h value
            Output?.Add("h", "Mean Roof Height manually specified by User", Htman, "ENGLISH", The_Units.Unit.Length.Ft_m_3places)
            Return Htman
        Else
            ' Mean roof height is the average of eave and ridge; for example Eht=10 and RHt=14.693
            ' give 12.347. Output is optional, and nothing is logged when it is Nothing.
            Dim Val As Double = 0.5 * (RHt + Eht)
            Output?.Add("h", "Mean Roof Height: (EHt + RHt) * 0.5", Val, "ENGLISH", The_Units.Unit.Length.Ft_m_3places)
            Return Val
        End If
    End Function
#End Region


    Public Overrides Sub CreateMWFRSCh27Pt1Col()
        Dim ArchedClass As New ClsMWFRSArched(ArchRiseToSpan, Elevated)
        ' This is a shared global collection, so it is cleared before the two wind cases are
        ' added.
        Dim x = MainMenuGlobal.ASCE.Standard.MWFRSCh27Pt1Col
        x.ClearItems()
        ' For wind normal to the ridge, width and length are swapped and walls go up to the eave.
        ' The parallel case keeps W/L and uses the ridge height. Both share one ClsMWFRSArched
        ' built from the rise-to-span ratio and Elevated.
        x.Add(Description:="MWFRS Wind Normal to Ridge", WindDir_SlopeDeg:=SlopeValue, Width:=L.Feet.Value, Length:=W.Feet.Value, Ht:=Ht(), Roof_Area:=RoofArea.SquareFeet, WindDirection:="Normal to Ridge", bldg:=Building, WallElevations:=WallElevations(Eht), ClsDome:=Nothing, ArchedClass:=ArchedClass)
        x.Add(Description:="MWFRS Wind Parallel to Ridge", WindDir_SlopeDeg:=SlopeValue, Width:=W.Feet.Value, Length:=L.Feet.Value, Ht:=Ht(), Roof_Area:=RoofArea.SquareFeet, WindDirection:="Parallel to Ridge", bldg:=Building, WallElevations:=WallElevations(RHt), ClsDome:=Nothing, ArchedClass:=ArchedClass)
    End Sub

#End Region
End Class
