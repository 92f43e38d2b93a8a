' Models a stack support chair made of lugs spaced evenly around the shell, each lug having a
' bottom plate, a share of a top stiffener ring and a pair of gussets, held down by anchor bolts.
' The dimensions are Units entries that show only while the chair type is active.
' StandardDimensions fills them from a bolt diameter, and Validate checks them against fixed
' limits. Calculation derives lug compression P and tension T from the base moment and axial load,
' then runs the bolt, shear, gusset, plate, weld, top ring and shell checks, which record their
' ratios in the shared WorstCases collection. The class also supplies dead weight with its centre
' of gravity, wind attachment area, input echo, help text, file keys and 3D entities built with
' devDept Eyeshot.
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports Utilities
Imports ZalsaDex.Reports.Add

<Serializable()>
Public Class ClsSupportChair
    Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho
    '#####################################################################
#Region "Dimensions"
    ''' <summary>
    ''' Each dimension is a Units entry owned by Me and tagged with a parameter name. SetVisibility
    ''' hides it in the editor unless IsSupportChair() is true, so setting the chair type to None
    ''' hides the whole lug group. Htg becomes the short vertical outer edge at the bottom of each
    ''' gusset profile in EntityGussets (profile points 4 to 5).
    ''' </summary>
    Public Property Htg As New Units.Length(Me, "Htg", "Height of Gusset Flat",
    "On the bottom end of the gusset there is a flat section, this is the height of that flat section.", Sign:=PublicConst.Sign.UnSigned, parameter:="Htg") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Nlugs divides nearly every per-lug quantity (P, T, Sl, Ftop, the weld length and the drawing
    ''' angle 2π/Nlugs). With the zero that Defaults leaves, those divisions become infinite.
    ''' Validate requires at least 4.
    ''' </summary>
    Public Property Nlugs As New Units.Integer(Me, Html.Subscript("N", "lugs"), "Number of Support Lugs", "The number of Support Lugs.  This must be a minimum of 3 lugs to maintain structural stability, but typically is a value of 4.", Sign:=PublicConst.Sign.UnSigned, parameter:="Nlugs") With {.Description = "Number of Support Lugs", .SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    Public Property Wf As New Units.Length(Me, "Wf", "Width of Support Flange", "Width of the flange for the supporting beam.", Sign:=PublicConst.Sign.UnSigned, parameter:="Wf") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Gap plus Wf is the radial reach of the bottom plate beyond the shell before OH is added. The
    ''' same sum widens the chair's wind width and sets Dls.
    ''' </summary>
    Public Property Gap As New Units.Length(Me, "Gap", "Gap between OD of Stack & Edge of Beam", "The gap between the outer diameter of the stack and the inside edge of the support beam.", Sign:=PublicConst.Sign.UnSigned, parameter:="Gap") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Dus also serves as the gusset section depth in Gussets and as the width of the top ring
    ''' rectangle in TopPlate, so changing it affects three checks and the weight.
    ''' </summary>
    Public Property Dus As New Units.Length(Me, "Dus", "Depth of Upper Stiffener",
    "The depth of the stiffening ring at the top of the lug.  The depth is the radial distance that the stiffener projects from the stack shell.", Sign:=PublicConst.Sign.UnSigned, parameter:="Dus") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' The clear height between the plates. The full chair height used in List_Elev, wind and
    ''' drawings is Hs + 2·Ts, because the bottom plate and the top ring both take the thickness Ts.
    ''' </summary>
    Public Property Hs As New Units.Length(Me, "Hs", "Height of Support Lug",
    "The height of the support lug.  This is the distance from the top of the upper stiffener to the bottom of the lower stiffener.", Sign:=PublicConst.Sign.UnSigned, parameter:="Hs") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    Public Property Tw As New Units.Length(Me, Html.Subscript("T", "w"), "Fillet Weld Size", "The size of the fillet welds to be used on the support lug.", Sign:=PublicConst.Sign.UnSigned, parameter:="Tw") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Holes are drawn at ±Wb/2 about each lug's centreline, and BottomPlate uses (Wg − Wb)/2 as
    ''' the lever arm from a bolt to a gusset.
    ''' </summary>
    Public Property Wb As New Units.Length(Me, Html.Subscript("W", "b"), "Bolt Spacing Perpendicular to Gussets", "The center to center spacing of the bolts perpendicular to the gusset direction.", Sign:=PublicConst.Sign.UnSigned, parameter:="Wb") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Ed locates the outer bolt row inward from the bottom plate edge. It feeds Dr, the drawn bolt
    ''' radius and the bolt width dimension.
    ''' </summary>
    Public Property Ed As New Units.Length(Me, "Ed", "Edge Distance", "Distance from the center of the bolt hole to the outer edge of the bottom stiffener plate.", Sign:=PublicConst.Sign.UnSigned, parameter:="Ed") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair()}
    ''' <summary>
    ''' Lb is the second, inner bolt row offset, so it is shown and drawn only when 4 bolts per lug
    ''' are set.
    ''' </summary>
    Public Property Lb As New Units.Length(Me, "Lb", "Bolt Spacing Parallel to Gusset", "The center to center spacing of the bolts parallel with the gussets.", Sign:=PublicConst.Sign.UnSigned, parameter:="Lb") With {.SetVisibility = Function(x As ClsSupportChair) x.IsSupportChair() AndAlso x.Nbolt.All = 4}
    ''' <summary>
    ''' Recomputed on every read as Dstk + 2·(OH + Gap + Wf) in inches. For example, 48 + 2·(0.5 + 1
    ''' + 8) = 67 in. It sizes the wind gate and the plan-view dimension positions.
    ''' </summary>
    Private Property OD As New Units.Length(Me, Html.Subscript("D", "o"), "Outer Diameter", "Outside diameter of bottom plate") With {.BaseOverrideGet = Function(x As ClsSupportChair) Dstk.Inches + 2 * (OH.Inches + Gap.Inches + Wf.Inches), .ValidateParent = False}
    ''' <summary>
    ''' Fills a standard chair from the bolt diameter after the base defaults run. It leaves early
    ''' if the stack diameter is not positive, because the plate thicknesses below are picked from
    ''' that diameter.
    ''' </summary>
    Protected Overrides Sub StandardDimensions()
        MyBase.StandardDimensions()
        If Not Dstk.Feet > 0 Then Exit Sub
        Dim LugStd As ClsSupportLugStandard
        Select Case SupportChairType
            Case "Support Lug Chair"
                ' The shared SupportLugStandard object is seeded with the current bolt size, 4
                ' bolts, and Gap and Wf, using 1 in and 8 in when those are zero. Its values are
                ' copied back only when the editor returns True.
                LugStd = SupportLugStandard
                LugStd.Dbolt = Dbolt.Inches.Value
                LugStd.Nbolt = 4
                LugStd.Gap = If(Gap.Inches.Value.IsZero(0.0001), 1, Gap.Inches.Value)
                LugStd.Wf = If(Wf.Inches.Value.IsZero(0.0001), 8, Wf.Inches.Value)
                LugStd = Nothing
                If WPFUserInput.Edit(SupportLugStandard, "Support Chair Standard Dimensions", "Parameters", "Description", "Value", "Units", True, True, True, True, 10, True, Nothing) = True Then
                    LugStd = SupportLugStandard
                    Dbolt.Inches.Value = LugStd.Dbolt
                    Nbolt.All.Value = LugStd.Nbolt
                    Gap.Inches.Value = LugStd.Gap
                    Wf.Inches.Value = LugStd.Wf
                    LugStd = Nothing
                End If
            Case Else
                ' Other chair types only prompt for a bolt diameter, and cancelling exits before
                ' anything changes. Cancelling the lug-chair editor above still falls through to
                ' the derived values below.
                If EditValues.SingleInput(Dbolt.Inches.Value, PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Db", "Enter the Anchor Bolt Nominal Diameter, and the standard dimensions will be generated based upon this value.", "Nominal Bolt Diameter", "Generate Standard Baseplate Dimensions", True, "Parameters", "Description", "Value", "Units", True, True, True, True, 10) = False Then Exit Sub
        End Select

        ' Traced for Dbolt 1 in, Wf 8 in, Gap 1 in and 4 bolts: Dus = 1 + 2·8/3 = 6.333 in, Ed =
        ' 1.5 in, Lb = 8 − 3 = 5 in, Wb = 2.667 in, and Wg = 3 + 2.667 = 5.667 in. The order
        ' matters because Lb and Wg read the Ed and Wb values set just before them.
        Nlugs.All.Value = 4
        Friction.Places2.Value = 0.3
        Dus.Inches.Value = Gap.Inches.Value + (2 * Wf.Inches.Value / 3)
        Ed.Inches.Value = 1.5 * Dbolt.Inches.Value
        ' With 2 bolts per lug there is no inner row, so Lb is 0. The drawing code reads Lb only
        ' when 4 bolts are set.
        If Nbolt.All = 2 Then
            Lb.Inches.Value = 0
        Else
            Lb.Inches.Value = Wf.Inches.Value - 2 * Ed.Inches.Value 'can always set to 0 manually to display 0
        End If
        ' The factor 2.666667 is the same 8/3 multiple of bolt diameter that Validate uses as the
        ' recommended minimum for Wb and Lb.
        Wb.Inches.Value = 2.666667 * Dbolt.Inches.Value
        Wg.Inches.Value = 2 * Ed.Inches.Value + Wb.Inches.Value
        '------------------------------------------------------
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            If Dstk.Feet <= 5 Then
                Ts.Inches.Value = 0.5
                Tg.Inches.Value = 0.375
            ElseIf Dstk.Feet <= 8 Then
                Ts.Inches.Value = 0.75
                Tg.Inches.Value = 0.5
            Else
                Ts.Inches.Value = 1
                Tg.Inches.Value = 0.5
            End If
            Hs.Inches.Value = 12
            Htg.Inches.Value = 1
            Tw.Inches.Value = 1 / 4
            ' The bolt hole is 1/8 in, or 3 mm, over the bolt. This sits inside the 1/16 to 1/4 in
            ' clearance range that Validate warns about.
            Dbh.Inches.Value = Dbolt.Inches + 0.125
        Else
            If Dstk.Feet <= 5 Then
                Ts.Millimeters.Value = 12
                Tg.Millimeters.Value = 9
            ElseIf Dstk.Feet <= 8 Then
                Ts.Millimeters.Value = 20
                Tg.Millimeters.Value = 12
            Else
                Ts.Millimeters.Value = 25
                Tg.Millimeters.Value = 12
            End If
            Hs.Millimeters.Value = 305
            Htg.Millimeters.Value = 25
            Tw.Millimeters.Value = 6
            Dbh.Millimeters.Value = Dbolt.Millimeters + 3
        End If
    End Sub
    ''' <summary>
    ''' Derived on every read from the top ring diameter Dstk + 2·Dus and half the gusset width,
    ''' through ValretroFunctions.ArcDrop. It enlarges the bottom plate diameter in OD, the weights,
    ''' the bolt radius and the drawings.
    ''' </summary>
    Public ReadOnly Property OH As New Units.Length(Me, "OH", "OH") With {.BaseOverrideGet = Function(x As ClsSupportChair) ValretroFunctions.ArcDrop(x.Dstk.Inches + 2 * x.Dus.Inches, x.Wg.Inches / 2)}
#End Region
    '#####################################################################
#Region "Calculated"
    ''' <summary>
    ''' Rebuilt on each read from the bolt design basis, seismic flag, ASD flag, support type and
    ''' stress factor SF, then re-owned by this object under the parameter "Pallow". When SF carries
    ''' a parameter, its output is prepended so that the report shows how the factor was set.
    ''' </summary>
    Private ReadOnly Property Pallow As Units.Force
        Get
            Dim BoltSF As Entry(Of Double) = Bolt.Tensile_Strength(BasisBoltDesign, IsSeismicLoad, ASD, SupportType, CDbl(SF), Html.Subscript("P", "allow")).MoveTo(Me, "Pallow")
            If Not ValretroFunctions.IsBlank(SF.Parameter) Then
                Call BoltSF.OutputPre.Add(New ClsOutput_Collection From {SF.Output})
            End If
            Return DirectCast(BoltSF, Units.Force)
        End Get
    End Property
#End Region
    '#####################################################################
#Region "New"
    ''' <summary>
    ''' The chair spans from SupportLugElev() up through the bottom plate, the clear height and the
    ''' top ring. For Hs 1 ft and Ts 0.05 ft on a base at 0, it returns {0, 1.1}. A non-chair
    ''' returns an empty list.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        Dim BaseEl = SupportLugElev()
        Dim TopElev = BaseEl + Hs.Feet + Ts.Feet * 2
        If IsSupportChair() Then
            Return {BaseEl, TopElev}
        End If
        Return {}
    End Function

    ''' <summary>
    ''' Base construction runs first so that the inherited entries exist before Defaults writes into
    ''' them.
    ''' </summary>
    Public Sub New()
        Call MyBase.New()
        Call Defaults()
    End Sub
    ''' <summary>
    ''' Puts the object in the inactive None state, with bolt and material defaults and every lug
    ''' dimension zero. A new object therefore draws nothing and weighs nothing until a chair type
    ''' and dimensions are chosen.
    ''' </summary>
    Private Sub Defaults()
        Header = "Support Chair"
        SupportChairType = "None"
        Dbc.Inches.Value = 0
        NumGusset = 2
        Nbolt.All.Value = 12
        Dbolt.Inches.Value = 1
        Dbh.Inches.Value = Dbolt.Inches.Value + 1 / 2
        FboltUlt.PSI.Value = 58 * 1000
        BasisBoltDesign = "Brownell & Young"
        Fyh.PSI.Value = 36 * 1000
        Tb.Inches.Value = 1
        TT.Inches.Value = 1
        U.Places1.Value = 0.3
        Tg.Inches.Value = 0.5
        Wg.Inches.Value = 4 'Set to Default Value but this will actually get set to calculated value 
        TempH = 70
        Eh.PSI.Value = 29300000
        Density = 490
        CAbolt.Inches.Value = 0 'This is to assure that old models will open up. Not persistent, so it gets reset when the model is re-saved
        Caplt.Inches.Value = 0
        MaterialBPSpec = "SA-36"        'This is simply the default material to use
        Fw.Inches.Value = 1 / 4
        Fuw.PSI.Value = 70 * 1000
        MaterialBolt = "F1554 Gr. 36"
        'Support Chair
        Nlugs.All.Value = 0
        Wf.Inches.Value = 0
        Gap.Inches.Value = 0
        Dus.Inches.Value = 0
        Ts.SetDefaultValue = Units.Length.From.Inches(0)
        Hs.Inches.Value = 0
        Tw.Inches.Value = 0
        Lb.Inches.Value = 0
        Wb.Inches.Value = 0
        Ed.Inches.Value = 0
        Htg.Inches.Value = 0
        SupportType = "Concrete Foundation"
        Friction.Places2.Value = 0.4
        AnchorBoltPretension.Percentage = 0
        AnchorBoltPretension.BoltSteelSleeves.Value = False
        Layer = "Baseplate"
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Builds a ready lug chair from inch and psi arguments. It does not call Defaults, so members
    ''' not assigned here keep what the base constructor and the property initializers give them.
    ''' </summary>
    Public Sub New(_NumLugs As Integer, _Nbolt As Integer, _Dbolt As Double, _Wf As Double, _Gap As Double, _Dus As Double, _Tstiff As Double, _Hs As Double, _Htg As Double, _Tw As Double, _Lb As Double, _Wb As Double, _Ed As Double, _Hg As Double, _Wg As Double, _Tg As Double, _BasisBoltDesign As String, _friction As Double, StackOD_in As Double, StackThk_in As Double, _AnchorBoltPretension As ClsAnchorBoltPretension, _BoltMaterial As ClsBoltMatl, _Material As ClsMaterial, WeldUltStress As Double)
        Call MyBase.New()
        SupportChairType = "Support Lug Chair"
        Nlugs.All.Value = _NumLugs
        Nbolt.All.Value = _Nbolt
        Dbolt.Inches.Value = _Dbolt
        Wf.Inches.Value = _Wf
        Gap.Inches.Value = _Gap
        Dus.Inches.Value = _Dus
        Ts.SetDefaultValue = Units.Length.From.Inches(_Tstiff)
        Hs.Inches.Value = _Hs
        Htg.Inches.Value = _Htg
        Tw.Inches.Value = _Tw
        Lb.Inches.Value = _Lb
        Wb.Inches.Value = _Wb
        Ed.Inches.Value = _Ed
        Wg.Inches.Value = _Wg
        Tg.Inches.Value = _Tg
        Dstk = Units.Length.From.Inches(StackOD_in)
        Tstk = Units.Length.From.Inches(StackThk_in)
        Fw.Inches.Value = CDbl(Fw)
        SupportType = SupportType 'Ensures that weld properties get set
        Friction.Places2.Value = _friction
        BasisBoltDesign = _BasisBoltDesign
        AnchorBoltPretension = _AnchorBoltPretension
        BoltMaterial = _BoltMaterial
        MaterialBP = _Material
        Fuw.PSI.Value = WeldUltStress
        DisableValidation = False
    End Sub
#End Region
#Region "Editing"
    ''' <summary>
    ''' Opens the shared editor on this object's UserInput list. The numeric arguments are passed
    ''' straight to WPFUserInputEyeshot.Edit, and its result is returned unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim U As IUserInput = Me
        Dim Result = WPFUserInputEyeshot.Edit(U, "Support Chair", 0.35, 1500, 950, "Parameters", "Description", "Value", "Units", True, True, True, True, True)
        Return Result
    End Function
    ''' <summary>
    ''' The order of this array is the order in which entries appear in the editor and in the help
    ''' built from it. Type, standard and bolt selectors come first, then bolt, material and lug
    ''' dimensions.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {SupportChairTypeUI, StandardlUI, Friction, BoltMatlUI, BasisBoltDesignUI, PretensionUI, Nbolt, Dbolt, Dbh, CAbolt, MaterialUI, Caplt, Fuw, Tg, Wg, Htg, Nlugs, Wf, Gap, Dus, Ts, Hs, Tw, Wb, Ed, Lb}
        End Get
    End Property
#End Region
#Region "Help"
    ''' <summary>
    ''' Assembles the help page: an intro and reference links, the lug image, the standard entry
    ''' help generated from UserInput, then the bolt material, pretension and 3D graphics help, and
    ''' finally a header of related articles.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim HelpOut As New ClsOutput_Collection
            Dim Mid As New ClsOutput_Collection
            Call Mid.AddBlank()
            Call Mid.AddLineMulti("These resources were used to derive the Support Chair calculation which is performed: ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            Call Mid.AddBlank()
            Call Mid.AddURL("", "http://www.vendor.example/downloads/software/Brownell_and_Youg_Baseplate_Design.pdf", "Brownell & Young 'Process Equipment Design' (Out of Publication)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call Mid.AddURL("", "http://www.supercivilcd.com/FRICTION.htm", "Typical Friction Values", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call Mid.AddBlank()
            Call Mid.AddLine("Support Lug Chair:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            Call Mid.AddImage("SupportLug", 350, HorizontalAlignment.Center)
            Call HelpOut.Add(HelpBuilders.HelpBuilder.Standard(Me.UserInput, "Support Chair", "Support Chair", "", "", Mid.[With], TOCLevel, HeaderTextHorizontalAlignment))
            Mid = Nothing

            With HelpOut
                Call .AddBlank()
                Call .Add(BoltMaterial.Help(TOCLevel, HeaderTextHorizontalAlignment))
                Call .AddBlank()
                Call .Add(AnchorBoltPretension.Help(TOCLevel, HeaderTextHorizontalAlignment))
                Call .AddBlank()
                Call .Add(Eyeshot3D.HelpEyeshot("Support Chair 3D Graphics", TOCLevel, HeaderTextHorizontalAlignment))
                Call .AddBlank()
                Call .AddHdr(TOCLevel + 1, "Support Chair Articles", "Support Chair Articles", "", "NEUTRAL", HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
                Call .AddBlank()
                Call .AddLineMulti("Here are some related articles which could be helpful:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                Call .AddBlank()
                Call .AddURL("", "https://www.vendor.example/anchor-bolt-design/", "Anchor Bolt Design", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Call .AddURL("", "https://www.vendor.example/anchor-bolt-pretension/", "Anchor Bolt Pretension", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                Return .[With]
            End With
        End Get
    End Property
#End Region
#Region "Weight"
    ''' <summary>
    ''' Chair self-weight is reported only as the "Dead" case.
    ''' </summary>
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        Return New Dictionary(Of String, WeightDetails) From {{"Dead", WeightDetails(TOCLevel)}}
    End Function
    ''' <summary>
    ''' Computes bottom plate, top ring and gusset weights with their centroid elevations. It
    ''' returns them as a table plus a joint load for the stack model. Any type other than the lug
    ''' chair returns zero weight.
    ''' </summary>
    Private Function WeightDetails(TOCLevel As Integer) As WeightDetails
        Try
            Dim WDetail = New WeightDetails("Dead", Header, 0, 0, New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)
            Dim Watt As New List(Of Object), Wval As New List(Of Object), Welev As New List(Of Object)
            Dim Pg, Pl, Vg, Elev As Double
            Dim Res As String
            Select Case SupportChairType
                Case "Support Lug Chair"
                    Dim ODBaseplate = Dstk.Inches + 2 * (Wf.Inches.Value + Gap.Inches.Value + OH.Inches) 'This is the last possible elevation of the baseplate, which is the outer diameter
                    Dim ODStiffTop = Dstk.Inches + 2 * (Dus.Inches.Value) 'This is the last possible elevation of the top stiffener, which is the OD of the top stiffener
                    ' Volumes are in cubic inches, and dividing by 1728 turns them into cubic feet
                    ' before multiplying by Density. For ODBaseplate 66 in, Dstk 48 in and Ts 0.5
                    ' in: π/4·(4356 − 2304)·0.5/1728·490 ≈ 228.
                    Pl = Math.PI / 4 * (ODBaseplate ^ 2 - Dstk.Inches ^ 2) * Ts.Inches.Value * (1 / 1728) * Density 'Lugs placed on baseplate
                    ' The top ring is a full annulus of outer diameter Dstk + 2·Dus with the same
                    ' thickness Ts as the bottom plate.
                    Pg = Math.PI / 4 * (ODStiffTop ^ 2 - Dstk.Inches ^ 2) * Ts.Inches.Value * (1 / 1728) * Density 'Instead of a top plate, each gusset gets a circle section
                    ' Each gusset is treated as a trapezoid whose parallel sides are the bottom
                    ' plate and top ring projections. For projections of 9 in and 6.333 in, Hs 12
                    ' in and Tg 0.5 in, the average of 7.667 × 12 × 0.5 gives 46 in³ per gusset.
                    Vg = ((ODBaseplate - Dstk.Inches) / 2 + (ODStiffTop - Dstk.Inches) / 2) * 0.5 * Hs.Inches.Value * Tg.Inches.Value * (1 / 1728) * Density
                    Vg = Vg * Nlugs.All * 2 'Now there are two gussets on each lug
                    ' Centroid elevations are in feet above SupportLugElev(): the bottom plate at
                    ' Ts/2, the top ring at Hs + 1.5·Ts, and the gussets at Ts + Hs/2. COG
                    ' accumulates weight × elevation and is divided by the total below, so three
                    ' zero weights give NaN.
                    Watt.Add("Bottom Plate") : Elev = Ts.Feet / 2 + SupportLugElev() : Welev.Add(Elev) : Wval.Add(Pl) : WDetail.COG += Pl * Elev
                    Watt.Add("Top Plate") : Elev = Hs.Feet + 1.5 * Ts.Feet + SupportLugElev() : Welev.Add(Elev) : Wval.Add(Pg) : WDetail.COG += Elev * Pg
                    Watt.Add("Gussets") : Elev = Hs.Feet / 2 + Ts.Feet + SupportLugElev() : Wval.Add(Vg) : Welev.Add(Elev) : WDetail.COG += Elev * Vg
                    WDetail.Weight = Pl + Pg + Vg
                    WDetail.COG /= WDetail.Weight
                ' Non-chair types leave before the total row and the joint load, with WeightTable
                ' cleared to Nothing.
                Case Else
                    WDetail.Weight = 0 : WDetail.COG = 0 : WDetail.WeightTable = Nothing
                    Return WDetail
            End Select
            ' The total row reports the overall weight at the combined COG, after the three part
            ' rows.
            Watt.Add("Total") : Wval.Add(WDetail.Weight) : Welev.Add(WDetail.COG)
            ' Both branches apply the whole chair weight as one dead joint load at the Baseplate
            ' node.
            If Htg.Inches > 0 Then
                WDetail.MemberJointLoads.AddJointLd("Baseplate", 0, WDetail.Weight, "Dead", WDetail.Weight, "Baseplate", True)
            Else
                WDetail.MemberJointLoads.AddJointLd("Baseplate", 0, WDetail.Weight, "Dead", WDetail.Weight, "Baseplate", True)
            End If
            ' Prefixed with the riser type so that tables from different risers stay
            ' distinguishable in the report.
            Res = $"{Riser.RiserType}Support Chair [Dead]"
            Dim Table As New ClsTableData(Me, TOCLevel, Res, Nothing, "", True, True, True)
            Call Table.Cols.AddCol("Description", "", PublicUnits.Unit.String, 0, 1, Watt)
            Call Table.Cols.AddCol("Elevation", "COG", PublicUnits.Unit.Elevation.Places3, 2, 1, Welev)
            Call Table.Cols.AddCol("Weight", "", PublicUnits.Unit.Weight.Lb_Kg.Places0, 2, 1, Wval)
            Call WDetail.WeightTable.Add(Table.Output)
            Table = Nothing
            Return WDetail
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
#Region "Input Echo"
    ''' <summary>
    ''' Non-chair objects echo nothing. Otherwise the full echo is titled with the riser type
    ''' prefix.
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        If Not IsSupportChair() Then Return New ClsOutput_Collection
        Return InputEchoFull(TOCLevel, $"{Riser.RiserType}Support Chair", $"{Riser.RiserType}Support Chair")
    End Function
    ''' <summary>
    ''' Echoes the base reactions (Mbp, Vbp, Sbp) and the stack size first, then the standard input
    ''' list, the stress factor, the bolt material, the pretension and the plate material.
    ''' </summary>
    Public Function InputEchoFull(Optional TOCLevel As Integer = 1, Optional TOCEntry As String = "", Optional Title As String = "") As ClsOutput_Collection
        Dim Temp As New ClsOutput_Collection
        If Not IsSupportChair() Then Return Temp.[With]
        Call Temp.AddHdr(TOCLevel, TOCEntry, Title, "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
        Call Temp.AddBlank()
        Call Temp.AddEntries2Col({Mbp, Vbp, Sbp, Dstk, Tstk})
        Call Temp.AddBlank()
        Call Temp.Add(InputEchoBuilder.Standard(Me, TOCLevel + 1, "", "", "", "", True, Nothing, 12.0F, General.HTMLFontStyle.Bold, True))
        Call Temp.Add(SF.Output)
        Call Temp.AddBlank()
        Call Temp.Add(BoltMaterial.InputEcho)
        Call Temp.AddBlank()
        ' The pretension object's Parent is pointed at this chair just before its echo is built
        ' from it.
        AnchorBoltPretension.Parent = Me
        Call Temp.Add(AnchorBoltPretension.InputEcho)
        Call Temp.AddBlank()
        Call Temp.Add(MaterialBP.InputEcho)
        Return Temp.[With]
    End Function
#End Region
#Region "Calculations"
    ''' <summary>
    ''' Checks whether the bolts left after friction can carry the base shear, using at most half of
    ''' all anchor bolts. For the "Brownell &amp; Young" basis it returns Nothing and records no
    ''' ratio.
    ''' </summary>
    Public Function ShearResistance() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection, OutputChange As New ClsOutput_Collection
        If BasisBoltDesign = "Brownell & Young" Then Return Nothing
        ' Every intermediate entry below shares this parameter name, which groups them under the
        ' shear check.
        Const Vb As String = "ShearResistance"
        Dim STEel_SHEAR As Units.Force = Bolt.Shear_Strength(BasisBoltDesign, IsSeismicLoad, ASD, SupportType, Pbolt.Pounds, Tb.Inches, Html.Subscript("V", "b"))
        Dim Vb1 As New Units.Force(Me, Html.Subscript("V", "b1"), $"Bolt Shear Strength Including Stress Factor: {STEel_SHEAR}•{StressFactor}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Force.From.Pounds(STEel_SHEAR.Pounds * StressFactor), .SetDefaultKipKN = True}
        ' Pretension counts toward clamping only with steel sleeves or on a support other than a
        ' concrete foundation, and then it covers every bolt on every lug (Nbolt × Nlugs).
        ' Otherwise Vpt is 0.
        Dim Vpt As New Units.Force(Me, Html.Subscript("V", "pt"), $"Total Pretension acting on Baseplate: ({AnchorBoltPretension.Percentage}/100)•{Aroot}•{FboltUlt}•{Nbolt}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Force.From.Pounds(If(AnchorBoltPretension.BoltSteelSleeves Or SupportType <> "Concrete Foundation",
            AnchorBoltPretension.Percentage / 100 * Aroot.SquareInches * FboltUlt.PSI * Nbolt.All * Nlugs.All, 0)), .SetDefaultMetric = "Kilonewtons"}
        ' Friction acts on the axial reaction plus the pretension. For Vbp 20 kips, Vpt 0 and
        ' friction 0.3, Vf = 6 kips.
        Dim Vf As New Units.Force(Me, Html.Subscript("V", "f"), $"Shear Resistance Offered by Friction: ({Vbp}+{Vpt})•{Friction}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Force.From.Pounds((Vbp.Pounds + Vpt.Pounds) * Friction.Places2), .SetDefaultKipKN = True}
        ' This is the number of bolts needed for the shear that friction leaves. With Sbp 10 kips,
        ' Vf 6 kips and Vb1 5 kips, Nbs1 = 0.8.
        Dim Nbs1 As New Units.Dimensionless(Me, Html.Subscript("N", "bs"), $"Number of Bolts needed to Resist Shear: ({Sbp}-{Vf})/{STEel_SHEAR}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Dimensionless.From.Places2((Sbp.Pounds - Vf.Pounds) / Vb1.Pounds)}
        ' When friction alone resists the shear, the count is forced to 0 and the steel shear line
        ' is not echoed.
        If Vf >= Sbp.Pounds Then
            Nbs1.Description = $"Since {Vf}≥{Sbp} -> Friction entirely resists shear"
            Nbs1.Places2.Value = 0
        Else
            Call Outputrep.Add({STEel_SHEAR, PublicConst.Blank})
        End If
        ' The allowable count is half of all bolts, Nlugs × Nbolt / 2. For 4 lugs of 2 bolts that
        ' is 4, giving UR = 0.8/4 = 0.2 in the example above.
        Dim Nbs2 As New Units.Dimensionless(Me, Html.SubscriptDouble("N", "b", "max"), $"Max Num of Bolts Desired to Resist Shear: 0.5•{Nbs1}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Dimensionless.From.Places2(Nlugs.All * Nbolt.All / 2)}
        Dim PT As New Units.Dimensionless(Me, "PT", "Pretension of Bolt as % of Ultimate Tensile", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Dimensionless.From.Places3(AnchorBoltPretension.Percentage)}
        Dim pt2 As New Units.Force(Me, Html.Subscript("PT", "bolt"), $"Pretension Load in Each Bolt: {Aroot}•{FboltUlt}•PT", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Force.From.Kips(Aroot.SquareInches * FboltUlt.PSI * PT.Places3 / 100 * 0.001), .SetDefaultKipKN = True}

        Outputrep.AddLine("Shear Resistance:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Outputrep.Add({Sbp, Vf, Friction})
        ' The pretension working lines are echoed for a concrete foundation only with sleeves and
        ' a non-zero percentage. They are always echoed for either steel support type.
        If SupportType = "Concrete Foundation" And AnchorBoltPretension.BoltSteelSleeves AndAlso AnchorBoltPretension.Percentage > 0 Then
            Outputrep.Add(Aroot)
            Call Outputrep.Add("Sleeve", "Are Steel Sleeves being Embedded in Concrete", ValretroFunctions.Boolean_To_YesNo(CBool(AnchorBoltPretension.BoltSteelSleeves)), "ENGLISH", PublicUnits.Unit.String)
            Outputrep.Add({PT, pt2, Vpt})
        Else
            If SupportType = "Steel Beams" Or SupportType = "Rigid Steel Base" Then
                Call Outputrep.Add({Aroot, PT, pt2, Vpt})
            End If
        End If

        Outputrep.Add(Vb1)

        ' Nbs1 divides by Vb1, so a zero Vb1 with unresisted shear gives an infinite count. The
        ' note explains why the capacity is zero.
        If Vb1.Pounds.IsZero(0.01) Then
            Outputrep.AddLine($"{Vb1} is 0 because tension is high and there is no excess bolt capacity to resist the shear", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If
        Outputrep.Add({Nbs1, Nbs2})
        ' The ratio is recorded as "Shear" against a limit of 1 for the current load case and
        ' configuration.
        Dim UR As New Units.Unity(Me, Html.Subscript("UR", "shear"), $"Unity Ratio:  {Nbs1}/{Nbs2}", Sign:=PublicConst.Sign.Signed, parameter:=Vb) With {.SetDefaultValue = Units.Unity.From.Places3(Nbs1.Places3 / Nbs2.Places3), .OutputPre = Outputrep, .OutputPost = OutputChange}
        Call WorstCases.AddRatio("Shear", UR.Value, 1, LoadNum, Config.IsHot, Config.Corroded, Config.Direction, 0, False, LoadDesc, Nothing, Nothing)
        ' The explanatory note is added only when some bolts are actually needed for shear.
        If Nbs1 > 0 Then
            OutputChange.AddBlank()
            OutputChange.AddLine("The friction does not resist 100% of the shear load.  Since the baseplate bolt holes are over-sized this means that the stack could slide before bolts are engaged, and all bolts may not engage simultaneously.  In order to be conservative the bolts have been checked to determine if more than 1/2 of the anchor bolts are needed in order to resist the shear.  If above Ratio is ≤ 1 then the bolt shear capacity is adequate.", Colors.Goldenrod, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
        End If
        Return UR
    End Function
    ''' <summary>
    ''' Checks each gusset as a column. A stiffener section of depth Dus and height Hs carries half
    ''' of the lug compression P.
    ''' </summary>
    Public Function Gussets() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection

        ' The gusset thickness is reduced by Caplt before the section is built, and the member is
        ' formed from Fyh, Eh, the factor 1 and Hs.
        Dim Stif As New Stiffener(Dus.Inches, Tg.Inches - Caplt.Inches, MaterialBPSpec, TempH, "Gusset"), MGLS1 As New ClsMembAISC(Stif, Fyh.PSI, Eh.PSI, 1, Hs.Inches)
        Dim Pc1 As Units.Force = MGLS1.CompressiveStrength(ASD)

        ' Each lug has two gussets, so each one takes P/2.
        Dim Pg As New Units.Force(Me, Html.Subscript("P", "g"), $"Load per gusset: {P}/2") With {.SetDefaultValue = Units.Force.From.Pounds(P.Pounds / 2), .SetDefaultMetric = "Kilonewtons"}
        Dim GussetRatio As Double = Pg.Pounds / Pc1.Pounds
        Dim URG As New Units.Unity(Me, Html.Subscript("UR", "gusset"), Html.Subscript("Unity Ratio: P", "g") & Html.Subscript("/P", "c")) With {.SetDefaultValue = Units.Unity.From.Places3(GussetRatio)}
        With Outputrep
            Call .AddBlank()
            Call .AddLine("GUSSET: (AISC 15th Edition for Column Buckling)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            Call .Add(Pc1.Output)
            Call .Add(Pg)
        End With

        URG.OutputPre = Outputrep
        Call WorstCases.AddRatio("Gussets", GussetRatio, 1, LoadNum, Config.IsHot, Config.Corroded, Config.Direction, 0, False, LoadDesc, Nothing, Nothing)
        Return URG

    End Function
    ''' <summary>
    ''' Estimates the shell thickness needed to resist the local load from one lug's bolts and
    ''' compares it with Tstk. Unlike the other checks it records no ratio itself; Calculation
    ''' records it.
    ''' </summary>
    Public Function [Local]() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection, OutputChange As New ClsOutput_Collection

        Dim RadDist As New Units.Length, Theta As New Units.Length, Dstk_t As New Units.Length, Smax As New Units.Length
        RadDist = New Units.Length(Me, "a", $"Radial Dist to Bolts:  {Gap}+{Wf}/2") With {.SetDefaultValue = Units.Length.From.Inches(Gap.Inches + Wf.Inches / 2)}
        Theta = New Units.Length(Me, "m", $"π•{Dstk}/N") With {.SetDefaultValue = Units.Length.From.Inches(Math.PI * Dstk.Inches / Nlugs.All)}
        Dstk_t = New Units.Length(Me, "h", $"Height of Chair: {Hs}+2•{Ts}") With {.SetDefaultValue = Units.Length.From.Inches(Hs.Inches + 2 * Ts.Inches)}
        ' For Pbolt 5000 lb, a 5 in, m 37.7 in (π·48/4), h 13 in and FbShell 20000 psi, the base
        ' is 0.00255, whose 2/3 power is 0.0187. Times 24^(1/3) = 2.884 and 1.76, that gives ts ≈
        ' 0.095 in.
        Smax = New Units.Length(Me, Html.Subscript("t", "s"), Html.Superscript($"1.76•(({Pbolt}•{RadDist})/({Theta}•{Dstk_t}•{FbShell}))", "2/3") & Html.Superscript($"•[{Dstk}/2]", "1/3") & "[Eqn 10.59]") With {.SetDefaultValue = Units.Length.From.Inches(1.76 * ((Pbolt.Pounds * RadDist.Inches / (Theta.Inches * Dstk_t.Inches * FbShell.PSI)) ^ (2 / 3)) * ((Dstk.Inches / 2) ^ (1 / 3)))}

        ' A ratio above 1 means the required thickness exceeds the stack thickness, for example
        ' 0.095/0.25 = 0.38.
        Dim ur As New Units.Unity(Me, Html.Subscript("UR", "local"), $"Unity Ratio {Smax}/{Tstk}") With {.SetDefaultValue = Units.Unity.From.Places3(Smax.Inches / Tstk.Inches), .OutputPre = Outputrep, .OutputPost = OutputChange}
        With Outputrep
            Call .AddBlank()
            Call .AddLine("SHELL LOCAL STRESS: ('Process Equipment Design' by Brownell & Young)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            Call .Add({RadDist, Theta, FbShell, Dstk_t, Smax})
        End With
        With OutputChange
            Call .AddBlank()
        End With
        Return ur
    End Function
    ''' <summary>
    ''' This is the arc length of shell per lug, πD/Nlugs, for example π·48/4 = 37.7 in.
    ''' </summary>
    Private Function WeldLength() As Units.Length
        Return New Units.Length(Me, "m", $"π•{Dstk}/NumLugs") With {.SetDefaultValue = Units.Length.From.Inches(Math.PI * Dstk.Inches / Nlugs.All)}
    End Function
    ''' <summary>
    ''' Takes the smallest of the weld, base metal yield and base metal rupture strengths over twice
    ''' the per-lug arc, then compares the bolt load with it. It returns the strength, and the ratio
    ''' rides in that entry's OutputPost.
    ''' </summary>
    Public Function WeldStrength() As Units.Force
        Dim Outputrep As New ClsOutput_Collection, Outputchange As New ClsOutput_Collection
        Dim m As Units.Length = WeldLength()
        ' For D 48 in and 4 lugs: Lw = 75.4 in, and with Tw 0.25 in the throat area Aw =
        ' 75.4·0.25/1.414 = 13.33 in².
        Dim Lw As New Units.Length(Me, Html.Subscript("L", "w"), $"Weld Length per Bolt: 2•{m.Parameter}") With {.SetDefaultValue = Units.Length.From.Inches(2 * m.Inches)}
        Dim Aw As New Units.Area(Me, Html.Subscript("A", "w"), $"Weld Area per Bolt: {Lw}•{Tw}/1.414") With {.SetDefaultValue = Units.Area.From.SquareInches(Lw.Inches * Tw.Inches / 1.414)}
        Dim Ab As New Units.Area(Me, Html.Subscript("A", "bm"), $"Area of Base Metal (Assumes {Tstk} is thinnest): {Tstk}•{Lw}") With {.SetDefaultValue = Units.Area.From.SquareInches(Tstk.Inches * Lw.Inches)}
        Dim Fnw As New Units.Stress(Me, Html.Subscript("F", "nw"), $"Nominal Stress of Weld Material: 0.6•{Fuw}") With {.SetDefaultValue = Units.Stress.From.PSI(0.6 * Fuw.PSI), .SetDefaultMetric = "KPa"}
        Dim Rnw As New Units.Force, Rnpy As New Units.Force, Rnpr As New Units.Force
        ' ASD divides by 2, 1.5 and 2, while LRFD multiplies by 0.75, 1 and 0.75. For Fuw 70 ksi
        ' the ASD weld value is 0.6·70000·13.33/2 ≈ 279,900 lb.
        If ASD Then
            Rnw = New Units.Force(Me, Html.Subscript("R", "nw"), $"Allowable Weld Strength (ASD):  {Fnw}•{Aw}/2 [Eqn J2-2]") With {.SetDefaultValue = Units.Force.From.Pounds(Fnw.PSI * Aw.SquareInches / 2)}
            Rnpy = New Units.Force(Me, Html.Subscript("R", "npy"), $"Allowable Base Metal Strength (ASD): 0.6•{FyShell}•{Ab}/1.5 [Eqn J4-3]") With {.SetDefaultValue = Units.Force.From.Pounds(0.6 * FyShell.PSI * Ab.SquareInches / 1.5)}
            Rnpr = New Units.Force(Me, Html.Subscript("R", "npr"), $"Allowable Base Rupture (ASD):  0.6•{FuShell}•{Ab}/2 [Eqn J4-5]") With {.SetDefaultValue = Units.Force.From.Pounds(0.6 * FuShell.PSI * Ab.SquareInches / 2)}
        Else
            Rnw = New Units.Force(Me, Html.Subscript("R", "nw"), $"Design Weld Strength (LRFD): {Fnw}•{Aw}•0.75 [Eqn J2-2]") With {.SetDefaultValue = Units.Force.From.Pounds(Fnw * Aw.SquareInches * 0.75)}
            Rnpy = New Units.Force(Me, Html.Subscript("R", "npy"), $"Design Base Metal Strength (LRFD): 0.6•{FyShell}•{Ab} [Eqn J4-3]") With {.SetDefaultValue = Units.Force.From.Pounds(0.6 * FyShell.PSI * Ab.SquareInches * 1)}
            Rnpr = New Units.Force(Me, Html.Subscript("R", "npr"), $"Allowable Base Rupture (ASD):  0.6•{FuShell}•{Ab}•0.75 [Eqn J4-5]") With {.SetDefaultValue = Units.Force.From.Pounds(0.6 * FuShell.PSI * Ab.SquareInches * 0.75)}
        End If
        ' The minimum is taken on the raw Value of each force, so all three must be held in the
        ' same base unit.
        Dim Pnw1 As New Units.Force(Me, Html.Subscript("P", "nw"), $"Minimum of {Rnw}, {Rnpy}, and {Rnpr}") With {.SetDefaultValue = Units.Force.From.Pounds({Rnw.Value, Rnpy.Value, Rnpr.Value}.Min()), .OutputPre = Outputrep, .OutputPost = Outputchange}
        ' The bolt load is compared in kips against the governing strength, using the Pbolt that
        ' BoltTension last set.
        Dim UR As New Units.Unity(Me, Html.Subscript("UR", "weld"), Html.Subscript("Unity Ratio:  P", "bolt") & $"/{Pnw1}") With {.SetDefaultValue = Units.Unity.From.Places3(Pbolt.Kips / Pnw1.Kips)}
        With Outputrep
            Call .AddLine("WELD STRESS: (Per AISC 15th ed)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            Call .Add({m, Aw, Lw, Ab, Fnw, Rnw, Rnpy, Rnpr})
        End With
        With Outputchange
            Call .Add(UR)
            Call .AddBlank()
            ' The weld ratio is recorded twice: as a maximum stress entry and as a unity ratio.
            Call WorstCases.AddMaxStress("Weld", UR.Places3, 1, PublicUnits.Unit.None.Places2, LoadNum, IsHot, IsCorroded, Dir, True, LoadDesc, Nothing, Nothing)
            Call WorstCases.AddRatio("Weld", UR.Places3, 1, LoadNum, IsHot, IsCorroded, Dir, 0, False, LoadDesc, Nothing, Nothing)
        End With
        Return Pnw1
    End Function
    ''' <summary>
    ''' Sets the shared Pbolt to the tension per bolt and checks it against Pallow. It must run
    ''' before ShearResistance, WeldStrength, BottomPlate and Local, because they all read Pbolt.
    ''' </summary>
    Public Function BoltTension() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection, OutputChange As New ClsOutput_Collection
        Outputrep.AddLine("Bolt Tension:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Pbolt.Description = $"Tensile Load on each Bolt: {T}/{Nbolt}"
        ' T is per lug, so it is split over the bolts of one lug. A net compressive T is clamped
        ' to 0. For T 15.69 kips and 2 bolts, Pbolt = 7.84 kips.
        Pbolt.Kips.Value = Math.Max(0, T.Kips / Nbolt.All)  'tension is treated as a negative but it here it is always positive
        Outputrep.Add(Pbolt)
        Dim UR As New Units.Unity(Me, Html.Subscript("SR", "tens"), $"Unity Ratio: {Pbolt}/{Pallow}") With {.SetDefaultValue = Units.Unity.From.Places3(Pbolt.Kips / Pallow.Kips), .OutputPre = Outputrep, .OutputPost = OutputChange}
        OutputChange.AddBlank()
        Call WorstCases.AddRatio("Bolt Tension", UR.Places3, 1, LoadNum, Config.IsHot, Config.Corroded, Dir, 0, False, LoadDesc, Nothing, Nothing)

        Return UR
    End Function
    ''' <summary>
    ''' Treats the bottom plate between the gussets as a strip of width Wf bent by one bolt load
    ''' acting over half the difference between the gusset spacing and the bolt spacing.
    ''' </summary>
    Public Function BottomPlate() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection, OutputChange As New ClsOutput_Collection

        ' For Pbolt 5 kips, Wg 5.667 in and Wb 2.667 in, M = 5·3/2 = 7.5 kip-in. With Wf 8 in and
        ' Ts 0.75 in, S = 0.75 in³ and fb = 10,000 psi.
        Dim Mbp1 As New Units.Moment(Me, Html.Subscript("M", "bot"), $"Moment on Bottom Plate: {Pbolt}•({Wg}-{Wb})/2") With {.SetDefaultValue = Units.Moment.From.KipInch(Pbolt.Kips * (Wg.Inches - Wb.Inches) / 2), .SetDefaultMetric = "KiloNewtonMeter"}
        Dim Weff1 As New Units.Length(Me, Html.Subscript("W", "eff"), $"Effective Width of Plate: {Wf}") With {.SetDefaultValue = Units.Length.From.Inches(CDbl(Wf.Inches))}
        Dim Sbp1 As New Units.Volume(Me, Html.Subscript("S", "bot"), Html.Superscript($"Section Modulus: {Weff1}•({Ts}", "2") & ")/6") With {.SetDefaultValue = Units.Volume.From.CubicInches(Weff1.Inches * Ts.Inches ^ 2 / 6)}
        Dim Fbp1 As New Units.Stress(Me, Html.Subscript("f", "bend"), $"Bending Stress of Bottom Plate: {Mbp1}/{Sbp1}") With {.SetDefaultValue = Units.Stress.From.PSI(Mbp1.PoundInch / Sbp1.CubicInches)}
        ' The allowable comes from the active stress standard through its weak-axis plate bending
        ' rule, with the stress factor applied.
        Dim FBperm1 As Units.Stress = CType(CurrentStress(), IStressStandardBase).PlateWeakBendingAllow(Fyh.PSI, ASD, StressFactor, Html.Subscript("F", "bw"))
        Dim UR As New Units.Unity(Me, Html.Subscript("SR", "Bend"), $"Stress Ratio on Bottom Plate:  {Fbp1} / {FBperm1}") With {.SetDefaultValue = Units.Unity.From.Places3(Fbp1.PSI / FBperm1.PSI), .OutputPre = Outputrep, .OutputPost = OutputChange}

        With Outputrep
            Call .AddLine("Bottom Plate Bending:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            Call .Add({Mbp1, Weff1, Sbp1, Fbp1, FBperm1})
        End With
        With OutputChange
            Call .AddBlank()
        End With
        Call WorstCases.AddRatio("Bottom Plate Bending", CDbl(UR), 1, LoadNum, IsHot, IsCorroded, Dir, 0, False, LoadDesc, Nothing, Nothing)
        Return UR
    End Function
    ''' <summary>
    ''' Checks the top ring as a ring loaded radially at each lug. The ring acts with a shell strip
    ''' 8·Tstk tall, and its bending moment comes from ring coefficients applied to the equivalent
    ''' uniform load.
    ''' </summary>
    Public Function TopPlate() As Units.Unity
        Dim Outputrep As New ClsOutput_Collection, OutputChange As New ClsOutput_Collection

        ' The composite section is the ring rectangle plus a shell strip placed on the other side
        ' of the shell face. Analyze must run before Comb_Area, Comb_Iy and Comb_Sy are read.
        Dim SAtop As New ClsRectangle_Collection
        Dim ShellHt As Double = 8 * Tstk.Inches
        SAtop.AddRect("Top Ring", Dus.Inches.Value, Ts.Inches.Value, Dus.Inches.Value / 2, 0, 0, True, 0)
        SAtop.AddRect($"Shell (8•{Tstk})", Tstk.Inches, ShellHt, -Tstk.Inches / 2, 0, 0, True, 0)
        SAtop.Analyze()

        ' The lug moment is P times the offset of the reaction circle Dr from the stack diameter,
        ' halved to a radius.
        Dim Mlug As New Units.Moment(Me, Html.Subscript("M", "lug"), $"Moment on Lug: P•({Dr}-{Dstk})/ 2") With {.SetDefaultValue = Units.Moment.From.KipInch(P.Kips * (Dr.Inches - Dstk.Inches) / 2), .SetDefaultMetric = "KiloNewtonMeter"}
        ' The moment is turned into a couple over the lever arm Hs + Ts between plate mid-depths,
        ' plus each lug's share of the base shear.
        Dim Ftop As New Units.Force(Me, Html.Subscript("F", "top"), $"Top Radial Load on Stiffener: {Mlug}/({Hs}+{Ts}) + {Sbp}/{Nlugs}") With {.SetDefaultValue = Units.Force.From.Kips(Mlug.KipInch / (Hs.Inches + Ts.Inches) + Sbp.Kips / Nlugs.All), .SetDefaultMetric = "Kilonewtons"}
        Dim R As New Units.Length(Me, "R", $"Radius of Shell: {Dstk}/ 2") With {.SetDefaultValue = Units.Length.From.Inches(Dstk.Inches / 2)}
        Dim At As New Units.Area(Me, Html.Subscript("A", "t"), "Top Ring Area") With {.SetDefaultValue = Units.Area.From.SquareInches(SAtop.Comb_Area)}
        Dim it As New Units.MomOfInertia(Me, Html.Subscript("I", "t"), "Top Ring Moment of Inertia") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(SAtop.Comb_Iy)}
        Dim St As New Units.Volume(Me, Html.Subscript("S", "t"), "Top Ring Section Modulus") With {.SetDefaultValue = Units.Volume.From.CubicInches(SAtop.Comb_Sy)}
        ' The ring force is spread over the circumference πD in inches, and × 12 converts lb per
        ' inch to lb per foot.
        Dim Wtop As New Units.UniformForce(Me, Html.Subscript("W", "top"), $"Equivalent uniform load:  {Ftop}/(π•{Dstk})") With {.SetDefaultValue = Units.UniformForce.From.PoundPerFoot(Ftop.Pounds / (Math.PI * Dstk.Inches) * 12), .SetDefaultMetric = "KiloNewtonPerMillimeter"}
        ' With α = I/(A·R²) and K2 = 1 − α, a stiff ring with a small α gives K2 near 1, which
        ' reduces the negative moment coefficient 1.6508 − K2.
        Dim alpha2 As New Units.Dimensionless(Me, "α", Html.Superscript($"Hoop stress deformation factor: {it}/({At}•{R}", "2") & ")") With {.SetDefaultValue = Units.Dimensionless.From.Places5(it.InchesToFourth / (At.SquareInches * R.Inches ^ 2))}
        Dim K2 As New Units.Dimensionless(Me, Html.Subscript("K", "2"), $"Maximum Radial Load On Stiffener: 1-{alpha2}") With {.SetDefaultValue = Units.Dimensionless.From.Places5(1 - alpha2.Places5)}
        ' The larger magnitude of 1.5·W·R² and W·R²·(1.6508 − K2) governs, whatever its sign.
        Dim mbp1pos As New Units.Moment(Me, Html.Subscript("M", "bp") & "+", Html.Superscript($"Max Positive Moment:  (3/2)•{Wtop}•{R}", "2")) With {.SetDefaultValue = Units.Moment.From.PoundInch(1.5 * Wtop.PoundPerInch * R.Inches ^ 2), .SetDefaultMetric = "KiloNewtonCentimeter"}
        Dim mbp1minVal As Double = Wtop.PoundPerInch * R.Inches ^ 2 * (1.6508 - K2.Places5)
        Dim mbp1min As New Units.Moment(Me, Html.Subscript("M", "bp") & "-", Html.Superscript($"Max Negative Moment:  -{Wtop}•{R}", "2") + "•(1.6508-" + K2 + ")") With {.SetDefaultValue = Units.Moment.From.PoundInch(-mbp1minVal), .SetDefaultMetric = "KiloNewtonCentimeter"}
        Dim Mbptop As New Units.Moment(Me, Html.Subscript("M", "max"), $"Maximum of {mbp1pos} or {mbp1min}") With {.SetDefaultValue = Units.Moment.From.PoundInch(Math.Max(Math.Abs(mbp1pos.PoundInch), Math.Abs(mbp1minVal))), .SetDefaultMetric = "KiloNewtonCentimeter"}
        Dim Fbtop As New Units.Stress(Me, Html.SubscriptDouble("f", "b", "top"), $"Bending Stress in Top Ring:  {Mbptop}/{St}") With {.SetDefaultValue = Units.Stress.From.PSI(Mbptop.PoundInch / St.CubicInches)}
        With Outputrep
            Call .AddLine("Top Ring:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
            Call .Add({Mlug, Ftop, R})
            Call .Add(SAtop.Sect_Prop_Table(False, True))
            Call .Add({At, it, St, Wtop, alpha2, K2, mbp1pos, mbp1min, Mbptop, Fbtop})
        End With
        ' The stress is compared with the weak-axis plate allowable Fbw that Calculation prints
        ' before the checks.
        Dim URTTOP As New Units.Unity(Me, Html.Subscript("SR", "top"), $"Unity Ratio for Top Ring:  {Fbtop}/{Fbw}") With {.SetDefaultValue = Units.Unity.From.Places3(Fbtop.PSI / Fbw.PSI), .OutputPre = Outputrep, .OutputPost = OutputChange}
        With OutputChange
            Call .AddBlank()
            Call WorstCases.AddRatio("Top Ring", CDbl(URTTOP), 1, LoadNum, IsHot, IsCorroded, Dir, 0, False, LoadDesc, Nothing, Nothing)
        End With
        Return URTTOP

    End Function
    ''' <summary>
    ''' Adds the chair's extra windward width to every riser element lying within the chair height.
    ''' Nothing is added when the type is None, when OD is not positive, or when Hs + Ts does not
    ''' exceed the enclosure elevation.
    ''' </summary>
    Public Overridable Sub UpdateWindArea() Implements IWindArea.UpdateWindArea
        If SupportChairType = "None" OrElse OD.Inches.Value <= 0 OrElse Hs.Feet + Ts.Feet <= GlobalVars.RefElevs.Encl_Elev Then Exit Sub
        Dim LugBot As Double = SupportLugElev()
        Dim LugTop As Double = LugBot + Hs.Feet + Ts.Feet * 2
        ' Only elements fully inside the span from LugBot to LugTop, with ends matching within
        ' tolerance, are selected. Partly overlapping elements get nothing.
        Dim Col = From x As ClsRisElem In Riser.RisElems Where ValretroFunctions.ElevLessOrMatch(x.TopElev, LugTop) AndAlso ValretroFunctions.ElevMoreOrMatch(x.ElevBot, LugBot)
        ' The addition is the chair width times its shape factor, minus the already counted riser
        ' width times its own factor, in feet. It is added with +=, so each call adds it again.
        Call Col.ForEach(Sub(x) x.WindAreas.Attach += (x.WindAreas.Cf_LandP * (x.OD + 2 * (Gap.Feet + Wf.Feet)) - x.WindAreas.Cf_Riser * x.OD))
    End Sub
    ''' <summary>
    ''' Reports the same filtered elements and the factored width added by UpdateWindArea. The same
    ''' gate returns an empty collection.
    ''' </summary>
    Public Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection Implements IWindArea.OutputWindArea
        If SupportChairType = "None" OrElse OD.Inches.Value <= 0 OrElse Hs.Feet + Ts.Feet <= GlobalVars.RefElevs.Encl_Elev Then Return New ClsOutput_Collection
        Dim Table As New ClsTableData(Me, TOCLevel, $"{Riser.RiserType}Wind Area: {Header}", Nothing, "", False, True, True)
        Dim LugBot As Double = SupportLugElev()
        Dim LugTop As Double = LugBot + Hs.Feet + Ts.Feet * 2
        Dim Col = From x As ClsRisElem In Riser.RisElems Where ValretroFunctions.ElevLessOrMatch(x.TopElev, LugTop) AndAlso ValretroFunctions.ElevMoreOrMatch(x.ElevBot, LugBot)
        Call Table.Cols.AddDouble("Top", "Elevation", PublicUnits.Unit.Elevation.Places3, Col.Select(Function(x) x.TopElev))
        Call Table.Cols.AddDouble("Bottom", "Elevation", PublicUnits.Unit.Elevation.Places3, Col.Select(Function(x) x.ElevBot))
        Call Table.Cols.AddDouble("Wind Area", "Riser", PublicUnits.Unit.WindArea, Col.Select(Function(x) x.OD))
        Call Table.Cols.AddDouble("Wind Area", "Chair", PublicUnits.Unit.WindArea, Col.Select(Function(x) x.OD + 2 * (Gap.Feet + Wf.Feet)))

        Call Table.Cols.AddDouble("Shape Factor", "Riser", PublicUnits.Unit.None.Places3, Col.Select(Function(x) x.WindAreas.Cf_Riser))
        Call Table.Cols.AddDouble("Shape Factor", "Chair", PublicUnits.Unit.None.Places3, Col.Select(Function(x) x.WindAreas.Cf_LandP))
        Call Table.Cols.AddDouble("Wind Area", "Factored", PublicUnits.Unit.WindArea, Col.Select(Function(x) x.WindAreas.Cf_LandP * (x.OD + 2 * (Gap.Feet + Wf.Feet)) - x.WindAreas.Cf_Riser * x.OD))
        ' Total area is the factored width times each element's length in feet.
        Call Table.Cols.AddDouble("Wind Area", "Total", PublicUnits.Unit.WindArea, Col.Select(Function(x) (x.WindAreas.Cf_LandP * (x.OD + 2 * (Gap.Feet + Wf.Feet)) - x.WindAreas.Cf_Riser * x.OD) * x.Length.Feet))

        Call Table.Notes.AddLine({"Wind Area Shaped = (Wind Area Chair * Shape Factor Chair) - (Wind Area Riser * Shape Factor Riser)."})
        Call Table.Notes.AddLine({$"The {Header} Wind Area accounted for in the 'Attachment' Category."})
        Call Table.AddShieldedNote(0)
        Return Table.Output
    End Function
#End Region
    '#####################################################################
#Region "Functions"
    ''' <summary>
    ''' The reaction acts at mid-depth of the bolt group. For Wf 8, Gap 1, Ed 1.5 and Lb 5 in: Dls
    ''' 9, offset 9 − 1.5 − 2.5 = 5, so Dr = 48 + 10 = 58 in.
    ''' </summary>
    Private Function Dr() As Units.Length
        Return New Units.Length(Me, Html.Subscript("D", "r"), "Effective Diameter of Reaction") With {.SetDefaultValue = Units.Length.From.Inches(Dstk.Inches + (Dls.Inches - Ed.Inches - Lb.Inches / 2) * 2)}
    End Function
    Private Function Dls() As Units.Length
        Return New Units.Length(Me, Html.Subscript("D", "ls"), $"Radial Dist to {OD}: {Wf}+{Gap}") With {.SetDefaultValue = Units.Length.From.Inches(Wf.Inches + Gap.Inches)}
    End Function
    ''' <summary>
    ''' Moment and axial load are shared among the lugs. For Mbp 100 kip-ft, 4 lugs, Dr 4.833 ft and
    ''' Vbp 20 kips: 400/19.33 + 5 = 25.69 kips of compression.
    ''' </summary>
    Private Function P() As Units.Force
        Return New Units.Force(Me, "P", $"Comp Load on Lug:   4•{Mbp}/(N•{Dr})+{Vbp}/N") With {.SetDefaultValue = Units.Force.From.Kips(4 * Mbp.KipFoot / (Nlugs * Dr.Inches / 12) + Vbp.Kips / Nlugs), .SetDefaultMetric = "Kilonewtons"}
    End Function
    ''' <summary>
    ''' The same split gives tension with the axial load subtracted: 20.69 − 5 = 15.69 kips in the
    ''' example. A negative result means no uplift, and BoltTension clamps it to 0.
    ''' </summary>
    Private Function T() As Units.Force
        Return New Units.Force(Me, "T", $"Tensile Load on Lug: 4•{Mbp}/({Nlugs}•{Dr})-{Vbp}/{Nlugs}") With {.SetDefaultValue = Units.Force.From.Kips(4 * Mbp.KipFoot / (Nlugs.Value * Dr.Feet) - Vbp.Kips / Nlugs.Value), .SetDefaultMetric = "Kilonewtons"}
    End Function
    ''' <summary>
    ''' Base shear is shared equally among the lugs.
    ''' </summary>
    Private Function Sl() As Units.Force
        Return New Units.Force(Me, Html.Subscript("S", "l"), "Shear Load on Each Lug") With {.SetDefaultValue = Units.Force.From.Kips(Sbp.Kips / Nlugs.Value), .SetDefaultMetric = "Kilonewtons"}
    End Function
#End Region
    '#####################################################################
#Region "Sub"
    ''' <summary>
    ''' Runs the full lug chair report for one load case. Each check builds its own working lines,
    ''' and the ratios go into the collection passed in by reference.
    ''' </summary>
    Protected Overrides Function Calculation(ByRef _WorstCase As ClsWorstCase_Collection, ByRef _Result As String) As ClsOutput_Collection
        Dim Outputrep As New ClsOutput_Collection
        ' Every check records its ratio through this shared reference, so it must be set before
        ' any check runs.
        WorstCases = _WorstCase
        Dim Calcs As New ClsOutput_Collection

        If SupportChairType = "Support Lug Chair" Then Call Calcs.AddImage("SupportLugHorz", 350, HorizontalAlignment.Center)

        Call Calcs.Add(InputEchoFull(1, "", ""))
        Call Calcs.AddLine("Stack Shell Properties: (Uses Stack Hot Properties at the Baseplate Location)", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Call Calcs.Add({FyShell, FbShell, PublicConst.Blank})
        Call Calcs.Add({Dls, Dr, P, T, Sl, PublicConst.Blank})

        Call Calcs.AddLine("Bolt Properties:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Call Calcs.Add({Aroot, PublicConst.Blank})

        Call Calcs.Add(Pallow)
        Call Calcs.AddBlank()
        ' BoltTension sets Pbolt, which the later checks read, so it must stay ahead of them.
        Call Calcs.Add(BoltTension)
        Call Calcs.Add(ShearResistance)
        Call Calcs.AddBlank()
        Call Calcs.AddLine("Plate Allowable Weak Axis Bending Stress:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Call Calcs.Add(Fbw)
        Call Calcs.Add(Gussets)
        Call Calcs.AddBlank()
        Call Calcs.Add(BottomPlate)
        Call Calcs.AddLine("Welding Check:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Bold)
        Call Calcs.Add(WeldStrength)
        Call Calcs.Add(TopPlate)
        Call Calcs.Add([Local])
        ' Local is evaluated a second time here only to record its ratio, since Local itself
        ' records nothing.
        Call WorstCases.AddRatio("Local", [Local].Places3, 1, LoadNum, IsHot, IsCorroded, Dir, 0, False, LoadDesc, Nothing, Nothing)
        _Result = Result()
        Return Calcs.[With]
    End Function
#End Region
#Region "Eyeshot"
    ''' <summary>
    ''' Draws a short length of stack for the local view: 2·Hs tall, or 1 ft when Hs is zero. It
    ''' starts above the support by level, pad and Tb, converted from inches to feet.
    ''' </summary>
    Public Function DrawSmall(DisplayStack As Boolean, Elev_Sup As Double, Level_Thk As Double, Pad_Thk As Double) As EntityList
        Dim RetVal As New EntityList
        If DisplayStack Then
            Dim Length As Double
            If Hs.Inches.Value > 0 Then
                Length = 2 * Hs.Feet
            Else
                Length = 1
            End If
            Dim temp As Entity = Eyeshot_Methods.DrawCone(Dstk.Feet, Dstk.Feet, Tstk.Feet, Length, 0, Elev_Sup + (Level_Thk + Pad_Thk + Tb.Inches.Value) / 12, 0)
            RetVal.Add(temp, "Stack")
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Draws the bottom plate as an annulus with bolt holes cut for every lug. It returns nothing
    ''' when the plate would not extend past the stack or Ts is zero.
    ''' </summary>
    Public Function EntityBottomPlate(Elev_Sup As Double, Pad_Thk As Double, BoltAngle As Double) As EntityList
        Dim RetVal As New EntityList
        Dim BottomOD As Double = Dstk.Feet + 2 * (Gap.Feet + Wf.Feet + OH.Feet)
        Dim StackOD As CommonUnit = Dstk.Feet
        If BottomOD > StackOD And Ts.Inches.Value > 0 Then
            Dim Plate As Solid = Eyeshot_Methods.DrawFlange(BottomOD, StackOD, 0, 0, 0, Ts.Feet, 0, Elev_Sup + Pad_Thk / 12, 0, False)
            ' The outer bolt row lies Ed inside the plate edge, less OH. The half-angle is chosen
            ' so that two holes sit at ±Wb/2 about the lug centreline.
            Dim BoltRad As Double = BottomOD * 0.5 - Ed.Feet - OH.Feet
            Dim BoltAng As Double = Math.Asin(Wb.Feet / 2 / BoltRad)
            If Dbh.Feet > 0 Then
                Dim HoleX As Double = BoltRad * Math.Cos(BoltAng)
                Dim HoleZ As Double = BoltRad * Math.Sin(BoltAng)
                Dim Holes As New Region
                ' The radius is held at a tiny minimum so that the circle stays valid for a
                ' near-zero hole.
                Dim HoleRad As Double = (Dbh.Feet / 2).AtLeast(0.000001)
                Holes.ContourList.Add(New Circle(Plane.XZ, New Point3D(HoleX, Elev_Sup, HoleZ), HoleRad))
                Holes.ContourList.Add(New Circle(Plane.XZ, New Point3D(HoleX, Elev_Sup, HoleZ - Wb.Feet), HoleRad))
                If Nbolt.All = 4 Then
                    Holes.ContourList.Add(New Circle(Plane.XZ, New Point3D(HoleX - Lb.Feet, Elev_Sup, HoleZ), HoleRad))
                    Holes.ContourList.Add(New Circle(Plane.XZ, New Point3D(HoleX - Lb.Feet, Elev_Sup, HoleZ - Wb.Feet), HoleRad))
                End If
                ' The same hole region is rotated in place before each cut, so the holes advance
                ' one lug angle per pass. The first lug therefore sits at BoltAngle, matching the
                ' gusset placement.
                For i As Double = 0 To Nlugs.All - 1
                    CType(Holes, Entity).Rotate(BoltAngle, Vector3D.AxisY, Point3D.Origin)
                    Plate.ExtrudeRemove(Holes, New Vector3D(0, Ts.Feet, 0), PublicConst.DwgTol / 10, False)
                Next
            End If
            RetVal.Add(Plate, "Baseplate")
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Builds one gusset profile in the radial–vertical plane, extrudes it by Tg, and places a
    ''' mirrored twin so the pair straddles the bolts. The pair is repeated for each lug. It draws
    ''' nothing unless Tg and Hs are positive and the stack radius is at least Wg/2, which keeps the
    ''' square roots real.
    ''' </summary>
    Public Function EntityGussets(StackRad As Double, Elev_Sup As Double, Pad_Thk As Double, BoltAngle As Double) As EntityList
        Dim RetVal As New EntityList
        Dim BottomOD As Double = Dstk.Feet + 2 * (Gap.Feet + Wf.Feet + OH.Feet)
        If Tg.Inches.Value > 0 And Hs.Inches.Value > 0 AndAlso StackRad >= Wg.Feet / 2 Then
            Dim X(7) As Double, Y(7) As Double
            ' TopX and BotX are where the gusset's outer face, at Wg/2 + Tg from the centreline,
            ' meets the top ring and bottom plate circles.
            Dim TopX As Double = (((Dstk.Feet + 2 * Dus.Feet) * 0.5) ^ 2 - (Wg.Feet / 2 + Tg.Feet) ^ 2) ^ 0.5
            Dim BotX As Double = ((BottomOD * 0.5) ^ 2 - (Wg.Feet / 2 + Tg.Feet) ^ 2) ^ 0.5
            ' The profile runs down the shell face, cuts a 1 in by 1 in corner at the bottom
            ' plate, runs out to BotX, rises Htg, and slopes back to the top ring at TopX.
            X(1) = (StackRad ^ 2 - (Wg.Feet / 2) ^ 2) ^ 0.5
            Y(1) = Hs.Feet + Ts.Feet
            X(2) = X(1)
            Y(2) = 1 / 12 + Ts.Feet
            X(3) = X(2) + 1 / 12
            Y(3) = 0 + Ts.Feet
            X(4) = BotX
            Y(4) = 0 + Ts.Feet
            X(5) = X(4)
            Y(5) = Htg.Feet + Ts.Feet
            X(6) = TopX
            Y(6) = Y(1)
            Dim Curves As New List(Of ICurve)
            For n As Integer = 1 To 5
                Curves.Add(New Line(X(n), Y(n), X(n + 1), Y(n + 1)))
            Next
            Curves.Add(New Line(X(6), Y(6), X(1), Y(1)))
            Dim Outline As New CompositeCurve(Curves)
            ' The profile is lifted to the support elevation and shifted to Wg/2, so extruding by
            ' +Tg puts the first gusset just outside the bolt spacing.
            CType(Outline, Entity).Translate(0, Elev_Sup + Pad_Thk / 12, Wg.Feet / 2)
            Dim Profile As New Region(CType(Outline, ICurve))
            Dim Gusset1 As Solid = Profile.ExtrudeAsSolid(New Vector3D(0, 0, Tg.Feet), 0.01)
            Dim Gusset2 As Solid = CType(Gusset1.Clone(), Solid)
            ' Shifting the copy by −(Wg + Tg) places it from −Wg/2 − Tg to −Wg/2, symmetric with
            ' the first.
            CType(Gusset2, Entity).Translate(0, 0, -(Wg.Inches.Value + Tg.Inches.Value) / 12)
            ' Rotating by BoltAngle·(p + 1) matches the cumulative hole rotation in
            ' EntityBottomPlate, so gussets and holes line up.
            For p As Double = 0 To Nlugs.All - 1
                Dim Rotated1 As Entity = CType(Gusset1.Clone(), Entity)
                Rotated1.Rotate(BoltAngle * (p + 1), Vector3D.AxisY, Point3D.Origin)
                RetVal.Add(CType(Rotated1.Clone(), Entity), "Baseplate")
                Dim Rotated2 As Entity = CType(Gusset2.Clone(), Entity)
                Rotated2.Rotate(BoltAngle * (p + 1), Vector3D.AxisY, Point3D.Origin)
                RetVal.Add(CType(Rotated2.Clone(), Entity), "Baseplate")
            Next
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Assembles the chair entities. The local model also shows the stack and dimensions, and the
    ''' global model places them at the adjusted reference elevation plus Elev.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList
        Dim RetVal As New EntityList
        If SupportChairType = "None" Then Return RetVal
        ' Outside the local model, a riser without riser dims returns Nothing rather than an empty
        ' list.
        If LocalModel = False Then If Not Riser.Dims.IsRiser Then Return Nothing

        Dim DisplayStack As Boolean = LocalModel
        Dim DisplayDimensions As Boolean = LocalModel
        ' This 0.5 is also what EntitiesDimensionsSupportLug receives as its text size.
        Dim Level_Thk As Double = If(LocalModel, 0.5, 0)
        Dim Elev_Sup As Double = If(LocalModel, 0, GlobalVars.RefElevs.Elev_Adj())
        Dim Elev_Btm As Double = Elev_Sup + Elev
        Dim Dstk_radius As Double = Dstk.Feet / 2.0

        ' Nlugs of zero makes this angle infinite, as in the other per-lug divisions.
        Dim BoltAngle As Double = 2 * Math.PI / Nlugs.All

        RetVal.AddRange(DrawSmall(DisplayStack, Elev_Btm, 0, 0))

        ' The top ring sits on top of the clear height, its bottom at Ts + Hs above the chair
        ' base.
        If Dus.Inches.Value > 0 And Ts.Inches.Value > 0 Then RetVal.Add(Eyeshot_Methods.DrawFlange(Dstk.Feet + 2 * Dus.Feet, Dstk.Feet, 0, 0, 0, Ts / 12, 0, Elev_Btm + 0 + 1 * Ts.Feet + Hs.Feet, 0, False), "Baseplate")

        RetVal.AddRange(EntityBottomPlate(Elev_Btm, 0, BoltAngle))
        RetVal.AddRange(EntityGussets(Dstk_radius, Elev_Btm, 0, BoltAngle))

        If DisplayDimensions Then RetVal.AddRange(EntitiesDimensionsSupportLug(Level_Thk))

        If Not Adjust Is Nothing Then Call Adjust.TranslateOrigin(RetVal)

        Return RetVal
    End Function
    ''' <summary>
    ''' Vertical dimension from the base to Hs + 2·Ts. Its text is replaced by a label built from
    ''' Hs.
    ''' </summary>
    Public Function EntityTotalHeight(DimPlane As Plane, XLoc As Double, Loc2 As Double, Const5 As Double, textSize As Double) As EntityList
        Dim RetVal As New EntityList
        Dim PtTop As New Point3D(XLoc, Hs.Feet + 2 * Ts.Feet, 0)
        Dim PtBot As New Point3D(XLoc, 0, 0)
        Dim PtText As New Point3D(Loc2, 0.5 * Const5 * (-Hs.Feet - 2 * Ts.Feet), 0)
        Dim HeightDim As New LinearDim(DimPlane, PtTop, PtBot, PtText, textSize) With {.TextOverride = "Chair Ht: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Hs.Inches.Value, True, False), .Alignment = Text.alignmentType.MiddleRight}
        RetVal.Add(HeightDim, "Dimensions")
        Return RetVal
    End Function
    ''' <summary>
    ''' The XLoc argument is replaced by OD/2, so the dimension always sits at the plate edge.
    ''' </summary>
    Public Function EntityTopPlateThk(DimPlane As Plane, XLoc As Double, Loc1 As Double, Const5 As Double, textSize As Double) As EntityList
        Dim RetVal As New EntityList
        XLoc = OD.Feet / 2
        Dim PtBot As New Point3D(XLoc, Hs.Feet + Ts.Feet, 0)
        Dim PtTop As New Point3D(XLoc, Hs.Feet + 2 * Ts.Feet, 0)
        Dim PtText As New Point3D(Loc1, Const5 * (Hs.Feet + 2 * Ts.Feet), 0)
        Dim ThkDim As New LinearDim(DimPlane, PtTop, PtBot, PtText, textSize) With {.Alignment = Text.alignmentType.MiddleLeft, .TextOverride = "Top Plate: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Ts.Inches.Value, True, False)}
        RetVal.Add(ThkDim, "Dimensions")
        Return RetVal
    End Function
    ''' <summary>
    ''' The text is placed at a fixed −0.5 below, and the XLoc argument is again replaced by OD/2.
    ''' </summary>
    Public Function EntityBottomPLateThk(DimPlane As Plane, XLoc As Double, Loc1 As Double, Const5 As Double, textSize As Double) As EntityList
        Dim RetVal As New EntityList
        XLoc = OD.Feet / 2
        Dim PtBot As New Point3D(XLoc, 0, 0)
        Dim PtTop As New Point3D(XLoc, Ts.Feet, 0)
        Dim PtText As New Point3D(Loc1, -0.5, 0)
        Dim ThkDim As New LinearDim(DimPlane, PtTop, PtBot, PtText, textSize) With {.TextOverride = "Bot Plate: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Ts.Inches.Value, True, False), .Alignment = Text.alignmentType.MiddleRight}
        RetVal.Add(ThkDim, "Dimensions")
        Return RetVal
    End Function
    ''' <summary>
    ''' Dimensions one hole at the outer bolt row and the Wb spacing on the opposite side. Since
    ''' OD/2 = Dstk/2 + OH + Gap + Wf, both rows sit at the same radius.
    ''' </summary>
    Public Function EntityBottomTopPlateHole(DimPlane As Plane, textSize As Double, Const1 As Double, hsPlanDim As Double, Dbh As Units.Length) As EntityList
        Dim RetVal As New EntityList
        Dim PtA As New Point3D(Wb.Feet / 2 - Dbh.Feet / 2, Ts.Feet, Dstk.Feet / 2 + (Gap.Feet + Wf.Feet - Ed.Feet))
        Dim PtB As New Point3D(Wb.Feet / 2 + Dbh.Feet / 2, Ts.Feet, Dstk.Feet / 2 + (Gap.Feet + Wf.Feet - Ed.Feet))
        Dim PtText As New Point3D(PtA.X, Ts.Feet, PtA.Z * 1.1)
        Dim HoleDim As New LinearDim(DimPlane, PtA, PtB, PtText, textSize) With {.TextOverride = "Bolt Hole OD: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Dbh.Inches.Value, True, False), .Alignment = Text.alignmentType.MiddleLeft}
        RetVal.Add(HoleDim, "Dimensions")
        PtB = New Point3D(-Wb.Feet / 2, Ts.Feet, -OD.Feet / 2 + (OH.Feet + Ed.Feet))
        PtA = New Point3D(Wb.Feet / 2, Ts.Feet, -OD.Feet / 2 + (OH.Feet + Ed.Feet))
        PtText = New Point3D(0, Ts.Feet, -Const1 * hsPlanDim)
        Dim SpacingDim As New LinearDim(DimPlane, PtA, PtB, PtText, textSize) With {.TextOverride = "Bolt Spacing: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Wb.Inches.Value, True, False)}
        RetVal.Add(SpacingDim, "Dimensions")
        If Nbolt.All = 4 Then
            ' With 4 bolts the inner row spacing Lb is dimensioned inward from the outer row.
            PtB = New Point3D(OD.Feet / 2 - (OH.Feet + Ed.Feet), Ts.Feet, -Wb.Feet / 2)
            PtA = New Point3D(OD.Feet / 2 - (OH.Feet + Ed.Feet + Lb.Feet), Ts.Feet, -Wb.Feet / 2)
            PtText = New Point3D(Const1 * hsPlanDim, Ts.Feet, -2 * Wb.Feet)
            SpacingDim = New LinearDim(DimPlane, PtA, PtB, PtText, textSize) With {.TextOverride = "Bolt Spacing: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Lb.Inches.Value, True, False)}
            RetVal.Add(SpacingDim, "Dimensions")
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' The DimPlane argument is overwritten with ZX. The method dimensions gusset width and
    ''' thickness and adds the bolt note, plus a weld note when Tw is positive.
    ''' </summary>
    Public Function EntityGussets(DimPlane As Plane, textSize As Double, Const1 As Double, Const2 As Double, hsPlanDim As Double) As EntityList
        Dim RetVal As New EntityList
        DimPlane = Plane.ZX
        Dim PtA As New Point3D(-OD.Feet / 2, Ts.Feet, Wg.Feet / 2)
        Dim PtB As New Point3D(-OD.Feet / 2, Ts.Feet, -Wg.Feet / 2)
        Dim PtText As New Point3D(-Const1 * hsPlanDim, 0, 0)
        Dim GusDim As New LinearDim(DimPlane, PtB, PtA, PtText, textSize) With {.TextOverride = "Gus Width: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Wg.Inches.Value, True, False)}
        RetVal.Add(GusDim, "Dimensions")
        PtA = New Point3D(-OD.Feet / 2, Htg.Feet / 2, Wg.Feet / 2)
        PtB = New Point3D(-OD.Feet / 2, Htg.Feet / 2, Wg.Feet / 2 + Tg.Feet)
        PtText = New Point3D(-Const2 * hsPlanDim, Htg.Feet / 2, Wg.Feet / 2 + Tg.Feet)
        GusDim = New LinearDim(DimPlane, PtB, PtA, PtText, textSize) With {.TextOverride = "Gus Thk: " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Tg.Inches.Value, True, False)}
        RetVal.Add(GusDim, "Dimensions")
        ' The bolt count shown is the total over all lugs, Nbolt × Nlugs.
        Dim BoltNote As String = $"Use ({Nbolt.All * Nlugs.All}) {Dbolt.DisplayUnit} Dia {MaterialBolt} Bolts"
        Dim BoltText As New Text(Plane.XY, BoltNote, textSize, Text.alignmentType.MiddleCenter) With {.InsertionPoint = New Point3D(0, -Const1 * hsPlanDim, 0)}
        RetVal.Add(BoltText, "Dimensions")
        If Tw.Inches.Value > 0 Then
            Dim WeldNote As String = "All fillet welds " & PublicUnits.Unit.Length.In_mm.SendStrToForm(Tw.Inches.Value, True, False)
            Dim WeldText As New Text(Plane.XY, WeldNote, textSize, Text.alignmentType.MiddleCenter) With {.InsertionPoint = New Point3D(0, -Const2 * hsPlanDim, 0)}
            RetVal.Add(WeldText, "Dimensions")
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Builds the local-model dimension set in plan and elevation, then raises everything to the
    ''' chair's base elevation.
    ''' </summary>
    Private Function EntitiesDimensionsSupportLug(ByVal textSize As Double) As EntityList
        Dim RetVal As New EntityList
        ' Placement constants scale with stack diameter by linear interpolation, so labels spread
        ' out on large stacks and tighten on small ones.
        Dim Const5 = ValretroFunctions.Interpolate_LinLin(15, CDbl(Dstk.Feet), 2.7, 1.5, 0.3, True) * 1.2
        Dim Const6 As Double, Const2 = ValretroFunctions.Interpolate_LinLin(15, CDbl(Dstk.Feet), 2.7, 1.65, 0.4, True) * 1.2
        Dim Const1 As Double

        Dim radius = Dstk.Feet / 2.0
        Dim Loc1 As Double = Const5 * 7.5
        Dim Loc2 As Double = Const2 * 7.5
        Dim planeDim As Plane = Plane.XZ : planeDim.Rotate(Math.PI, Vector3D.AxisX)
        Dim BottomPlateOD As Double = Dstk.Feet + 2 * (Gap.Feet + Wf.Feet + OH.Feet)

        RetVal.Add(New LinearDim(planeDim, New Point3D(BottomPlateOD / 2.0, 0, 0), New Point3D(-BottomPlateOD / 2.0, 0, 0), New Point3D(0, 0, Loc2), textSize) With {.TextOverride = "Bottom Plate OD = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(BottomPlateOD * 12, True, False), .LayerName = "Dimensions"})

        ' Bolt width is the diameter across opposite outer bolt rows, which lie Ed inside Gap +
        ' Wf.
        Dim BoltWidth As Double = Dstk.Feet + 2 * (Gap.Feet + Wf.Feet - Ed.Feet)

        RetVal.Add(New LinearDim(planeDim, New Point3D(BoltWidth / 2.0, Ts.Feet, 0), New Point3D(-BoltWidth / 2.0, Ts.Feet, 0), New Point3D(0, Ts.Feet + 0.01, 0.5 * (Loc1 + Loc2)), textSize) With {.TextOverride = "Bolt Width = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(BoltWidth * 12, True, False), .LayerName = "Dimensions"})
        Dim TopPlateOD As Double = Dstk.Feet + 2 * Dus.Feet
        RetVal.Add(New LinearDim(planeDim, New Point3D(TopPlateOD / 2.0, (Hs.Inches.Value + 2 * Ts.Inches.Value) / 12, 0), New Point3D(-TopPlateOD / 2.0, (Hs.Inches.Value + 2 * Ts.Inches.Value) / 12, 0), New Point3D(0, (Hs.Inches.Value + 2 * Ts.Inches.Value) / 12, Loc1), textSize) With {.TextOverride = "Top Plate OD = " & PublicUnits.Unit.Length.In_mm.SendStrToForm(TopPlateOD * 12, True, False), .LayerName = "Dimensions"})

        Const1 = ValretroFunctions.Interpolate_LinLin(15, CDbl(Dstk.Feet), 2.7, 2, 1.2, True)

        planeDim = Plane.YX
        planeDim.Rotate(Math.PI, Vector3D.AxisX)
        RetVal.AddRange(EntityTotalHeight(planeDim, radius, Loc2, Const1, textSize))
        RetVal.AddRange(EntityTopPlateThk(planeDim, radius, Loc2, Const1, textSize))
        RetVal.AddRange(EntityBottomPLateThk(planeDim, radius, Loc1, Const1, textSize))

        Const6 = 7.5
        planeDim = Plane.XZ : planeDim.Rotate(Math.PI, Vector3D.AxisX)

        RetVal.AddRange(EntityBottomTopPlateHole(planeDim, textSize, Const5, Const6, Dbh))

        planeDim = Plane.ZX

        RetVal.AddRange(EntityGussets(planeDim, textSize, Const5, Const2, Const6))

        Dim Elev_Adj = If(LocalModel, 0, GlobalVars.RefElevs.Elev_Adj())
        Dim Elev_Btm As Double = Elev_Adj + Elev

        ' The dimensions are built about elevation 0 and moved up as a group at the end.
        RetVal.Translate(0, Elev_Btm, 0)

        Return RetVal
    End Function
    ''' <summary>
    ''' Notifies the UI that the type, image and every entry may have changed, then signals a model
    ''' update.
    ''' </summary>
    Private Sub RaiseProperties()
        Call RaisePropertyChanged("BaseplateType")
        Call RaisePropertyChanged("SupportChairType")
        Call RaisePropertyChanged("ImgKeyDiagramSource")
        Call RaisePropertyChanged("ImgKeyDiagramVisible")
        Call IEntryHelper.RaisePropertyChangedAll(Me)
        Call RaiseModelUpdated()
    End Sub
    ''' <summary>
    ''' Clears all errors and re-checks the chair. DisableValidation guards against re-entry while
    ''' property writes or notifications trigger Validate again.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        ClearCollectionErrorsAll()

        ' A None chair skips every check, including the base ones, but still notifies the UI and
        ' releases the guard.
        If SupportChairType = "None" Then RaiseProperties() : DisableValidation = False : Exit Sub
        MyBase.Validate()
        ' A chair and a baseplate may not both be active on the riser. The check runs only when a
        ' stack system exists.
        If GlobalValretroStack.StackSys IsNot Nothing Then If Not Riser.Baseplate.BaseplateType = "None" AndAlso Not SupportChairType = "None" Then AddError("SupportChairType", "Only one type of support can be selected. Set the Type of Baseplate to None to use Support Chair.", Header)

        ' Clearance is hole minus bolt. For Dbolt 1 in and Dbh 1.125 in, the 0.125 in clearance
        ' lies inside the 1/16 to 1/4 in range.
        Dim Difference = Units.Length.From.Inches(Dbh.Inches - Dbolt.Inches)
        Call Dbh.Inches.ValueMeets(">=", Dbolt.Inches + 1 / 16, $"The clearance ({Difference.DisplayUnit}) is recommended to be at least {Units.Length.From.Inches(1 / 16).DisplayUnit}.", False, True, 0.01)
        Call Dbh.Inches.ValueMeets("<=", Dbolt.Inches + 1 / 4, $"The clearance ({Difference.DisplayUnit}) exceeds the recommended value of {Units.Length.From.Inches(1 / 4).DisplayUnit}. When the clearance is larger it won't allow the bolts to resist shear loads if needed.", False, True, 0.01)

        ' The load split, drawing and dimension code assume one or two rows of two bolts, so any
        ' other count is an error.
        If Nbolt.All.Value.NotIn(New Double() {2, 4}) Then Nbolt.AddError("Number of bolts must be either 2 or 4")

        Call Hs.Inches.ValueMeets(">=", 1, $"The height ({Hs.DisplayUnit}) must be >= {Units.Length.From.Inches(1).DisplayUnit}, which is a bare minimum height.", True, False, 0.01)
        Call Hs.Inches.ValueMeets(">=", 6, $"Typically the Height ({Hs.DisplayUnit}) is >= {Units.Length.From.Inches(6).DisplayUnit}", False, True, 0.01)
        Call Ts.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Ts.Inches.ValueMeets(">=", 0.2362204724409449, $"Typically the thickness ({Ts.DisplayUnit}) would be >= {Units.Length.From.Inches(1 / 4).DisplayUnit}.", False, True, 0.01)

        Call Dus.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Dus.Inches.ValueMeets(">=", 2, $"Typically the depth of upper stiffener ({Dus.DisplayUnit}) would be >= {Units.Length.From.Inches(2).DisplayUnit}.", False, True, 0.01)

        Call Tg.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Tg.Inches.ValueMeets(">=", 1 / 4, $"The gusset thickness ({Tg.DisplayUnit})is typically ≥ {Units.Length.From.Inches(1 / 4).DisplayUnit}.  It can be thinner, but it's not common.", False, True, 0.01)
        Call Tg.Inches.ValueMeets("<=", 1, $"The gusset thickness ({Tg.DisplayUnit}) is typically less than {Units.Length.From.Inches(1).DisplayUnit}.  It can be larger, but it's not common.", False, True, 0.01)

        ' Gusset spacing must clear the bolts. For Wb 2.667, Dbh 1.125 and Dbolt 1 in the range is
        ' 4.79 to 7.79 in, and the standard 5.667 in fits.
        Dim Tg_min = Units.Length.From.Inches(Wb.Inches + Dbh.Inches + 1 * Dbolt.Inches), Tg_max = Units.Length.From.Inches(Wb.Inches + Dbh.Inches + 4 * Dbolt.Inches)
        Call Wg.ValueMeets(">=", Tg_min, "Too small to allow adequate clearance for bolts.", True, False, 0.01)
        Call Wg.ValueMeets("<=", Tg_max, $"The {Wg} is bigger than normal considering the bolt sizes and spacing", False, True, 0.01)
        Call Wg.ValueMeets("<=", Dstk, $"The {Wg} is bigger than the Stack's outer diameter.", False, False, 0.01)
        If Nbolt.All = 4 Then
            Call Lb.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            Call Lb.Inches.ValueMeets(">=", 8 / 3 * Dbolt.Inches, $"Recommended minimum bolt spacing is {Units.Length.From.Inches(2.33333).DisplayUnit}•{Dbolt}", False, True, 0.001)
        End If

        Call Wb.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Wb.Inches.ValueMeets(">=", 8 / 3 * Dbolt.Inches, $"Recommended minimum bolt spacing is {Units.Length.From.Inches(2.33333).DisplayUnit}•{Dbolt}", False, True, 0.001)

        ' At least 4 lugs are required.
        Call Nlugs.All.ValueMeets(">=", 4, "The number of lugs must be at least 4.", True, False, 0.01)
        Dim gap1 = Units.Length.From.Inches(1)
        Dim Gap6 = Units.Length.From.Inches(6)
        Call Gap.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Gap.Inches.ValueMeets(">=", 1, $"The gap ({Gap.DisplayUnit}) would typically be ≥ {gap1.DisplayUnit}.", True, True, 0.01)
        Call Gap.ValueMeets("<=", Gap6, $"The gap ({Gap.DisplayUnit}) would typically be ≤ {Gap6.DisplayUnit}.", False, True, 0.01)

        ' A zero weld only gets the "> 0" message. Otherwise the size is checked against the
        ' minimum fillet size and against the thinnest of Ts, Tstk and Tg.
        If Tw.Inches.IsZero(0.01) Then
            Call Tw.ValueMeets(">", Units.Length.From.Inches(0), "The weld size needs to be > 0", False, True, 0.01)
        Else
            Call Tw.Inches.ValueMeets(">=", CDbl(Units.Length.From.Inches(FilletWeldDims.MinimumSize)), "", False, True, 0.01)
            Call Tw.Inches.ValueMeets("<=", Math.Min(CDbl(Ts.Inches), Math.Min(CDbl(Tstk.Inches), Tg.Inches.Value)), "Weld appears larger than normal, typically would be no bigger than thinnest of parts joined", True, True, 0.01)
        End If
        ' The edge distance must exceed half the hole so that the hole stays inside the plate.
        Call Ed.Inches.ValueMeets(">", Dbh.Inches / 2, "", True, False, 0.01)
        Call Ed.Inches.ValueMeets(">=", 1.5 * Dbolt.Inches, $"The edge distance ({Ed.DisplayUnit}) should be >= 1.5 * Dbolt ({Units.Length.From.Inches(1.5 * Dbolt.Inches).DisplayUnit})", False, True, 0.01)
        Call Wf.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        Call Wf.Inches.ValueMeets(">=", 4, $"Typically the flange width ({Wf.DisplayUnit}) would be >= {Units.Length.From.Inches(4).DisplayUnit}.", False, True, 0.01)

        ' This is Wb plus two 1.5·Dbolt edge distances. For Dbolt 1 in it needs 5.667 in, which
        ' the standard 8 in flange meets.
        Dim MinWidthReq = 2.666667 * Dbolt.Inches.Value + 3 * Dbolt.Inches.Value
        Call Wf.Inches.ValueMeets(">=", MinWidthReq, $"The minimum flange width ({Wf.DisplayUnit}) needs to be >= ({Units.Length.From.Inches(MinWidthReq).DisplayUnit}) in order to fit the bolts into the flange With the minimum bolt spacing and edge distances.", False, False, 0.01)

        ' The flat at the gusset foot cannot exceed the clear height Hs.
        Call Htg.Inches.ValueMeets(">=", 1, $"The height of flat section of gusset ({Htg.DisplayUnit}) would typically be >= {Units.Length.From.Inches(1).DisplayUnit}", True, True, 0.01)
        Call Htg.ValueMeets("<=", Hs, $"The height of flat section of gusset ({Htg.DisplayUnit}) can not be > ({Hs.DisplayUnit}), it is physically impossible.", False, False, 0.01)

        ' The UI is notified before the guard is released, so that the validation run just
        ' finished is not started again.
        RaiseProperties()

        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Reads or writes the chair under keys built from Prefix. The type comes first, then the base
    ''' fields and the lug dimensions, each lug dimension defaulting to 0.
    ''' </summary>
    Public Overrides Sub FileIO(Prefix As String)
        ' When lift extraction is active and the chair lies wholly below the extraction bottom,
        ' the type is forced to None before the values go through LineIO.
        If LiftExtraction.Extract AndAlso Hs.Feet + Tb.Feet + TT.Feet < LiftExtraction.Bottom Then SupportChairType = "None"

        Prefix = Prefix & "_SupportChair_"
        Call ValretroFileIO.LineIO(Prefix & "Type", SupportChairType, "None")
        Call MyBase.FileIO(Prefix)
        ' These key strings identify each stored value, so renaming one changes the key the value
        ' is read and written under.
        Call Nlugs.All.LineIO(Prefix & "Lug_NoLugs", 0) : Call Wf.Inches.LineIO(Prefix & "Lug_Wf", 0) : Call Gap.Inches.LineIO(Prefix & "Lug_Gap", 0) : Call Dus.Inches.LineIO(Prefix & "Lug_Dus", 0)
        Call Ts.Inches.LineIO(Prefix & "Lug_Ts", 0) : Call Hs.Inches.LineIO(Prefix & "Lug_Hs", 0) : Call Htg.Inches.LineIO(Prefix & "Lug_htG", 0) : Call Tw.Inches.LineIO(Prefix & "Lug_Tw", 0)
        Call Lb.Inches.LineIO(Prefix & "Lug_Lb", 0) : Call Wb.Inches.LineIO(Prefix & "Lug_Wb", 0) : Call Ed.Inches.LineIO(Prefix & "Lug_Ed", 0) : Call OH.Inches.LineIO(Prefix & "Lug_OH", 0)

        Call Chg_Viewport.FileIO(Prefix)
    End Sub
#End Region
End Class
