' Input side of the structural flange: standard-flange selection, geometry and material entries,
' derived distances used by the calculations, weights, form visibility and help text. FlangeOD and
' FlangeBCD are held as radial offsets, so anything copying dimensions in must set the BCD before
' the OD. Setters for bolt count, preload and friction factor call Validate, which its own guard
' suppresses during bulk updates. The helper functions Dw, Lr, Ap, Bf and ED measure outward for
' outside flanges and inward for inside ones, so they stay positive on either side of the stack
' wall.
Imports System.Math
Imports System.Windows
Imports System.Windows.Media

Imports ZalsaDex.General.CollectionExtensions
Imports ZalsaDex.Extensions

Partial Public Class ClsStrucFlange
#Region "Standard Flange"
    Public Property StandardFlange() As ClsFlange
        Get
            Return _StandardFlange
        End Get
        Set(ByVal value As ClsFlange)
            _StandardFlange = value
        End Set
    End Property
    ''' <summary>
    ''' Excluded from cloning; Clone copies the standard flange explicitly.
    ''' </summary>
    <NoClone>
    Private _StandardFlange As ClsFlange

    Public ReadOnly Property StandardBtn() As String
        Get
            Return StandardFlange.Specification
        End Get
    End Property
    <NoClone>
    Public Property StandardUI() As UIButton
        Get
            Return _StandardUI
        End Get
        Set(value As UIButton)
            _StandardUI = value
        End Set
    End Property
    <NoClone>
    Private _StandardUI As UIButton

    ''' <summary>
    ''' True only when OD, BCD, bolt diameter, thickness and bolt count all equal the standard.
    ''' Plate and angle standards carry the bolt diameter in Dbolt; the others carry it in BoltDia.
    ''' </summary>
    Private ReadOnly Property MeetsStandard As Boolean
        Get
            Return FlangeOD.IsEqual(StandardFlange.OD) AndAlso
                FlangeBCD.IsEqual(StandardFlange.BCD) AndAlso
                Dbolt.IsEqual(If(StandardFlange.Specification = "Plate Flange" OrElse StandardFlange.Specification = "Angle Flange", StandardFlange.Dbolt, StandardFlange.BoltDia)) AndAlso
                Tf.IsEqual(StandardFlange.T) AndAlso
                NboltValue = StandardFlange.NumBolts
        End Get
    End Property

    ''' <summary>
    ''' Current dimensions are pushed into the standard flange before the editor opens. If the edit
    ''' is accepted, values are copied back with validation suppressed, and the bolt count goes to
    ''' its field directly to skip the setter. The BCD is set before the OD because the OD is stored
    ''' relative to it. Gussets are always turned off; plate and angle specifications force the
    ''' angle flag off or on, and other specifications leave it as it was.
    ''' </summary>
    Public Sub StandardClick()
        UpdateStandardFlange()
        If WPFUserInput.Edit(StandardFlange, "Standard Flange") Then
            'Validate the standard flange
            StandardFlange.Validate()
            'Build Data from Selection
            DisableValidation = True
            IsGusset.Value = False
            Twi.Inches.Value = StandardFlange.WeldSize.Inches
            FlangeBCD.Inches.Value = StandardFlange.BCD.Inches
            FlangeOD.Inches.Value = StandardFlange.OD.Inches
            Tf.Inches.Value = StandardFlange.T.Inches
            _nboltValue = CInt(StandardFlange.NumBolts.Value)
            Select Case StandardFlange.Specification
                Case "Plate Flange", "Angle Flange"
                    Dbolt.Inches.Value = StandardFlange.Dbolt.Inches
                Case Else
                    Dbolt.Inches.Value = StandardFlange.BoltDia.Inches
            End Select
            If StandardFlange.Specification = "Plate Flange" Then
                IsAngle.Value = False
            End If
            If StandardFlange.Specification = "Angle Flange" Then
                IsAngle.Value = True
            End If
            DisableValidation = False
            Validate()
        End If
    End Sub

    ''' <summary>
    ''' Seeds the standard-flange editor with the current stack size, weld, bolt and flange values.
    ''' </summary>
    Private Sub UpdateStandardFlange()
        StandardFlange.SetValues(Me.Dstack.Inches.Value, Me.Tstack.Inches.Value, Twi.Inches.Value, Dbolt.Inches.Value, FlangeOD.Inches.Value, FlangeBCD.Inches.Value, Tf.Inches.Value, NboltValue)
    End Sub

    Private Function Specification() As Units.String
        Return New Units.String(Me, "Flange Specification", StandardBtn, Nothing, "Specification") With {.Value = "Spec"}
    End Function

#End Region

#Region "Main Parameters"
    Public Overrides Property ElevUI() As UIEntry
        Get
            Return _ElevUI
        End Get
        Set(value As UIEntry)
            _ElevUI = value
        End Set
    End Property
    <NoClone>
    Private _ElevUI As UIEntry

    'Flanges are modeled at the bolt centerline
    Public Overrides Property ElevBot() As Double
        Get
            ' The flange's lower reference is its own elevation, and assignments to this property
            ' are ignored.
            Return Elevation
        End Get
        Set(value As Double)
        End Set
    End Property
    Public Overrides Property TopElev() As Double
        Get
            ' Top is one flange thickness above the elevation; assignments are ignored.
            Return Elevation + Tf.Inches
        End Get
        Set(value As Double)
        End Set
    End Property

    ''' <summary>
    ''' Clearance in inches that Validate keeps between bolt holes and weld toes or flange edges.
    ''' </summary>
    Private ReadOnly Property MinMargin As Double = 0.25
    Private ReadOnly Property MinMarginStr As String = Unit.Length.In_mm.SendStrToForm(MinMargin, True, False)

    <NoClone>
    Public Property FlangeOD As Units.Length
        Get
            Return _FlangeOD
        End Get
        Set(ByVal value As Units.Length)
            _FlangeOD = value
        End Set
    End Property
    <NoClone>
    Private _FlangeOD As Units.Length

    Public Property RadialDistOD() As Units.Length
        Get
            Return _RadialDistOD
        End Get
        Set(ByVal value As Units.Length)
            _RadialDistOD = value
        End Set
    End Property
    Private _RadialDistOD As Units.Length

    <NoClone>
    Public Property FlangeBCD As Units.Length
        Get
            Return _FlangeBCD
        End Get
        Set(ByVal value As Units.Length)
            _FlangeBCD = value
        End Set
    End Property
    <NoClone>
    Private _FlangeBCD As Units.Length

    Private Property Ds() As Units.Length
        Get
            Return _Ds
        End Get
        Set(ByVal value As Units.Length)
            _Ds = value
        End Set
    End Property
    Private _Ds As Units.Length
    Private Property Ts() As Units.Length
        Get
            Return _Ts
        End Get
        Set(ByVal value As Units.Length)
            _Ts = value
        End Set
    End Property
    Private _Ts As Units.Length

    Public Property RadialDistBC() As Units.Length
        Get
            Return _RadialDistBC
        End Get
        Set(ByVal value As Units.Length)
            _RadialDistBC = value
        End Set
    End Property
    Private _RadialDistBC As Units.Length

    ''' <summary>
    ''' Weld diameter: the stack OD for outside flanges and the stack ID for inside ones. Example:
    ''' Ds 24 in and Ts 0.25 in give 23.5 in inside.
    ''' </summary>
    Private Function Dw() As Units.Length
        Dim HText As String = Html.Subscript("D", "w")
        If Not IsInsideStack Then
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Flange Weld Diameter: {Ds}", parameter:="Dw") With
                {.SetDefaultValue = Units.Length.From.Inches(Ds.Inches)}
        Else
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Flange Weld Diameter: {Ds}-2•{Ts}", parameter:="Dw") With
                {.SetDefaultValue = Units.Length.From.Inches(Ds.Inches - 2 * Ts.Inches)}
        End If
    End Function

    ''' <summary>
    ''' Radial flange length from the weld diameter to the flange edge, on whichever side the flange
    ''' sits.
    ''' </summary>
    Private Function Lr() As Units.Length
        Dim HText As String = Html.Subscript("L", "r")
        If Not IsInsideStack Then
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Radial Length of Flange: ({FlangeOD}-{Dw()})/2", parameter:="Lr") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeOD.Inches - Dw().Inches) / 2)}
        Else
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Radial Length of Flange: ({Dw()}-{FlangeOD})/2", parameter:="Lr") With
                {.SetDefaultValue = Units.Length.From.Inches((Dw().Inches - FlangeOD.Inches) / 2)}
        End If
    End Function

    ''' <summary>
    ''' Edge distance less half the hole (d/2 + 1/16). Example: OD 34, BCD 30, d 0.75 give 2 -
    ''' 0.4375 = 1.5625 in. Rho divides by this.
    ''' </summary>
    Private Function Ap() As Units.Length
        Dim HText As String = "A'"
        Dim Tpl = Unit.Length.In_mm.SendStrToForm(0.0625, True, False)
        If Not IsInsideStack Then
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Dist from Flange OD to Bolt Hole Edge: ({FlangeOD}-{FlangeBCD})•0.5-({Dbolt}/2+{Tpl})", parameter:="Ap") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeOD.Inches - FlangeBCD.Inches) * 0.5 - ((Dbolt.Inches / 2) + 0.0625))}
        Else
            Return New Units.Length(parent:=Me, Symbol:=HText, Description:=$"Dist from Flange OD to Bolt Hole Edge: ({FlangeBCD}-{FlangeOD})•0.5-({Dbolt}/2+{Tpl})", parameter:="Ap") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeBCD.Inches - FlangeOD.Inches) * 0.5 - ((Dbolt.Inches / 2) + 0.0625))}
        End If
    End Function

    ''' <summary>
    ''' The edge distance is capped at 1.25 times the bolt-to-weld distance. Example: ED 2 in and Bf
    ''' 3 in give 2 in because 2 &lt; 3.75.
    ''' </summary>
    Private Function Af() As Units.Length
        If ED() > 1.25 * Bf() Then
            Return New Units.Length(parent:=Me, Symbol:=Html.Subscript("A", "f"), Description:=$"Dist from Bolt Center to Flange OD: 1.25•{Bf()}", parameter:="Af") With
                {.SetDefaultValue = Units.Length.From.Inches(1.25 * Bf())}
        Else
            Return New Units.Length(parent:=Me, Symbol:=Html.Subscript("A", "f"), Description:=$"Dist from Bolt Center to Flange OD: {ED()}", parameter:="Af") With
                {.SetDefaultValue = Units.Length.From.Inches(ED().Value)} 'ED is value instead of just ED since it is generating a validation
        End If
    End Function

    ''' <summary>
    ''' Distance from the bolt center to the weld diameter. Bp subtracts half the bolt diameter from
    ''' it.
    ''' </summary>
    Private Function Bf() As Units.Length
        If Not IsInsideStack Then
            Return New Units.Length(parent:=Me, Symbol:=Html.Subscript("B", "f"), Description:=$"Dist from Bolt Center to Flange Weld: ({FlangeBCD}-{Dw()})•0.5", parameter:="Bf") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeBCD.Inches - Dw().Inches) * 0.5)}
        Else
            Return New Units.Length(parent:=Me, Symbol:=Html.Subscript("B", "f"), Description:=$"Dist from Bolt Center to Flange Weld: ({Dw()}-{FlangeBCD})•0.5", parameter:="Bf") With
                {.SetDefaultValue = Units.Length.From.Inches((Dw().Inches - FlangeBCD.Inches) * 0.5)}
        End If
    End Function

    ''' <summary>
    ''' Edge distance from the bolt center to the flange edge. Example: (34 - 30)/2 = 2 in.
    ''' </summary>
    Private Function ED() As Units.Length
        If Not IsInsideStack Then
            Return New Units.Length(parent:=Me, Symbol:="ED", Description:=$"Edge Distance: ({FlangeOD}-{FlangeBCD})*0.5", parameter:="ED") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeOD.Inches - FlangeBCD.Inches) * 0.5)}
        Else
            Return New Units.Length(parent:=Me, Symbol:="ED", Description:=$"Edge Distance: ({FlangeBCD}-{FlangeOD})*0.5", parameter:="ED") With
                {.SetDefaultValue = Units.Length.From.Inches((FlangeBCD.Inches - FlangeOD.Inches) * 0.5)}
        End If
    End Function

    Public Property IsAngle As Units.Boolean
    Public Property Angle As Units.Length

    Public Property Tf As Units.Length
    Public Property Twi As Units.Length
    Public Property Two As Units.Length
    Public Property Fw As Units.Stress

    Public Property Material As ClsMaterial
    Public Property MaterialSpec As String
        Get
            Return Material.MaterialSpecification
        End Get
        Set(value As String)
            Material.MaterialSpecification = value
        End Set
    End Property
    Public Property Matl_Flange As ClsRisMatl
    Public Property MatlSpec_Flange As String
        Get
            Return Matl_Flange.MatlSpec
        End Get
        Set(value As String)
            Matl_Flange.MatlSpec = value
        End Set
    End Property

    Public Property MatlBtnUI() As UIButton
        Get
            Return _MatlBtnUI
        End Get
        Set(value As UIButton)
            _MatlBtnUI = value
        End Set
    End Property
    Private _MatlBtnUI As UIButton

    Private Sub MaterialClick()
        If WPFUserInput.Edit(Material, "Material") Then Validate()
    End Sub

    Protected Function MatlFlange() As Units.String
        Return New Units.String(parent:=Me, Symbol:=Html.Subscript("Mat", "f"), Description:="Flange Material", parameter:="MatlFlange") With
            {.Value = Material.MaterialSpecification}
    End Function

    ''' <summary>
    ''' Created on first read, so callers never see Nothing. Setting it raises change notification
    ''' for the button caption.
    ''' </summary>
    Public Property Matl_Bolt() As ClsBoltMatl
        Get
            If _matl_bolt Is Nothing Then _matl_bolt = New ClsBoltMatl
            Return _matl_bolt
        End Get
        Set(ByVal value As ClsBoltMatl)
            _matl_bolt = value
            RaisePropertyChanged(NameOf(MatlBoltBtn))
        End Set
    End Property
    Private _matl_bolt As ClsBoltMatl
    Public ReadOnly Property MatlBoltBtn As String
        Get
            Return Matl_Bolt.MatlSpec
        End Get
    End Property
    Public Property MatlBoltBtnUI() As UIButton
        Get
            Return _MatlBoltBtnUI
        End Get
        Set(value As UIButton)
            _MatlBoltBtnUI = value
        End Set
    End Property
    Private _MatlBoltBtnUI As UIButton
    Private Sub MatlBoltBtnClick()
        If WPFUserInput.Edit(Matl_Bolt, "Bolt Material") Then
            RaisePropertyChanged(NameOf(MatlBoltBtn))
            Validate()
        End If
    End Sub

    Protected Function MatlBoltParam() As Units.String
        Return New Units.String(parent:=Me, Symbol:=Html.Subscript("Mat", "b"), Description:="Bolt Material", parameter:="MatlBoltParam") With
            {.Value = Matl_Bolt.MatlSpec}
    End Function

    ''' <summary>
    ''' Each assignment runs Validate. Code that sets several values at once (StandardClick, Clone)
    ''' writes the backing field or relies on the validation guard.
    ''' </summary>
    Public Property NboltValue As Integer
        Get
            Return _nboltValue
        End Get
        Set(ByVal value As Integer)
            _nboltValue = value
            Validate()
        End Set
    End Property
    Private _nboltValue As Integer

    ''' <summary>
    ''' Angle between bolts. Example: 12 bolts give 30° and 0.5236 rad. A bolt count of zero gives
    ''' an infinite angle from floating-point division.
    ''' </summary>
    Private ReadOnly Property BoltAngleDeg As Double
        Get
            Return 360 / NboltValue
        End Get
    End Property
    Private ReadOnly Property BoltAngleRad As Double
        Get
            Return BoltAngleDeg * Math.PI / 180
        End Get
    End Property

    Public Property NboltUI() As UIEntry
        Get
            Return _NboltUI
        End Get
        Set(value As UIEntry)
            _NboltUI = value
        End Set
    End Property
    Private _NboltUI As UIEntry
    ''' <summary>
    ''' Built fresh each call from the current count.
    ''' </summary>
    Private Function Nbolt() As Parameter
        Return New Parameter(Html.Subscript("N", "bolt"),
                             NboltUI.Description,
                             NboltValue,
                             unit:=Unit.Integer)
    End Function

    ''' <summary>
    ''' Hole diameter used in the edge-margin checks. Example: 0.75 in bolt gives 0.8125 in.
    ''' </summary>
    Private ReadOnly Property Dhole As Double
        Get
            Return Dbolt.Inches + 0.0625
        End Get
    End Property
    Public Property Dbolt As Units.Length

    Public Property FpValue() As Double
        Get
            Return _fpValue
        End Get
        Set(ByVal value As Double)
            _fpValue = value
            Validate()
        End Set
    End Property
    Private _fpValue As Double
    Public Property FpUI() As UIEntry
        Get
            Return _FpUI
        End Get
        Set(value As UIEntry)
            _FpUI = value
        End Set
    End Property
    Private _FpUI As UIEntry
    ''' <summary>
    ''' Carries the raw percentage, so formulas divide it by 100.
    ''' </summary>
    Private Function Fp() As Parameter
        Return New Parameter(Html.Subscript("F", "p"),
                             FpUI.Description,
                             FpValue,
                             unit:=FpUI.UnitType)
    End Function

    Public Property KValue() As Double
        Get
            Return _kValue
        End Get
        Set(ByVal value As Double)
            _kValue = value
            Validate()
        End Set
    End Property
    Private _kValue As Double
    Public Property KUI() As UIEntry
        Get
            Return _KUI
        End Get
        Set(value As UIEntry)
            _KUI = value
        End Set
    End Property
    Private _KUI As UIEntry

    Public Property StraddleCenterlines As Units.Boolean

    Public Property IsGusset As Units.Boolean

    Public Property Tg As Units.Length
    Public Property Hg As Units.Length
    Public Property SFlat As Units.Length

    Private Function InsideOrOutside() As String
        Return If(IsInsideStack, "Inside", "Outside")
    End Function

#Region "Easy Pick Form"

    Public Property IsInsideStack As Units.Boolean
    ''' <summary>
    ''' These four flags split the gusset and angle combinations so that exactly one of them is
    ''' Visible at a time.
    ''' </summary>
    Public ReadOnly Property FlangeGussetVisible() As Visibility
        Get
            Return (IsGusset And Not IsAngle).ToVisibility
        End Get
    End Property
    Public ReadOnly Property FlangeAngleGussetVisible() As Visibility
        Get
            Return (IsGusset And IsAngle).ToVisibility
        End Get
    End Property

    Public ReadOnly Property FlangeVisible() As Visibility
        Get
            Return (Not IsGusset And Not IsAngle).ToVisibility
        End Get
    End Property
    Public ReadOnly Property FlangeAngleVisible() As Visibility
        Get
            Return (Not IsGusset And IsAngle).ToVisibility
        End Get
    End Property

    Public ReadOnly Property ImgKeyDiagramVisible As Visibility Implements IKeyDiagram.ImgKeyDiagramVisible
        Get
            If IsGusset And Not IsAngle Then
                Return Visibility.Visible
            ElseIf IsGusset And IsAngle Then
                Return Visibility.Visible
            ElseIf Not IsGusset And Not IsAngle Then
                Return Visibility.Visible
            ElseIf Not IsGusset And IsAngle Then
                Return Visibility.Visible
            Else
                Return Visibility.Collapsed
            End If
        End Get
    End Property
    ''' <summary>
    ''' The image is chosen from the same two flags; the Else branch returns a one-pixel bitmap.
    ''' </summary>
    Public ReadOnly Property ImgKeyDiagramSource As ImageSource Implements IKeyDiagram.ImgKeyDiagramSource
        Get
            If Not IsGusset And Not IsAngle Then
                Return New Imaging.BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/frmStrucFlgMenu/SF_Side.png"))
            ElseIf Not IsGusset And IsAngle Then
                Return New Imaging.BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/frmStrucFlgMenu/SF_Side_Angle.png"))
            ElseIf IsGusset And Not IsAngle Then
                Return New Imaging.BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/frmStrucFlgMenu/SF_Side_Gus.png"))
            ElseIf IsGusset And IsAngle Then
                Return New Imaging.BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/frmStrucFlgMenu/SF_Side_Gus_Angle.png"))
            Else
                Return Imaging.BitmapSource.Create(1, 1, 1, 1, PixelFormats.BlackWhite, Nothing, New Byte(0) {}, 1)
            End If
        End Get
    End Property

    Public ReadOnly Property FlangeDetailBtn As String
        Get
            Return "3D"
        End Get
    End Property
    Public Property FlangeDetailBtnVisible As Visibility
    Public Property FlangeDetailBtnUI() As UIButton
        Get
            Return _FlangeDetailBtnUI
        End Get
        Set(value As UIButton)
            _FlangeDetailBtnUI = value
        End Set
    End Property
    Private _FlangeDetailBtnUI As UIButton
    ''' <summary>
    ''' The button is hidden while the detailed window is open and restored afterward, with an
    ''' explicit notification because the property has no setter notification.
    ''' </summary>
    Private Sub FlangeDetailBtnClick()
        FlangeDetailBtnVisible = Visibility.Collapsed
        If WPFUserInputEyeshot.Edit(Me, "Structural Flange Detailed", 0.5, 1500, 950, "Parameters", "Description", "Value", "Units", False, True, True, True, True) Then Validate()
        FlangeDetailBtnVisible = Visibility.Visible
        RaisePropertyChanged(NameOf(FlangeDetailBtnVisible))
    End Sub

    Public Property StackOD As Units.Length

    ''' <summary>
    ''' Standard flange weights are used as given. Otherwise the annulus between flange OD and stack
    ''' OD (absolute, so inside flanges work) times thickness is scaled by fixed factors, plus an
    ''' angle ring of one flange thickness over the leg height above the plate. Example: OD 34,
    ''' stack 24, Tf 1 give a volume of 455.5 in³ before scaling.
    ''' </summary>
    Public ReadOnly Property WtFlange() As Double
        Get
            If StandardFlange.IsANSIFlange Then
                Return StandardFlange.Weight.Lb.Value
            Else
                Dim Wt As Double = PI / 4 * Abs(FlangeOD.Inches.Value ^ 2 - StackOD.Inches.Value ^ 2) * Tf.Inches * 0.0005787037037037037 * 490 'shell thickness is ignored
                Dim WtAngle As Double = If(IsAngle, PI / 4 * ((StackOD.Inches + 2 * Tf.Inches) ^ 2 - StackOD.Inches ^ 2) * (Angle.Inches.Value - Tf.Inches) * 0.0005787037037037037 * 490, 0)
                Wt += WtAngle
                Return Wt
            End If
        End Get
    End Property
    Public Property WtFlangeUI() As UIEntry
        Get
            Return _WtFlangeUI
        End Get
        Set(value As UIEntry)
            _WtFlangeUI = value
        End Set
    End Property
    Private _WtFlangeUI As UIEntry
    ''' <summary>
    ''' Each bolt is modeled as a rod through two flange thicknesses plus six diameters, multiplied
    ''' by the bolt count and by 1.1.
    ''' </summary>
    Public ReadOnly Property WtBolts() As Double
        Get
            Return PI / 4 * Dbolt.Inches ^ 2 * (Tf.Inches * 2 + Dbolt.Inches * 6) * 0.0005787037037037037 * 490 * NboltValue * 1.1
        End Get
    End Property
    Public Property WtBoltsUI() As UIEntry
        Get
            Return _WtBoltsUI
        End Get
        Set(value As UIEntry)
            _WtBoltsUI = value
        End Set
    End Property
    Private _WtBoltsUI As UIEntry
    ''' <summary>
    ''' Gusset profile = rectangle Lgus·SFlat + rectangle (Hg - SFlat)·SFlat + triangle 0.5·(Lgus -
    ''' SFlat)·(Hg - SFlat), times Tg, density and a fixed factor, with one gusset per bolt.
    ''' Example: Lgus 5, SFlat 1, Hg 6 give 20 in². Returns 0 without gussets.
    ''' </summary>
    Public ReadOnly Property WtGussets() As Double
        Get
            Dim Lgus As Double = Abs(FlangeOD.Inches.Value - StackOD.Inches.Value) * 0.5
            Dim Wgus As Double
            Wgus += (Lgus * SFlat.Inches + (Hg.Inches - SFlat.Inches) * SFlat.Inches + 0.5 * (Lgus - SFlat.Inches) * (Hg.Inches - SFlat.Inches)) * Tg.Inches * Material.DensityValue * 0.0005787037037037037 * NboltValue
            Return If(Not IsGusset, 0, Wgus)
        End Get
    End Property
    Public Property WtGussetsUI() As UIEntry
        Get
            Return _WtGussetsUI
        End Get
        Set(value As UIEntry)
            _WtGussetsUI = value
        End Set
    End Property
    Private _WtGussetsUI As UIEntry
    ''' <summary>
    ''' One flange at the riser bottom or top (within tolerance), two elsewhere.
    ''' </summary>
    Public ReadOnly Property FlangeQty() As Integer
        Get
            'Add an extra flange if it is a full penetration or socket weld and mate needs to be considered
            Return If(Elevation.IsZero(0.0001) Or ValretroFunctions.IsMatch(Elevation, RiserHt, 0.01), 1, 2)
        End Get
    End Property
    Public Property FlangeQtyUI() As UIEntry
        Get
            Return _FlangeQtyUI
        End Get
        Set(value As UIEntry)
            _FlangeQtyUI = value
        End Set
    End Property
    Private _FlangeQtyUI As UIEntry
    ''' <summary>
    ''' Flanges and gussets are counted once per flange; the bolts are counted once.
    ''' </summary>
    Public Overrides Property WeightValue() As Double
        Get
            Dim DOD As CommonUnit = StackOD.Inches
            Return FlangeQty * WtFlange + FlangeQty * WtGussets + WtBolts
        End Get
        Set(value As Double)
            'Do nothing
        End Set
    End Property

    ''' <summary>
    ''' The same list feeds the form and the help builder.
    ''' </summary>
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            Return New IEntry() {ElevUI, StandardUI, IsInsideStack, FlangeOD, RadialDistOD, FlangeBCD, RadialDistBC, IsAngle, Angle, Tf, MatlBtnUI, MatlBoltBtnUI, NboltUI, Dbolt, FpUI, KUI, StraddleCenterlines, Twi, Two, Fw, IsGusset, Tg, Hg, SFlat, FlangeDetailBtnUI}
        End Get
    End Property

#End Region

#End Region

#Region "Help"
    ''' <summary>
    ''' Help text with the design-basis link, key diagrams and the entry descriptions built from
    ''' UIEntries.
    ''' </summary>
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            With New ClsOutput_Collection
                .AddLineMulti("This form is used when a stack body flange is being used to splice the stack cylinders, rather than a weld.  A weld is considered the most structurally sound way to connect two cylinders; however, there are many instances where a bolted flange splice is more desirable.  The flare is designed using the following basis:", Align:=HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddURL("", "https://support.example/a/solutions/articles/43000498351", "Structural Flange Design Basis", _Align:=HorizontalAlignment.Left)
                .AddBlank()
                .AddLineMulti("There are two types of flanges that can be specified, either with or without gussets.", Align:=HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .AddLine("Structural Flange Without Gusset", Colors.Blue, HorizontalAlignment:=HorizontalAlignment.Left)
                .AddImage("SF_Side", 350, HorizontalAlignment.Center)
                .AddBlank()
                .AddLine("Structural Flange With Gussets", Colors.Blue, HorizontalAlignment:=HorizontalAlignment.Left)
                .AddImage("SF_Side_Gus", 350, HorizontalAlignment.Center)
                .AddBlank()
                .AddLineMulti("A 'Standard' option exists, where the user can select to use standard dimensions of a plate flange (Valretro Standard Recommended Dimensions) or some common ANSI flange standards.  If an ANSI flange standard is used, the software approximates those dimensions and treats it as a structural plate flange, since the software can not fully analyze an ANSI flange.", Align:=HorizontalAlignment.Left, TextIndent:=105)
                .AddBlank()
                .Add(HelpBuilders.HelpBuilder.Standard(UIEntries, "Structural Flanges", "Structural Flanges Help", "", "", .With, TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                .Add(Eyeshot3D.HelpEyeshot("Structural Flange 3D Graphics", TOCLevel, HeaderTextHorizontalAlignment))
                Return .With
            End With
        End Get
    End Property
#End Region
End Class
