' Abstract base for stack supports: a plain baseplate, a gusseted baseplate, an anchor chair or a
' support lug chair. It holds the shared bolt, plate, gusset, weld, concrete and material inputs,
' with their UI bindings, file persistence and validation. The BaseplateType and SupportChairType
' strings drive visibility, the gusset count, weld size, spacing formulas and the key diagram.
' Analysis takes the pinned support's reactions for each checked load, reduces them into Mbp, Vbp
' and Sbp, and calls the derived class's Calculation, which records worst cases. A second pass
' repeats Calculation for the loads to be reported, to build the output. Calculation_StandAlone
' fills the same state directly, without a finite element model.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

<Serializable()> Public MustInherit Class ClsSupportBase
    Inherits WPFNotificationsBaseRiser
    Implements IModelBuild, IKeyDiagram, IElevations

#Region "Variables and Initialization"

#Region "Initialization"

    ''' <summary>
    ''' The 3D model flag starts off, so edits made outside ModelBuild are treated as non-local.
    ''' </summary>
    Public Sub New()
        LocalModel = False
    End Sub

#End Region

#Region "Variables"

    ''' <summary>
    ''' True only while ModelBuild is generating entities on its background task; it is reset to
    ''' False before the entities are added to the viewport.
    ''' </summary>
    Public Property LocalModel As Boolean

#Region "Colors"

    ''' <summary>
    ''' First-column highlight colours shared by the UI items below: bolts, concrete, gussets and
    ''' material each get their own brush.
    ''' </summary>
    Public ColorBolt As Media.Brush = Media.Brushes.LightCoral
    Public ColorConcrete As Media.Brush = Media.Brushes.LightYellow
    Public ColorGusset As Media.Brush = Media.Brushes.LightCyan
    Public ColorWasher As Media.Brush = Media.Brushes.LightSalmon
    Public ColorMaterial As Media.Brush = Media.Brushes.LightSeaGreen
    Public ColorBlue As Media.Brush = Media.Brushes.Blue

#End Region

#End Region

#Region "Properties"

#Region "Chair or Baseplate"

    ''' <summary>
    ''' Guarded setter: a value not in SupportChairTypeList is silently ignored, so the previous
    ''' type stays and Validate is not run. Only an accepted value triggers revalidation.
    ''' </summary>
    Public Property SupportChairType As String
        Get
            Return _SupportChairType
        End Get
        Set(value As String)
            If value.In(SupportChairTypeList) Then
                _SupportChairType = value
                Validate()
            End If
        End Set
    End Property : Private _SupportChairType As String = "None"
    Public ReadOnly Property SupportChairTypeList As IEnumerable(Of String)
        Get
            Return {"None", "Support Lug Chair"}
        End Get
    End Property
    ''' <summary>
    ''' The only chair type besides "None", so this is True exactly when a lug chair is selected.
    ''' </summary>
    Public Function IsSupportChair() As Boolean
        Return SupportChairType.In({"Support Lug Chair"})
    End Function
    ''' <summary>
    ''' The label and tooltip are built from the owning object's Header at display time, so each
    ''' derived support shows its own name.
    ''' </summary>
    Public Property SupportChairTypeUI As New UIDropDown(Me, NameOf(SupportChairType), "Type", "Select the type of baseplate which is supporting the stack.", NameOf(SupportChairTypeUI)) With {.BindItemSource = NameOf(SupportChairTypeList), .SetDescription = Function(x As ClsSupportBase) x.Header, .SetToolTip = Function(x As ClsSupportBase) $"Select the type of {x.Header} which is supporting the stack."}
    ''' <summary>
    ''' Same guard as SupportChairType: strings outside BaseplateTypeList are dropped without error
    ''' and without revalidation.
    ''' </summary>
    Public Property BaseplateType As String
        Get
            Return _BaseplateType
        End Get
        Set(value As String)
            If value.In(BaseplateTypeList) Then
                _BaseplateType = value
                Validate()
            End If
        End Set
    End Property : Private _BaseplateType As String = "None"
    Public ReadOnly Property BaseplateTypeList As IEnumerable(Of String)
        Get
            Return {"None", "Single Baseplate", "Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"}
        End Get
    End Property
    ''' <summary>
    ''' Any of the four non-"None" entries counts as a baseplate, including both chair plate types.
    ''' </summary>
    Public Function IsBaseplate() As Boolean
        Return BaseplateType.NotIn({"None"})
    End Function
    Public Property BasePlateTypeUI As New UIDropDown(Me, NameOf(BaseplateType), "Type", "Select the type of baseplate which is supporting the stack.", NameOf(BasePlateTypeUI)) With {.BindItemSource = NameOf(BaseplateTypeList), .SetDescription = Function(x As ClsSupportBase) x.Header, .SetToolTip = Function(x As ClsSupportBase) $"Select the type of {x.Header} which is supporting the stack."}

#End Region

#Region "Standard Dimensions"

    Public ReadOnly Property ButtonStandardText() As String
        Get
            Return "Get Standard Dimensions"
        End Get
    End Property

    ''' <summary>
    ''' Shown only when a baseplate or a lug chair is selected, because the standard dimensions need
    ''' a defined support geometry. ExcludedInputEcho keeps the button out of the input echo.
    ''' </summary>
    Public Property StandardlUI As New UIButton(Me, NameOf(ButtonStandardText), "Standard", "Click to populate the dimensions with the standard dimensions based upon the stack diameter and bolt diameter.", NameOf(StandardlUI)) With {.Description = "Populate with Standard Dimensions", .ClickMethod = AddressOf StandardClick, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate OrElse x.IsSupportChair, .ExcludedInputEcho = True}
    ''' <summary>
    ''' Validation is switched off while StandardDimensions overwrites many inputs, and then run
    ''' once at the end. This avoids revalidating after each assignment and against half-updated
    ''' values.
    ''' </summary>
    Protected Sub StandardClick()
        If ValretroBox.Show("Overwrite values with standard dimensions?", "Overwrite Dimensions?", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
            DisableValidation = True
            StandardDimensions()
            DisableValidation = False
            Validate()
        End If
    End Sub

    Public Property SupportLugStandard As New ClsSupportLugStandard

    Protected Function SupportLugElev() As Double
        Return Riser.Supports.FindSupportEl
    End Function

    ''' <summary>
    ''' Base behaviour only makes sure a positive stack diameter exists before derived classes size
    ''' anything from it. The user is prompted in feet until Dstk.Inches is above zero. A cancelled
    ''' prompt exits without changing anything, and a zero or negative entry shows a message and
    ''' loops again.
    ''' </summary>
    Protected Overridable Sub StandardDimensions()
        Do While Dstk.Inches <= 0
            If Not EditValues.SingleInput(Dstk.Feet.Value, PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.Ft_m_3places, NameOf(Dstk), "The diameter at the base of the stack is needed in order to determine the standard baseplate dimensions; however, no baseplate diameter is detected.  Please manually enter the stack outer diameter and the standard baseplate dimensions will be calculated based upon the entered value.", "Stack Diameter at Baseplate", "Enter Stack Diameter") Then Exit Sub
            If Dstk.Feet <= 0 Then ValretroBox.Show("OD must be > 0, please re-renter", "Stack Outer Diameter at Base", MessageBoxButton.OK)
        Loop
    End Sub

#End Region

#Region "Anchor Bolts and Gussets"

#Region "Basic Bolt Information"

    'Anchor bolt details appear in RoA Tables 11.1, 11.2, and 11.3 (page 900) and table 11.4 (page 915).
    Public Property Friction As New Units.Dimensionless(Me, "μ", "Coefficient of Friction", "Most, if not all, of the shear is typically resisted by the friction between the baseplate and support.  This shear resistance is calculated by the total of the dead weight (Corroded) plus any pretension that may exist in the bolts, multiplied by the coefficient of friction.  The coefficient should never be greater than 1.  For Steel on Concrete use 0.4 (Per AISC Steel Design Guide 'Base Plate and Anchor Rod Design' 2nd edition).  For Mild Steel on Mild Steel use 0.3.  There are values as high as 0.74 found in references, but we recommend 0.3 because the the steel being wet and/or having oil/grease can drastically reduce the value.", PublicConst.Sign.UnSigned, "Friction") With {.Col0Color = ColorConcrete, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair}
    ''' <summary>
    ''' BoltMaterial owns the bolt specification, override flag and stresses. The wrapper properties
    ''' below read and write through to it, so they never hold their own copy.
    ''' </summary>
    Public Property BoltMaterial As New ClsBoltMatl
    Public Property MaterialBolt As String
        Get
            Return BoltMaterial.MatlSpec
        End Get
        Set(value As String)
            BoltMaterial.MatlSpec = value
        End Set
    End Property
    Protected Property MaterialBoltOverride As Boolean
        Get
            Return BoltMaterial.Override
        End Get
        Set(value As Boolean)
            BoltMaterial.Override.Value = value
        End Set
    End Property
    ''' <summary>
    ''' Built fresh on each read from BoltMaterial.UltimateStress, taken as psi and displayed in
    ''' ksi/MPa, so it always reflects the current bolt material.
    ''' </summary>
    Public ReadOnly Property FboltUlt As Units.Stress
        Get
            Return New Units.Stress(Me, Html.SubscriptDouble("F", "b", "ult"), "Bolt Ultimate Tensile Stress", Nothing, PublicConst.Sign.Signed, NameOf(FboltUlt)) With {.SetDefaultValue = Units.Stress.From.PSI(BoltMaterial.UltimateStress), .SetDefaultKsiMPa = True}
        End Get
    End Property
    Public Property FboltYield As Double
        Get
            Return BoltMaterial.YieldStress
        End Get
        Set(value As Double)
            BoltMaterial.YieldStress = value
        End Set
    End Property
    Public ReadOnly Property ButtonBoltMatlText As String
        Get
            Return BoltMaterial.MatlSpec
        End Get
    End Property
    Public Property BoltMatlUI As New UIButton(Me, NameOf(ButtonBoltMatlText), "Bolt", "Click to Select the Bolt Material", NameOf(BoltMatlUI)) With {.Description = "Bolt Material", .ClickMethod = AddressOf BoltMatlClick, .Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair}
    ''' <summary>
    ''' Validate runs only when the edit dialog returns True. A cancelled dialog leaves the state as
    ''' it was and does not revalidate.
    ''' </summary>
    Private Sub BoltMatlClick()
        If WPFUserInput.Edit(BoltMaterial, "Anchor Bolt Material") Then Validate()
    End Sub

    ''' <summary>
    ''' Unlike the type setters, this accepts any string without checking BasisBoltDesignList, and
    ''' revalidates on every assignment.
    ''' </summary>
    Public Property BasisBoltDesign As String
        Get
            Return _BasisBoltDesign
        End Get
        Set(value As String)
            _BasisBoltDesign = value
            Validate()
        End Set
    End Property : Private _BasisBoltDesign As String
    Public ReadOnly Property BasisBoltDesignList As List(Of String)
        Get
            Return New List(Of String) From {"ACI 318-19", "AISC 15th edition", "Brownell & Young", "British", "CSA A23.3:2019", "CSA S16"}
        End Get
    End Property
    Public Property BasisBoltDesignUI As New UIDropDown(Me, NameOf(BasisBoltDesign), Html.Subscript("Basis", "b"), "ValretroStack only checks the steel anchor bolt for shear and tension, it does not design the foundation system as a whole.", NameOf(BasisBoltDesignUI)) With {.Description = "Basis for Bolt Design", .BindItemSource = NameOf(BasisBoltDesignList), .Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair}

    'Utilize RoA Tables 11.1 thru 11.3 (page 900)
    Protected ReadOnly Property BoltAngleDeg As Double
        Get
            ' Even angular pitch of the bolts on the bolt circle: 8 bolts give 360/8 = 45 degrees,
            ' or about 0.785 rad below.
            Return 360.0 / Nbolt.All.Value
        End Get
    End Property
    Protected ReadOnly Property BoltAngleRad As Double
        Get
            Return BoltAngleDeg * System.Math.PI / 180
        End Get
    End Property

    Public Property Nbolt As New Units.Integer(Me, Html.Subscript("N", "bolt"), "Number of Bolts", "Number of bolts.  In the case of a baseplate the number of bolts are generally recommended to be in multiples of 4, so that the bolts can straddle centerlines.  For support lug chairs the number of bolt input is indicative of the number of bolts per lug, and the only acceptable options are 2 or 4.", PublicConst.Sign.UnSigned, NameOf(Nbolt)) With {.Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair} 'Number of bolts in the baseplate
    ''' <summary>
    ''' Looks up the nut across-flats size from the two parallel tables below, matched by position:
    ''' a 1 in bolt sits beside 0.8125 in. Passing a positive OverrideBoltDia checks another
    ''' diameter; zero or negative falls back to Dbolt.
    ''' </summary>
    Protected Function NutFlatDimension(Optional OverrideBoltDia As Double = 0) As Double
        Return List_Lookup(BoltDiameters, NutFlatDimensions, If(OverrideBoltDia > 0, OverrideBoltDia, Dbolt.Inches))
    End Function
    Public Property Dbolt As New Units.Length(Me, Html.Subscript("D", "bolt"), "Nominal Bolt Diameter", "Nominal Bolt Diameter", PublicConst.Sign.UnSigned, NameOf(Dbolt)) With {.Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair} 'Bolt Diameter
    Public Property Dbh As New Units.Length(Me, Html.Subscript("D", "bh"), "Bolt Hole Diameter", "The diameter of hole in the bottom plate, and typically this is in the range of 0.125 in [3 mm] to 0.5 in [12 mm].  Field installation is easier if this value is larger, and so for double anchor chairs a value of at least 0.5 in [12 mm] is recommended.  Since the shear load is typically transferred to the foundation by friction between the baseplate and foundation, the bolts are not considered to take any shear load.", PublicConst.Sign.UnSigned, NameOf(Dbh)) With {.Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair} 'Bolt hole diameter.  'Bolt Hole Diameter (2-15)
    Public Property CAbolt As New Units.Length(Me, Html.Subscript("CA", "bolt"), "Bolt Corrosion Allowance", "The corrosion allowance that is to be applied to the bolt.  For example, if the diameter of the bolt is 20 mm and the corrosion allowance is 3 mm, then the diameter is taken from 17 mm.", PublicConst.Sign.UnSigned, NameOf(CAbolt)) With {.Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair} 'Corrosion on the bolt
#End Region

#Region "Baseplate and Gusset Material"

    ''' <summary>
    ''' Baseplate and gusset material. The properties below expose its specification, override flag,
    ''' temperature, hot yield, hot modulus and density without copying them.
    ''' </summary>
    Public MaterialBP As New ClsMaterial
    Public Property MaterialBPSpec As String
        Get
            Return MaterialBP.MaterialSpecification
        End Get
        Set(value As String)
            ' The chosen specification is written to both the normal and the override
            ' specification, so the two stay the same after a direct assignment.
            MaterialBP.MaterialSpecification = value
            MaterialBP.MaterialSpecificationOverride = value
        End Set
    End Property
    Protected Property MaterialBPOverride As Boolean
        Get
            Return MaterialBP.Override
        End Get
        Set(value As Boolean)
            MaterialBP.Override.Value = value
        End Set
    End Property
    Public Property TempH As Double
        Get
            Return MaterialBP.Temperature.Fahrenheit
        End Get
        Set(value As Double)
            MaterialBP.Temperature.Fahrenheit.Value = value
        End Set
    End Property
    ''' <summary>
    ''' A new Stress is built on each read from MaterialBP.Hot_Fy. The setter stores the value back
    ''' in psi, so the material object remains the only store.
    ''' </summary>
    Public Property Fyh As Units.Stress
        Get
            Return New Units.Stress(Me, Html.Subscript("F", "y"), "", Nothing, PublicConst.Sign.Signed, NameOf(Fyh)) With {.SetDefaultValue = Units.Stress.From.PSI(MaterialBP.Hot_Fy)}
        End Get
        Set(value As Units.Stress)
            MaterialBP.Hot_Fy = value.PSI
        End Set
    End Property
    Public Property Eh As Units.Stress
        Get
            Return New Units.Stress(Me, Html.Subscript("E", "h"), "Steel Hot Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, NameOf(Eh)) With {.SetDefaultValue = Units.Stress.From.PSI(MaterialBP.Hot_E)}
        End Get
        Set(value As Units.Stress)
            MaterialBP.Hot_E = value.PSI
        End Set
    End Property

    'Page 49 Eq.2-21
    Protected Function Ec() As Units.Stress
        ' Concrete modulus comes from the Concrete object's Econc, read in psi.
        Return New Units.Stress(Me, Html.Subscript("E", "c"), "Concrete Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, NameOf(Ec)) With {.SetDefaultValue = Units.Stress.From.PSI(Concrete.Econc)}
    End Function


    Public Property Density As Double
        Get
            Return MaterialBP.DensityValue
        End Get
        Set(value As Double)
            MaterialBP.DensityValue = value
        End Set
    End Property

    'Pg 210 Eq. 4-42
    Protected Property U As New Units.Dimensionless(Me, "μ", "Poisons ratio", Nothing, PublicConst.Sign.Signed, NameOf(U)) With {.SetDefaultValue = Units.Dimensionless.From.Places1(0.3)}

    Public Property MaterialUI As New UIButton(Me, NameOf(MaterialBPSpec), "Matl", "Click to Select the Baseplate Material", NameOf(MaterialUI)) With {.Description = "Material", .ClickMethod = AddressOf MaterialClick, .Col0Color = ColorMaterial, .SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.NotIn({"None"}) Or x.SupportChairType.NotIn({"None"})}
    ''' <summary>
    ''' Alpha, Sa and Fu are hidden before the material dialog opens, so only the properties this
    ''' support uses are shown. Validate runs only if the dialog is accepted.
    ''' </summary>
    Private Sub MaterialClick()
        MaterialBP.Alpha.SetVisibility = Function(x) False
        MaterialBP.Sa.SetVisibility = Function(x) False
        MaterialBP.Fu.SetVisibility = Function(x) False
        If WPFUserInput.Edit(MaterialBP, "Material") Then Validate()
    End Sub

#End Region

#Region "Baseplate and Gusset Geometry"

    Public Property Caplt As New Units.Length(Me, Html.Subscript("CA", "plt"), "Plate Corrosion Allowance", "The corrosion allowance that is to be applied to the plates.  The corrosion allowance is the total to be applied to the plate on both sides.  For example, if the plate is 12 mm and the corrosion allowance is 3 mm, then the plate will be considered to be 9 mm.", PublicConst.Sign.UnSigned, NameOf(Caplt)) With {.SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair, .Col0Color = ColorMaterial}

    Public Property Fuw As New Units.Stress(Me, Html.Subscript("F", "wu"), "Weld Ultimate Tensile Stress", "The ultimate tensile strength of weld, typically 70,000 psi [482.63 MPa]", PublicConst.Sign.UnSigned, NameOf(Fuw)) With {.SetVisibility = Function(x As ClsSupportBase) x.IsBaseplate Or x.IsSupportChair, .SetDefaultImperial = "PSI"}

    ''' <summary>
    ''' True for every gusseted layout: the gusseted single baseplate, both chair plate types and
    ''' the support lug chair. Only a plain single baseplate without a chair is excluded.
    ''' </summary>
    Public ReadOnly Property IsGusset As Boolean
        Get
            Return BaseplateType.In({"Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"}) OrElse SupportChairType.In({"Support Lug Chair"})
        End Get
    End Property
    Public Property Tg As New Units.Length(Me, Html.Subscript("T", "g"), "Thickness of Gusset", "The thickness of the gusset plate.  If a Corrosion Allowance for the plate is utilized then the thickness is reduced by that Corrosion Allowance for the analysis.", PublicConst.Sign.UnSigned, NameOf(Tg)) With {.SetVisibility = Function(x As ClsSupportBase) x.IsGusset, .Col0Color = ColorGusset}
    ''' <summary>
    ''' Clear spacing between gussets across a bolt. Gusset-less types return a hidden "Not
    ''' Applicable" length. With two gussets per bolt it is Wg. Otherwise it is the bolt-circle arc
    ''' per bolt minus one gusset: Dbc = 48 in, Nbolt = 8 and Tg = 0.5 give 48π/8 − 0.5 ≈ 18.35 in.
    ''' The value is read through a lambda, so it follows later input changes.
    ''' </summary>
    Public Function Bx(ParameterBetweenGus As String) As Units.Length
        Select Case BaseplateType
            ' An empty Case lets the gusseted types drop through to the gusset-count branches
            ' below; every other type returns at once.
            Case "Chair Continuous Plate", "Single Baseplate with Gussets", "Chair Segmented Plate"
            Case Else
                Return New Units.Length(Me, ParameterBetweenGus, "Not Applicable", Nothing, PublicConst.Sign.Signed, NameOf(Bx)) With {.OutputMainShow = False, .OutputPost = ClsOutput_Collection.NotApplicable}
        End Select
        If Me.NumGusset = 2 Then
            Return New Units.Length(Me, ParameterBetweenGus, $"Gusset Inside Spacing Between Gussets: {Wg}", Nothing, PublicConst.Sign.Signed, NameOf(Bx)) With {.BaseOverrideGet = Function(x As ClsSupportBase) x.Wg.Inches.Value}
        Else
            Return New Units.Length(Me, ParameterBetweenGus, $"Gusset Spacing Inside of Bolt Region: ({Dbc}•π/{Nbolt})-{Tg}", Nothing, PublicConst.Sign.Signed, NameOf(Bx)) With {.BaseOverrideGet = Function(x As ClsSupportBase) x.Dbc.Inches * Math.PI / x.Nbolt.All - x.Tg.Inches}
        End If
    End Function

    ''' <summary>
    ''' Clear spacing outside the bolt region, for two gussets per bolt only. It is the arc per bolt
    ''' minus Wg and both gusset thicknesses: Dbc = 48 in, Nbolt = 8, Wg = 4 and Tg = 0.5 give 18.85
    ''' − 4 − 1 ≈ 13.85 in. Unlike Bx, the value is fixed when Bs() runs.
    ''' </summary>
    Public Function Bs() As Units.Length
        Dim ParameterBetweenBoltGusSpace As String = Html.Subscript("b", "s")
        Select Case BaseplateType
            Case "Chair Continuous Plate", "Single Baseplate with Gussets", "Chair Segmented Plate"
            Case Else
                Return New Units.Length(Me, ParameterBetweenBoltGusSpace, $"Gusset Spacing Outside of Bolt Region: Not Applicable for 1 Gusset Per Bolt", Nothing, PublicConst.Sign.Signed, NameOf(Bs)) With {.OutputMainShow = False, .OutputPost = ClsOutput_Collection.NotApplicable}
        End Select
        If Me.NumGusset = 2 Then
            Dim answer1 As New Units.Length(Me, ParameterBetweenBoltGusSpace, $"Gusset Spacing Outside of Bolt Region: ({Dbc}•π/{Nbolt})-{Wg}-2•{Tg}", Nothing, PublicConst.Sign.Signed, NameOf(Bs)) With {.SetDefaultValue = Units.Length.From.Inches(Dbc.Inches * Math.PI / Nbolt.All - Wg.Inches - 2 * Tg.Inches)}
            Return answer1
        Else
            ' One gusset per bolt has no outer region, so a zero length is returned rather than an
            ' N/A marker.
            Dim answer1 As New Units.Length(Me, ParameterBetweenBoltGusSpace, $"Gusset Spacing Outside of Bolt Region: Not applicable", Nothing, PublicConst.Sign.Signed, NameOf(Bs)) With {.SetDefaultValue = Units.Length.From.Inches(0)}
            Return answer1
        End If
    End Function
    ''' <summary>
    ''' Centre-to-centre gusset spacing. Two gussets per bolt give Wg + Tg, for example 4 + 0.5 =
    ''' 4.5 in. One gusset gives the full arc per bolt on the bolt circle, Dbc·π/Nbolt, for example
    ''' 48π/8 ≈ 18.85 in. Non-gusseted types return a hidden N/A length.
    ''' </summary>
    Public Function GussetCenterSpacing(Optional ByRef Parameter As String = "b") As Units.Length
        'Can calculate either using inside of bolt region, or outside.
        'Typically left in terms of outside region for most calculations (brownell and young)
        Select Case BaseplateType
            Case "Chair Continuous Plate", "Single Baseplate with Gussets", "Chair Segmented Plate"
            Case Else
                Return New Units.Length(Me, "b", "Not Applicable", Nothing, PublicConst.Sign.Signed, NameOf(GussetCenterSpacing)) With {.OutputMainShow = False, .OutputPost = ClsOutput_Collection.NotApplicable}
        End Select
        If Me.NumGusset = 2 Then
            Return New Units.Length(Me, "b", $"Gusset Inside Spacing: {Wg}+{Tg}", Nothing, PublicConst.Sign.Signed, NameOf(GussetCenterSpacing)) With {.BaseOverrideGet = Function(x As ClsSupportBase) x.Wg.Inches + x.Tg.Inches}
        Else
            Return New Units.Length(Me, "b", $"Gusset Inside Spacing: {Dstk}•π/{Nbolt}", Nothing, PublicConst.Sign.Signed, NameOf(GussetCenterSpacing)) With {.BaseOverrideGet = Function(x As ClsSupportBase) x.Dbc.Inches * Math.PI / x.Nbolt.All} 'The bolt diameter is in reality a circle with radius of dstk/2 - (1/2)*w - 2 t.  But because the parameters were set up SPROPS960 in relation to the circle radius of dbc/2, then instead of doing this the dstk/2 is replaced with the dbc/2 thus a double correction for (dstk/2-(1/2) * w - 2 t) - dbc/2
        End If
    End Function
    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so this shows for any support lug chair, or for a
    ''' gusseted baseplate type with two gussets per bolt.
    ''' </summary>
    Public Property Wg As New Units.Length(Me, Html.Subscript("W", "g"), "Inside Spacing of Gussets", "The inside spacing of the gusset plates if 2 are used per bolt.", PublicConst.Sign.UnSigned, NameOf(Wg)) With {.SetVisibility = Function(x As ClsSupportBase) x.SupportChairType = "Support Lug Chair" OrElse x.BaseplateType.In({"Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"}) AndAlso x.NumGusset = 2, .Col0Color = ColorGusset} 'Inside Spacing of the Gussets
    Public Property Ts As New Units.Length(Me, Html.Subscript("T", "s"), "Thickness of Upper & Lower Plates", "The thickness of the upper plate and lower plates.", PublicConst.Sign.UnSigned, NameOf(Ts)) With {.SetVisibility = Function(x As ClsSupportBase) x.SupportChairType.NotIn({"None"})} 'Baseplate Thickness (Top Plate, or just single upper plate)
    Public Property Dbc As New Units.Length(Me, Html.Subscript("D", "bc"), "Bolt Circle Diameter", "The bolt circle diameter of the baseplate.", PublicConst.Sign.UnSigned, NameOf(Dbc)) With {.SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.NotIn({"None"})} 'Bolt Circle Diameter
    ''' <summary>
    ''' The getter normalises the stored count for the current type and writes it back. A segmented
    ''' chair is always 2, a plain single baseplate is always 0, and the other gusseted types keep 1
    ''' or 2, with any other stored value reset to 2. With "None" the stored value is returned
    ''' unchanged.
    ''' </summary>
    Public Property NumGusset As Integer
        Get
            Select Case BaseplateType
                Case "Chair Segmented Plate"
                    _NumGussetValue = 2
                Case "Chair Continuous Plate", "Single Baseplate with Gussets"
                    If _NumGussetValue <> 1 And _NumGussetValue <> 2 Then _NumGussetValue = 2
                Case "Single Baseplate"
                    _NumGussetValue = 0
            End Select
            Return _NumGussetValue
        End Get
        Set(value As Integer)
            _NumGussetValue = value
            Validate()
        End Set
    End Property : Private _NumGussetValue As Double
    Public ReadOnly Property NumGussetList As IEnumerable(Of Integer)
        Get
            Return {1, 2}
        End Get
    End Property : Public Property NumGussetUI As New UIDropDown(Me, NameOf(NumGusset), Html.Subscript("N", "gus"), "Specify the number of gussets per anchor bolt.  If 1 is specified then the gusset is assumed to be placed at the middle of a pair of anchor bolts.  If 2 is specified, then two gussets are assumed to straddle each bolt, at the inside spacing Wg that is specified by the user.  In practice there may be other more unique gusset arrangements, but these two scenarios are all that have been considered in the application at this time.  For custom situations, the designer will have to use their best Engineering judgment on how to analyze.", NameOf(NumGussetUI)) With {.Description = "Number of Gussets per Bolt", .SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.In({"Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"}), .BindItemSource = NameOf(NumGussetList), .Col0Color = ColorGusset, .SetEnable = Function(x As ClsSupportBase) x.BaseplateType <> "Chair Segmented Plate"}
#End Region

#End Region

#Region "Concrete"

    Public Property Concrete As New ClsConcrete
    Public ReadOnly Property ButtonConcreteText As String
        Get
            Return Concrete.FcuButtonText
        End Get
    End Property : Public Property ConcreteUI As New UIButton(Me, NameOf(ButtonConcreteText), "Concrete", "Click to specify the concrete parameters when the baseplate is supported on a foundation.", NameOf(ConcreteUI)) With {.Description = "Concrete Specifications", .ClickMethod = AddressOf ConcreteClick, .SetVisibility = Function(x As ClsSupportBase) x.SupportChairType.NotIn({"Support Lug Chair", "None"}) Or (x.BaseplateType.NotIn({"None"}) AndAlso x.SupportType = "Concrete Foundation"), .Col0Color = ColorConcrete, .ExcludedInputEcho = True}

    Protected Sub ConcreteClick()
        If WPFUserInput.Edit(Concrete, "Concrete Specifications") Then Validate()
    End Sub

    Protected Function Fcallow() As Units.Stress
        ' The allowable bearing stress shown is taken straight from Concrete.Fc in psi; any
        ' reduction is left to that object.
        Return New Units.Stress(Me, Html.SubscriptDouble("F", "c", "allow"), "Allowable Concrete Bearing Stress", Nothing, PublicConst.Sign.Signed, NameOf(Fcallow)) With {.SetDefaultValue = Units.Stress.From.PSI(Concrete.Fc), .SetDefaultPsiKPa = True}
    End Function
#End Region

#Region "Base Dimensions, Stiffners, and Bolt Guides"

#Region "Support Type"

    ''' <summary>
    ''' A support lug chair forces the support type to "Rigid Steel Base" on every read, overwriting
    ''' the stored value. Other selections keep whatever was last assigned.
    ''' </summary>
    Public Property SupportType As String
        Get
            Select Case SupportChairType
                Case "Support Lug Chair"
                    _SupportType = "Rigid Steel Base"
            End Select
            Return _SupportType
        End Get
        Set(value As String)
            _SupportType = value
            Validate()
        End Set
    End Property : Private _SupportType As String
    Public ReadOnly Property SupportTypeList As IEnumerable(Of String)
        Get
            Return {"Concrete Foundation", "Rigid Steel Base"}
        End Get
    End Property
    Public Property SupportTypeUI As New UIDropDown(Me, NameOf(SupportType), "SupType", "Select the type of support for the baseplate.  It could either be supported on a steel structure or a concrete foundation.", NameOf(SupportTypeUI)) With {.Description = "Type of Support", .BindItemSource = NameOf(SupportTypeList), .Col0Color = ColorConcrete, .SetVisibility = Function(x As ClsSupportBase) x.SupportChairType.NotIn({"Support Lug Chair", "None"}) Or BaseplateType.NotIn({"None"})}

#End Region

#Region "Stack Geometry"

    ''' <summary>
    ''' Support elevation from the riser's support list. Null-conditional access returns 0 when
    ''' Riser or its Supports is not set, instead of throwing.
    ''' </summary>
    Protected ReadOnly Property Elev As Double
        Get
            Return (Riser?.Supports?.FindSupportEl).GetValueOrDefault()
        End Get
    End Property
    ''' <summary>
    ''' Outer stack diameter in inches at the support elevation, fed to Dstk through BaseOverride so
    ''' that Dstk follows the stack geometry.
    ''' </summary>
    Public ReadOnly Property DstkValue As Double
        Get
            Return FindOD(Elev).Inches
        End Get
    End Property
    Public Property Dstk As New Units.Length(Me, Html.Subscript("D", "stk"), "Stack Outer Diameter", Nothing, PublicConst.Sign.Signed, NameOf(Dstk)) With {.BaseOverride = NameOf(DstkValue)}
    Public Property DstkOutput As New Units.Length(Me, Html.Subscript("D", "stk"), "Stack Outer Diameter", Nothing, PublicConst.Sign.Signed, NameOf(DstkOutput))
    ''' <summary>
    ''' Stack thickness in inches at the support elevation. It is the base value for both Tstk and
    ''' Tstkoutput.
    ''' </summary>
    Public ReadOnly Property StackThkValue As Double
        Get
            Return FindThk(Elev, True).Inches
        End Get
    End Property
    Public Property Tstk As New Units.Length(Me, Html.Subscript("T", "stk"), "Corroded Stack Thickness", "Corroded thickness of Stack", PublicConst.Sign.UnSigned, NameOf(Tstk)) With {.BaseOverride = NameOf(StackThkValue)}
    Public Property Tstkoutput As New Units.Length(Me, Html.Subscript("T", "stk"), "Corroded Stack Thickness", "Corroded thickness of Stack", PublicConst.Sign.UnSigned, NameOf(Tstkoutput)) With {.BaseOverride = NameOf(StackThkValue)}

    ''' <summary>
    ''' Assigning a new pretension object re-points its Parent to this support, so it can always
    ''' reach its owner.
    ''' </summary>
    Public Property AnchorBoltPretension As ClsAnchorBoltPretension
        Get
            Return _AnchorBoltPretension
        End Get
        Set(value As ClsAnchorBoltPretension)
            value.Parent = Me
            _AnchorBoltPretension = value
        End Set
    End Property : Private _AnchorBoltPretension As New ClsAnchorBoltPretension With {.Parent = Me}

    Public ReadOnly Property PretensionDesc As String
        Get
            Return AnchorBoltPretension.ButtonText
        End Get
    End Property
    Public Property PretensionUI As New UIButton(Me, NameOf(PretensionDesc), Html.Subscript("P", "tens"), "Click to Specify the Pretension on the Anchor Bolts.  If the support is concrete and you desire to use pretension, then a Pipe Sleeve is required in the foundation.", NameOf(PretensionUI)) With {.Description = "Anchor Bolt Pretension", .ClickMethod = AddressOf PretensionClick, .Col0Color = ColorBolt, .SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.NotIn({"None"}) Or SupportChairType.NotIn({"None"})}
    ''' <summary>
    ''' Parent and the bolt ultimate stress are refreshed before the dialog opens, so the pretension
    ''' editor works from the current bolt material even after the material changed.
    ''' </summary>
    Protected Sub PretensionClick()
        AnchorBoltPretension.Parent = Me
        AnchorBoltPretension.FboltUlt = Me.BoltMaterial.UltimateStress
        If WPFUserInput.Edit(AnchorBoltPretension, "Anchor Bolt Pretension") Then Validate()
    End Sub

#End Region

#Region "Baseplate Weld"

    ''' <summary>
    ''' Fillet weld leg equals the thinnest plate it joins, because a weld cannot usefully exceed
    ''' the thinner part. For example Tb = 1, Tg = 0.5 and Tstk = 0.375 give 0.375 in. A lug chair
    ''' ("None" baseplate) uses Ts, Tg and Tstk. Every allowed baseplate type has a branch, so
    ''' WeldSize is always set.
    ''' </summary>
    Protected ReadOnly Property FilletWeldDims() As FilletWeldDimensions
        Get
            Dim WeldSize As Double
            If BaseplateType.In({"None"}) Then
                WeldSize = {Ts.Inches, Tg.Inches, Tstk.Inches}.Min
            Else
                Select Case BaseplateType
                    Case "Single Baseplate"
                        WeldSize = {Tb.Inches, Tstk.Inches}.Min
                    Case "Single Baseplate with Gussets"
                        WeldSize = {Tb.Inches, Tg.Inches, Tstk.Inches}.Min
                    Case "Chair Continuous Plate", "Chair Segmented Plate"
                        WeldSize = {Tb.Inches, TT.Inches, Tg.Inches, Tstk.Inches}.Min
                End Select
            End If
            ' Both legs are set to the same size, giving an equal-leg fillet.
            Return New FilletWeldDimensions(WeldSize, WeldSize, False, True)
        End Get
    End Property

    Public Property Fw As New Units.Length(Me, Html.Subscript("F", "w"), "Fillet Weld Size", "Specify the Fillet weld leg size to be used on the baseplate.  In practice more than one weld size may be used, but there is only the capability to enter a single fillet size to be used on the entire baseplate.  When multiple sizes exist, recommend entering the smallest size to be conservative in the analysis.", PublicConst.Sign.UnSigned, NameOf(Fw)) With {.SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.NotIn({"None"})}

#End Region

#Region "Baseplate and Gusset"

    Public Property Tb As New Units.Length(Me, Html.Subscript("T", "b"), "Thickness of Bottom Plate", "The thickness of the bottom plate of the baseplate.   If a Corrosion Allowance for the plate is utilized then the thickness is reduced by that Corrosion Allowance for the analysis.", PublicConst.Sign.UnSigned, NameOf(Tb)) With {.SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.NotIn({"None"})}
    Public Property TT As New Units.Length(Me, Html.Subscript("T", "t"), "Thickness of Top Plate", "The thickness of the top plate of the baseplate.   If a Corrosion Allowance for the plate is utilized then the thickness is reduced by that Corrosion Allowance for the analysis.", PublicConst.Sign.UnSigned, NameOf(TT)) With {.SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.In({"Chair Continuous Plate", "Chair Segmented Plate"})}
    ''' <summary>
    ''' The description switches between chair height and gusset height, matching the two meanings
    ''' given in the tooltip.
    ''' </summary>
    Public Property Hg As New Units.Length(Me, Html.Subscript("H", "g"), "", "If a single baseplate with gussets is being used, then its the height of the triangular gusset from the top of baseplate to the top of the gusset.  If it's an Anchor bolt chair then this represents the overall height of the anchor bolt chair inclusive of the top and bottom plate thickness.", PublicConst.Sign.UnSigned, NameOf(Hg)) With {.SetVisibility = Function(x As ClsSupportBase) x.BaseplateType.In({"Single Baseplate with Gussets", "Chair Continuous Plate", "Chair Segmented Plate"}), .Col0Color = ColorGusset, .SetDescription = Function(x As ClsSupportBase) If(x.BaseplateType.In({"Chair Continuous Plate", "Chair Segmented Plate"}), "Height of Anchor Chair", "Height of Gussets")}

#End Region

#End Region

#Region "Wu & Vertex"

    ''' <summary>
    ''' Shell yield comes from the riser element at the support, using hot or cold properties
    ''' according to the current Config.
    ''' </summary>
    Protected ReadOnly Property FyShell As Units.Stress
        Get
            Return New Units.Stress(Me, Html.Subscript("F", "y"), "Shell Yield Stress", Nothing, PublicConst.Sign.Signed, NameOf(FyShell)) With {.SetDefaultValue = Units.Stress.From.PSI(RisElem?.Fy(Config.IsHot))}
        End Get
    End Property
    Protected ReadOnly Property FuShell As Units.Stress
        Get
            Return New Units.Stress(Me, Html.Subscript("F", "u"), "Shell Ultimate Tensile Stress", Nothing, PublicConst.Sign.Signed, NameOf(FuShell)) With {.SetDefaultValue = Units.Stress.From.PSI(RisElem.Fu(Config.IsHot))}
        End Get
    End Property

    ''' <summary>
    ''' A non-Nothing cached value takes precedence. Otherwise the weak-axis plate bending allowable
    ''' is computed from the shell yield under the current code, ASD flag and stress factor.
    ''' </summary>
    Protected _FbShell As Units.Stress = Nothing
    Protected ReadOnly Property FbShell() As Units.Stress
        Get
            Return If(_FbShell, CurrentStress.PlateWeakBendingAllow(FyShell, ASD, StressFactor, Html.SubscriptDouble("F", "b", "shell")).MoveTo(Me, NameOf(FbShell)))
        End Get
    End Property
    Protected _Fbw As Units.Stress = Nothing
    ''' <summary>
    ''' Same caching pattern as FbShell, but from the baseplate material's hot yield.
    ''' </summary>
    Protected ReadOnly Property Fbw() As Units.Stress
        Get
            Return If(_Fbw, CurrentStress.PlateWeakBendingAllow(Fyh.PSI, ASD, StressFactor, Html.Subscript("F", "bw")).MoveTo(Me, NameOf(Fbw)))
        End Get
    End Property

    ''' <summary>
    ''' Strong-axis bending allowable for the baseplate material, computed on every call with no
    ''' cache.
    ''' </summary>
    Protected Function Fbs() As Units.Stress  'R&O Buch Chapter 7 Part 7.1 Table 4-1 Eq 5-27
        Return CurrentStress.PlateStrongBendingAllow(Fyh.PSI, ASD, StressFactor, Html.Subscript("F", "bs"))
    End Function
#End Region

#Region "Exist Only in Sub Classes"

#Region "MustOverride & Overrides"

    Public ReadOnly Property Title As String
        Get
            Return Header
        End Get
    End Property

#End Region

#End Region

#End Region

#Region "Former Template Bearing Variables"

    ''' <summary>
    ''' Parallel tables used by NutFlatDimension: each has 17 entries and is matched by index, so
    ''' any edit must keep the two lists aligned.
    ''' </summary>
    Private ReadOnly Property BoltDiameters As List(Of Double) = New List(Of Double) From {0.5, 0.625, 0.75, 0.875, 1, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.25, 2.5, 2.75, 3}
    Private ReadOnly Property NutFlatDimensions As List(Of Double) = New List(Of Double) From {0.4375, 0.53125, 0.625, 0.71875, 0.8125, 0.90625, 1, 1.09375, 1.1875, 1.28125, 1.375, 1.46875, 1.5625, 1.75, 1.9375, 2.125, 2.3125}
    ''' <summary>
    ''' Per-load state set by Analysis or Calculation_StandAlone before Calculation runs; derived
    ''' calculations read it rather than receiving it as arguments.
    ''' </summary>
    Protected Property ASD As Boolean
    Protected Property LoadNum As Integer
    Protected Property LoadDesc As String
    Protected Property WorstCases As ClsWorstCase_Collection
    Public Property Chg_Viewport As New ClsEntityChange_Collection

#End Region

#Region "Template Variables"

    Protected Property IsSeismicLoad As Boolean
    Public Property RisElem As ClsRisElem

#End Region

#End Region

#Region "Template Properties"

#Region "Results"

    ''' <summary>
    ''' Worst-case result text for the current LoadNum, or Nothing before any analysis has created
    ''' WorstCases.
    ''' </summary>
    Protected Function Result() As String
        Return WorstCases?.Result(LoadNum)
    End Function

#End Region

#Region "Load Conditions"

    ''' <summary>
    ''' The key diagram is chosen by checking a lug chair first, then the baseplate type and gusset
    ''' count. With neither selected, a 1×1 blank bitmap is returned so the binding always gets an
    ''' image, while ImgKeyDiagramVisible hides it.
    ''' </summary>
    Public ReadOnly Property ImgKeyDiagramSource As ImageSource Implements IKeyDiagram.ImgKeyDiagramSource
        Get
            If IsSupportChair() Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/SupportLug.png"))
            ElseIf BaseplateType = "Single Baseplate" Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/Single0Gus.png"))
            ElseIf BaseplateType = "Single Baseplate with Gussets" AndAlso NumGusset = 1 Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/Single1Gus.png"))
            ElseIf BaseplateType = "Single Baseplate with Gussets" AndAlso NumGusset = 2 Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/Single2Gus.png"))
            ElseIf BaseplateType = "Chair Continuous Plate" AndAlso NumGusset = 1 Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/ChairCont1Gus.png"))
            ElseIf BaseplateType = "Chair Continuous Plate" AndAlso NumGusset = 2 Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/ChairCont2Gus.png"))
            ElseIf BaseplateType = "Chair Segmented Plate" Then
                Return New BitmapImage(New Uri("pack://application:,,,/ZalsaDex;component/Resources/Baseplate/ChairSeg.png"))
            Else
                Return BitmapSource.Create(1, 1, 1, 1, Media.PixelFormats.BlackWhite, Nothing, New Byte(0) {}, 1)
            End If
        End Get
    End Property
    Public ReadOnly Property ImgKeyDiagramVisible As Visibility Implements IKeyDiagram.ImgKeyDiagramVisible
        Get
            Return (IsSupportChair() OrElse IsBaseplate()).ToVisibility
        End Get
    End Property
    ''' <summary>
    ''' Resultant support loads for the current load case: moment, vertical load and horizontal
    ''' shear, written by SetLoads or Calculation_StandAlone.
    ''' </summary>
    Protected Property Mbp As New Units.Moment(Me, Html.Subscript("M", "bp"), "Moment", Nothing, PublicConst.Sign.Signed, NameOf(Mbp)) With {.SetDefaultImperial = "KipFoot", .SetDefaultMetric = "KiloNewtonMeter"} ' From lug calc
    Protected Property Vbp As New Units.Force(Me, Html.Subscript("V", "bp"), "Vertical Load", Nothing, PublicConst.Sign.Signed, NameOf(Vbp)) With {.SetDefaultImperial = "Kips", .SetDefaultMetric = "Kilonewtons"}
    Protected Property Sbp As New Units.Force(Me, Html.Subscript("S", "bp"), "Shear Load", Nothing, PublicConst.Sign.Signed, NameOf(Sbp)) With {.SetDefaultImperial = "Kips", .SetDefaultMetric = "Kilonewtons"}
    ''' <summary>
    ''' A new bolt object is built on each read from the current diameter, strengths, corrosion
    ''' allowance and concrete anchor settings, so it never goes stale.
    ''' </summary>
    Protected ReadOnly Property Bolt As ClsBolt
        Get
            Return New ClsBolt(MaterialBolt, Dbolt.Inches, CDbl(FboltUlt), FboltYield, CAbolt.Inches, "COARSE", Concrete.AnchorType, Concrete.GroutPad)
        End Get
    End Property
    ''' <summary>
    ''' The root area is taken from the bolt's minor area and rewrapped under this object with a
    ''' metric display in square centimetres.
    ''' </summary>
    Protected ReadOnly Property Aroot As Units.Area
        Get
            Dim minorArea As Units.Area = Bolt.Bolt_Area("Minor Area", "Aroot").MoveTo(Me, "Aroot")
            Return New Units.Area(Me, Html.Subscript("A", "root"), minorArea.Description, Nothing, PublicConst.Sign.Signed, "Aroot") With {.SetDefaultValue = Units.Area.From.SquareInches(CDbl(minorArea)), .SetDefaultMetric = "square Centimeters"}
        End Get
    End Property
    ''' <summary>
    ''' Config comes from the FEA or the stand-alone caller. The helpers below read it directly, so
    ''' it must be set before they are called.
    ''' </summary>
    Protected Property Config As ClsConfig
    Protected Function IsHot() As Boolean
        Return Config.IsHot
    End Function
    Protected Function IsCorroded() As Boolean
        Return Config.Corroded
    End Function
    Protected Function Dir() As Integer
        Return Config.Direction
    End Function

    Public Property Pbolt As New Units.Force(Me, Html.Subscript("P", "bolt"), "Description", Nothing, PublicConst.Sign.Signed, NameOf(Pbolt)) With {.SetDefaultValue = Units.Force.From.Pounds(0), .SetDefaultMetric = "Kilonewtons"} ' 2-7, 1.2

#End Region

#Region "Results"

    Public Property Max_Shear As Double
    Public Property Max_Tension As Double
    Public Property Max_Comp_Stress As Double

#End Region

#End Region

#Region "Analysis Methods and Functions"

    ''' <summary>
    ''' The active stress code from the global stack system. Nothing when no stack system is loaded.
    ''' </summary>
    Protected Function CurrentStress() As IStressStandard
        Dim answer As IStressStandard = GlobalValretroStack.StackSys?.Codes.CurrentStress
        Return answer
    End Function
    Protected Property StressFactor As Double
    Protected Function SF() As Units.Dimensionless
        Return CurrentStress.StressFactor(StressFactor)
    End Function

    ''' <summary>
    ''' No elevations by default; derived supports may override this to report their own.
    ''' </summary>
    Public Overridable Function List_Elev() As IEnumerable(Of Double) Implements IElevations.List_Elev
        Return {}
    End Function

    ''' <summary>
    ''' Takes the first pinned restraint node as the support, reads its Y coordinate in feet, and
    ''' returns the riser element whose bottom is at that elevation. An empty pinned list makes
    ''' NodeList(0) throw.
    ''' </summary>
    Public Function GetRisElemAtSupport(FEA As ClsRisFEA) As ClsRisElem
        Dim NodeList As List(Of Integer) = FEA.Restraints.FindPinned
        Dim Node As Integer = NodeList(0)
        Dim answer As ClsJoint = FEA.Joints.FindInst(Node)
        Dim SupportElev As CommonUnit = answer.Y.Feet
        Return Riser.RisElems.FindElem_ElBot(SupportElev)
    End Function

    ''' <summary>
    ''' Two passes. The first runs every non-primary load whose combination is stress-checked,
    ''' skipping loads with all-zero reactions, and lets Calculation fill WorstCases. The second
    ''' builds the report, either for every calculated load (detailed output) or only for worst-case
    ''' loads, and reloads reactions before recalculating each one. Returns Nothing when neither a
    ''' baseplate nor a chair is selected.
    ''' </summary>
    Public Function Analysis(TOCLevel As Integer, FEA As ClsRisFEA, LoadCombos As ClsLoadCombo_Collection, _ASD As Boolean, CheckOut As ClsCheckOutput_Collection) As OutputResult
        Try
            'Just one level attachment to shell so one analysis
            WorstCases = New ClsWorstCase_Collection

            ' Maximums are reset so values from an earlier run cannot carry into this one.
            ClearMaximumLoads()
            If Me.BaseplateType = "None" And Me.SupportChairType = "None" Then Return Nothing

            Dim RestrainList = FEA.Restraints.FindPinned
            Dim NodeB As Integer = RestrainList(0)
            ' Stored so that FyShell, FuShell and derived calculations use the element at the
            ' support.
            RisElem = GetRisElemAtSupport(FEA)

            ASD = _ASD
            Dim ControlLoads As List(Of Integer) = New List(Of Integer)
            Dim Results As List(Of String) = New List(Of String)

            For Each FLC In FEA.LoadInfo
                LoadNum = FLC.LoadNum
                LoadDesc = FLC.Desc
                Config = FEA.Config
                Dim CheckStress As Boolean = LoadCombos.CheckStress(FLC.LoadNum)
                If Not FLC.PrimaryLoad And CheckStress Then
                    SetLoads(FEA.Reactions.Find_Reactions(NodeB, FLC.LoadNum))
                    If IsLoads() Then
                        Dim Result As String = ""
                        PerformCalculations(LoadCombos.FindCombo(FLC.LoadNum), WorstCases, Result)
                        ' ControlLoads and Results are appended together, so IndexOf on a load
                        ' number in the second pass finds its matching result text.
                        ControlLoads.Add(FLC.LoadNum)
                        Results.Add(Result)
                    End If
                End If
            Next
            Dim answer As New ClsOutput_Collection
            answer.AddHdr(TOCLevel, "Baseplate", "Baseplate Analysis", "", Results.ToResult, HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
            Dim list As IEnumerable(Of Integer) = If(IsDetailedOutputFunc, ControlLoads, WorstCases.List_LoadNum)
            For Each SubLoadNum In list
                Dim ControlLoad As String = WorstCases.Controlling(SubLoadNum)
                Dim FLC As FEA_LoadInfo.ClsLoadInfo = FEA.LoadInfo.FindInstanceOfLoadNum(SubLoadNum)
                Dim Header As String = $"{Riser.Name}{Me.Header} Analysis, Worst Case Load # {SubLoadNum} - {FLC.LoadDesc_Long}"
                Dim Citations As String = If(Me.BaseplateType.NotIn({"None"}), "Based Upon 'Process Equipment Design' by Brownell & Young", "")
                answer.AddHdr(TOCLevel + 1, $"{Riser.Name}{Me.Header}, Load # {SubLoadNum}", Header, Citations, Results(ControlLoads.IndexOf(SubLoadNum)), HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
                answer.AddBlank()
                If IsNotBlank(ControlLoad) Then
                    answer.AddLine("The following components are Controlled by this Load Case:")
                    answer.AddLine(ControlLoad)
                End If
                ' Reactions must be reloaded here, because the shared Mbp, Vbp and Sbp still hold
                ' the last load from the first pass.
                SetLoads(FEA.Reactions.Find_Reactions(NodeB, FLC.LoadNum))
                answer.Add(PerformCalculations(LoadCombos.FindCombo(FLC.LoadNum), WorstCases, Result))
            Next
            WorstCases.CheckOut($"{Riser.Name.Trim}|{Header}", CheckOut)
            Return New OutputResult(answer.With, Result)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Horizontal moments and shears are combined into resultants, since the support is treated as
    ''' axisymmetric. Mx = 30 and Mz = 40 kip-ft give Mbp = 50 kip-ft; Fx = 3000 and Fz = 4000 lb
    ''' give Sbp = 5000 lb. The vertical reaction is negated into Vbp.
    ''' </summary>
    Private Sub SetLoads(Reactions As ClsReactions)
        Mbp.KipFoot.Value = (Reactions.Mx.KipFoot ^ 2 + Reactions.Mz.KipFoot ^ 2) ^ 0.5
        Vbp.Pounds.Value = -Reactions.Fy.Pounds
        Sbp.Pounds.Value = (Reactions.Fx.Pounds ^ 2 + Reactions.Fz.Pounds ^ 2) ^ 0.5
    End Sub
    ''' <summary>
    ''' True if any of the three resultants is non-zero; Analysis skips load cases where all are
    ''' zero.
    ''' </summary>
    Private Function IsLoads() As Boolean
        Return (Mbp.PoundFoot.IsNotZero()) Or Vbp.Pounds.IsNotZero() Or (Sbp.Pounds.IsNotZero())
    End Function

    ''' <summary>
    ''' The stress factor (rounded to 4 places) and the seismic flag are set before Calculation,
    ''' because derived code reads them from state. A missing combination yields an empty output.
    ''' </summary>
    Private Function PerformCalculations(ComboLoad As ClsLoadCombo, ByRef WorstCases As ClsWorstCase_Collection, ByRef Result As String) As ClsOutput_Collection
        If ComboLoad IsNot Nothing Then
            StressFactor = ComboLoad.SF.Places4
            IsSeismicLoad = ComboLoad.FindLoadType("Seismic")
            Return Calculation(WorstCases, Result)
        End If
        Return New ClsOutput_Collection
    End Function

    ''' <summary>
    ''' Derived supports implement the actual checks: they read the shared load and configuration
    ''' state, update the worst-case collection and result text, and return the output.
    ''' </summary>
    Protected MustOverride Function Calculation(ByRef _WorstCase As ClsWorstCase_Collection, ByRef _Result As String) As ClsOutput_Collection

    Private Sub ClearMaximumLoads()
        Max_Shear = 0
        Max_Tension = 0
        Max_Comp_Stress = 0
    End Sub
    ''' <summary>
    ''' Sets the same state as one load case of Analysis, without an FEA model, and runs Calculation
    ''' once. The moment arrives in pound-inches, the forces in pounds. The Max_ fields are not
    ''' cleared here.
    ''' </summary>
    Public Function Calculation_StandAlone(_RisElem As ClsRisElem, _ASD As Boolean, _OTM As Double, _V As Double, _S As Double, _LoadNum As Integer, _LoadDesc As String, _Config As ClsConfig, ByRef _WorstCases As ClsWorstCase_Collection, ByRef _Result As String, _StressFactor As Double, _IsSeismicLoad As Boolean) As ClsOutput_Collection

        'Variables: FEA
        RisElem = _RisElem
        ASD = _ASD
        Mbp.PoundInch.Value = _OTM
        Vbp.Pounds.Value = _V
        Sbp.Pounds.Value = _S
        LoadNum = _LoadNum
        LoadDesc = _LoadDesc
        Config = _Config

        'Variables: Combo
        StressFactor = _StressFactor
        IsSeismicLoad = _IsSeismicLoad
        Return Calculation(_WorstCases, _Result)
    End Function

#End Region

    ''' <summary>
    ''' Returns early when the viewport is not loaded, and clears all layers when there is nothing
    ''' to draw. Entities are generated on a background task while LocalModel is True; this is Async
    ''' Sub, so callers cannot await it.
    ''' </summary>
    Public Async Sub ModelBuild(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True) Implements IModelBuild.ModelBuild
        'Use This Because ClsSupportBase is where the property LocalModel is located.  This allows changes to properties within the different ClsSupportBase during processing of ModelBuild.  For example changes to the Pressure & temperature through the pressure UI window.  Otherwise would create a model build, then not changes would take affect and instead the model would have to be reloaded.
        If Eyeshot3D.VPDesign.IsLoaded = False Then Return
        If BaseplateType = "None" And SupportChairType = "None" Then Eyeshot3D.VPDesign.Layers.Clear() : Return
        ValretroLogAppend("Start Panels.Model3d Method.")
        LocalModel = True
        Eyeshot3D.BuildLayers({"Stack", "Baseplate", "Dimensions", "Dampers & Strakes"})
        Dim modelEntities As devDept.Eyeshot.EntityList = Await Task.Run(Function() Entities())
        LocalModel = False
        ' Picks the active window, falling back to the main window when no windows exist. Entities
        ' are added and the view updated only when the active window is not the main window.
        Dim wnd As Window = Application.Current.Windows.OfType(Of Window).DefaultIfEmpty(Application.Current.MainWindow).FirstOrDefault(Function(x) x.IsActive)
        If wnd Is Application.Current.MainWindow Then
            'do nothing
        Else
            Try
                ' A failure while adding entities is caught here, so the Update call below still
                ' runs.
                Eyeshot3D.VPDesign.Entities?.AddRange(modelEntities)
            Catch ex As Exception
            End Try
            Eyeshot3D.Update(UpdateTextArrowSliders)
            ValretroLogAppend("End Panels.Model3d Method.")
        End If
    End Sub

    ''' <summary>
    ''' Each value is read or written under Prefix plus a key, with the trailing argument used as
    ''' its default; the same call sequence serves both directions.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)

        ValretroFileIO.LineIO(Prefix & "Gus", NumGusset)
        Dbc.Inches.LineIO(Prefix & "Dbc")
        Dbolt.Inches.LineIO(Prefix & "Dbolt", 1)
        Nbolt.All.LineIO(Prefix & "NBolt", 8)
        Dbh.Inches.LineIO(Prefix & "Dbh", 1.5)
        CAbolt.Inches.LineIO(Prefix & "CA")
        Caplt.Inches.LineIO(Prefix & "CAplt")
        ' A fresh concrete object supplies the default Econc and Fcu for entries missing from the
        ' file.
        Dim DefaultSettings As New ClsConcrete
        ValretroFileIO.LineIO(Prefix & "DEconc", Concrete.Econc, DefaultSettings.Econc)
        ValretroFileIO.LineIO(Prefix & "Fcu", Concrete.Fcu, DefaultSettings.Fcu)
        Wg.Inches.LineIO(Prefix & "Wg", 4)
        TT.Inches.LineIO(Prefix & "Tt", 1)
        Tb.Inches.LineIO(Prefix & "Tb", 1)
        Tg.Inches.LineIO(Prefix & "Tg", 0.5)

        MaterialBP.FileIO(Prefix & "Material_")

        ' On read this local receives the stored override flag. It is applied to the bolt material
        ' only when the stored stresses match the looked-up specification.
        Dim OverrideMatlSpecBolt As Boolean
        If ValretroFileIO.ReadOrWrite = "READ" Then ValretroFileIO.LineIO(Prefix & "MatlBoltOverride", OverrideMatlSpecBolt) : Me.MaterialBoltOverride = True Else ValretroFileIO.LineIO(Prefix & "MatlBoltOverride", Me.MaterialBoltOverride)

        ValretroFileIO.LineIO(Prefix & "BoltMatl", MaterialBolt, "")
        ValretroFileIO.LineIO(Prefix & "Fbolt", Me.BoltMaterial.UltimateStress, 0)
        ' Copies the bolt ultimate stress into the pretension object so it matches the value just
        ' read or written.
        Me.AnchorBoltPretension.FboltUlt = Me.BoltMaterial.UltimateStress
        ValretroFileIO.LineIO(Prefix & "FboltYield", Me.FboltYield, 0)
        ' After reading, the stored bolt yield and ultimate are compared with the catalogue values
        ' at the first temperature row (×1000, within 100 and 1000). A positive stored value that
        ' differs marks the material as overridden, keeping the user's stresses under the stored
        ' name.
        If ValretroFileIO.ReadOrWrite = "READ" Then
            Dim Match As Boolean = True
            ' Quote characters are stripped from the stored name before the catalogue lookup.
            Me.MaterialBolt = Me.MaterialBolt.Replace("""", "")
            Dim MaterialChosen As MaterialPropertiesStruc = MaterialPropertiesMaster.GetMaterial(MaterialBolt)
            Dim MaterialAtTemp As MaterialPropertyRow = MaterialChosen.PropertiesAtTemperature(0)
            If Not IsMatch(Me.FboltYield, MaterialAtTemp.YieldStress * 1000, 100) Then If Me.FboltYield > 0 Then Match = False
            If Not IsMatch(CDbl(Me.FboltUlt), MaterialAtTemp.UltTensileStress * 1000, 1000) Then If Me.FboltUlt > 0 Then Match = False
            If Match Then
                Me.BoltMaterial.LookupMatlSpec = MaterialBolt
                Me.BoltMaterial.Override.Value = OverrideMatlSpecBolt
                Me.BoltMaterial.MatlSpec = MaterialBolt
            Else
                Me.MaterialBoltOverride = True
                Me.BoltMaterial.Override.Value = True
                Me.BoltMaterial.OverrideMatlSpec = MaterialBolt
            End If
        End If

        Fw.Inches.LineIO(Prefix & "Fw", 0.25)
        Fuw.PSI.LineIO(Prefix & "Fuw", 70000)

        ValretroFileIO.LineIO(Prefix & "Spacing", Concrete.Spacing, 8)
        ValretroFileIO.LineIO(Prefix & "BoltDesignBasis", BasisBoltDesign, "AISC 15th edition")
        ValretroFileIO.LineIO(Prefix & "SupportType", SupportType, "Concrete Foundation")

        ' Friction is stored to 2 places with 0.4 as the default when absent.
        Me.Friction.Places2.LineIO(Prefix & "CoefFriction", 0.4)
        ValretroFileIO.LineIO(Prefix & "BoltPretension", Me.AnchorBoltPretension.Percentage, 0)
        ValretroFileIO.LineIO(Prefix & "AnchorType", Concrete.AnchorType, "Cast-in Hooked Anchor")
        Concrete.GroutPad.All.LineIO(Prefix & "GroutPad", True)
        Me.AnchorBoltPretension.BoltSteelSleeves.All.LineIO(Prefix & "SteelSleeve", False)

    End Sub

#Region "Out-put"

#Region "InputEcho"

    ''' <summary>
    ''' Echoes bolt root area, shell yield and bending allowable, and baseplate weld and strong-axis
    ''' allowables, under bold headings, with blank separators between groups.
    ''' </summary>
    Protected Function InputEchoMatlProperties() As ClsOutput_Collection
        Dim answer As New ClsOutput_Collection
        answer.AddLine($"Bolt Properties:", ,, 12, General.HTMLFontStyle.Bold)
        answer.Add({Aroot, PublicConst.Blank})
        answer.AddLine($"Stack Shell Properties: (Uses Stack Hot Properties at the Baseplate Location)", ,, 12, General.HTMLFontStyle.Bold)
        answer.Add({FyShell, FbShell, PublicConst.Blank})
        answer.AddLine($"Baseplate Stress Limits: (Uses Baseplate Material Properties)", ,, 12, General.HTMLFontStyle.Bold) 'the baseplate itself
        answer.Add({Fbw, Fbs, PublicConst.Blank})
        Return answer.With
    End Function

#End Region

    ''' <summary>
    ''' Collects errors from the child objects and checks inputs. Bolt diameter must be positive and
    ''' is warned below 0.75 in. The hole must exceed the bolt. Plate and bolt corrosion allowances
    ''' are flagged above 0.125 in. Friction is compared with 0.4 on concrete or 0.3 on steel.
    ''' </summary>
    Public Overrides Sub Validate()
        GetErrors(BoltMaterial, "ButtonBoltMatlText", Header, True)
        GetErrors(Concrete, "ButtonConcreteText", Header, True)
        Dbolt.Inches.ValueMeets(">", 0, "The bolt diameter must be greater than 0.")
        Dbolt.Inches.ValueMeets(">=", 0.75, $"The bolt diameter ({Dbolt.DisplayUnit}) should typically be >= {Units.Length.From.Inches(0.75).DisplayUnit}.  This is a typical minimal value used in stack design; however, for some special cases it may be warranted to use a smaller value.", False, True)
        Dbh.ValueMeets(">", Dbolt, $"The bolt hole diameter ({Dbh.DisplayUnit}) must be greater than the bolt diameter ({Dbolt.DisplayUnit}) in order for it to fit.", False, False)
        Caplt.Inches.ValueMeets("<=", 0.125, $"The Corrosion of the plate ({Caplt.DisplayUnit}) is typically <= {Units.Length.From.Inches(0.125).DisplayUnit}.  There may be some special cases where a larger value is used.", True, True, 0.001)
        CAbolt.Inches.ValueMeets("<=", 0.125, $"The Corrosion of the bolt ({CAbolt.DisplayUnit}) is typically <= {Units.Length.From.Inches(0.125).DisplayUnit}.  There may be some special cases where a larger value is used.", True, True, 0.001)
        GetErrors(AnchorBoltPretension, "PretensionDesc", Header, True)
        Select Case SupportType
            Case "Concrete Foundation"
                Friction.Places2.ValueMeets("=", 0.4, "A typical value for steel on concrete is 0.4.",, True)
            Case Else
                Friction.Places2.ValueMeets("=", 0.3, "A typical value for steel on steel is 0.3",, True)
        End Select
        ' A zero weld strength is an error. Above 105 ksi or below 35 ksi gives a warning. Within
        ' that range, under the STS21 or STS16 stress codes, it is compared with 70 ksi (482.6 MPa
        ' in metric units).
        If Fuw.PSI.IsZero(0.01) Then
            Fuw.PSI.ValueMeets(">", 0, "The weld ultimate stress must be greater than 0.")
        Else
            If Fuw.PSI > 105000 Then
                Fuw.AddWarning($"The weld ultimate stress seems high, a typical value would be {Units.Stress.From.KSI(70).DisplayUnit}")
            ElseIf Fuw.PSI < 35000 Then
                Fuw.AddWarning($"The weld ultimate stress seems low, a typical value would be {Units.Stress.From.KSI(70).DisplayUnit}")
            Else
                If GlobalValretroStack.StackSys IsNot Nothing Then
                    If GlobalValretroStack.StackSys.Codes.Code_Stress.In({"STS21", "STS16"}) Then
                        Dim RecommendedValue As Units.Stress = If(UnitsGlobal = "ENGLISH", Units.Stress.From.PSI(70000), Units.Stress.From.MPa(482.6))
                        Fuw.ValueMeets("=", RecommendedValue, $"ASME STS-1 references 70 ksi [482.3] weld electrodes.", True, True)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

End Class
