' Models one opening cut through a stack shell. It stores the breach and stiffener inputs,
' validates them, and solves where the duct meets the shell. It checks shell buckling and, when
' reinforced, the vertical and circumferential stiffeners, draws the duct, cut and stiffeners as
' Eyeshot solids, and reports weights with centre-of-gravity elevations. Analysis drives the
' checks: it clears cached results and stores loads and report context in fields, and the shell
' buckling unity then calls the stiffener checks. Eltop and Elbot are solved lazily by
' SolveBreachGeometry under the Solving_Geometry guard, and the checks, drawing and weight code
' all read them.
Imports System.Windows
Imports System.Windows.Media
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
<Serializable>
Public Class ClsBreach
    Inherits WPFNotificationsBaseRiser
    Implements IUserInput
    Implements Eyeshot_Methods.IEntities
    Implements IElevation
#Region "Public UIs"

#Region "IElevation"
    ''' <summary>
    ''' Elevation in feet where the breach centreline meets the stack centreline, stored without the
    ''' global elevation adjustment. Every assignment reruns Validate, so setting it in a
    ''' constructor or in Defaults also starts a full validation pass unless DisableValidation is
    ''' already set.
    ''' </summary>
    Public Property Elevation As Double Implements IElevation.Elevation
        Get
            Return _Elev
        End Get
        Set(value As Double)
            _Elev = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' Converts between the stored elevation and the displayed one in inches by adding the global
    ''' adjustment before scaling. With _Elev = 10 and Elev_Adj = 2, the getter gives (10 + 2) × 12
    ''' = 144, and setting 144 stores 144 / 12 − 2 = 10. The setter writes the field directly, so
    ''' unlike Elevation it does not run Validate.
    ''' </summary>
    Public Property ElevInch() As Double
        Get
            Return (_Elev + GlobalVars.RefElevs.Elev_Adj) * 12
        End Get
        Set(value As Double)
            _Elev = value / 12.0 - GlobalVars.RefElevs.Elev_Adj
        End Set
    End Property
    ''' <summary>
    ''' Backing field shared by Elevation and ElevInch; it holds the unadjusted elevation in feet.
    ''' </summary>
    Private _Elev As Double
#End Region
#Region "Breach Geometry"
    ''' <summary>
    ''' The constructors point this entry at ElevInch by name, so the user edits the adjusted
    ''' elevation while the class keeps the unadjusted one.
    ''' </summary>
    Public Property ElevUI As Units.Length
    ''' <summary>
    ''' Solved top, bottom and mid elevations of the opening at the shell. The top and bottom
    ''' getters call SolveBreachGeometry whenever their stored value is still zero, so simply
    ''' reading them can run the geometry solve.
    ''' </summary>
    Public Property Eltop As Units.Length
    Public Property Elbot As Units.Length
    Public Property Elmid As Units.Length
    ''' <summary>
    ''' Vertical extent of the opening on the shell, computed on each read as Eltop − Elbot in
    ''' inches. It equals Height only for an untilted duct, and it feeds Lv, the rectangular
    ''' buckling parameter and the drawing trim.
    ''' </summary>
    Public ReadOnly Property HeightShell As Units.Length
    Public Property Height As Units.Length
    Public Property Width As Units.Length
    Public Property Orientation As Units.Angular
    Public Property Tilt As Units.Angular
    Public Property Thickness As Units.Length
    Public Property Projection As Units.Length
    Public Property FlangeWidth As Units.Length
    Public Property FlangeThk As Units.Length
    ''' <summary>
    ''' When set, Height is disabled in the UI, geometry and drawing come from a ClsNozzle built by
    ''' Nozzle_Setup, and the round branches of Duct_Wt and the flange weight are used.
    ''' </summary>
    Public Property IsRound As Units.Boolean
#End Region

#Region "Design Basis"
    ''' <summary>
    ''' Choices bound to the design-basis dropdown. The checks compare Design_Basis against these
    ''' exact strings, so renaming one changes which checks run.
    ''' </summary>
    Public ReadOnly Property Design_Basis_List As IEnumerable(Of String)
        Get
            Return {"Troitsky", "Troitsky Modified", "Section Properties"}
        End Get
    End Property
    ''' <summary>
    ''' Setting the basis reruns Validate, so the custom-stiffener rule is rechecked at once.
    ''' </summary>
    Public Property Design_Basis As String
        Get
            Return _Design_Basis
        End Get
        Set(value As String)
            _Design_Basis = value
            Validate()
        End Set
    End Property
    Private _Design_Basis As String
    Public Property Design_BasisUI As UIDropDown
#End Region

#Region "Reinforcement UI"
    ''' <summary>
    ''' Caption text for the reinforcement button. Stiffener shapes are read only when IsReinf is
    ''' true; otherwise both are reported as NONE whatever shapes are stored.
    ''' </summary>
    Public ReadOnly Property Reinforcement As String
        Get
            If IsReinf = False Then Return "Vert=NONE: Circ=NONE"
            Return $"Vert={VStiff.Shape}: Circ={CStiff.Shape}"
        End Get
    End Property
    ''' <summary>
    ''' Opens the reinforcement form for this breach, then revalidates and raises a change for
    ''' Reinforcement so the button caption shows any new stiffener shapes.
    ''' </summary>
    Private Sub ReinforcementClick()
        Dim _Form As New WPFBreachReinf()
        _Form.LaunchForm(Me)
        Validate()
        RaisePropertyChanged("Reinforcement")
    End Sub
    Public Property ReinforcementUI As UIButton
#End Region

#Region "Validate and Help, Tostring"
    ''' <summary>
    ''' Entries in the order the input grid and the help page list them; Help passes this same
    ''' sequence to the help builder.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ElevUI, Width, Height, Orientation, Tilt, Thickness, Projection, FlangeWidth, FlangeThk, IsRound, Design_BasisUI, ReinforcementUI}
        End Get
    End Property
    ''' <summary>
    ''' Builds the help page as a collection of paragraphs, a dimension sketch, links and a headed
    ''' section for each design basis. It then hands the page together with UserInput to the
    ''' standard help builder under the title Breach. TOCLevel and the header alignment are passed
    ''' through unchanged.
    ''' </summary>
    Public ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional ByVal HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim Coll As New ClsOutput_Collection
            Coll.AddLineMulti("A breach is a penetration in the stack cylinder which can reduce the strength of the stack and potentially compromise the structural integrity. This form is used to enter one or more breach openings in the shell. Below is a useful sketch which illustrates many of the parameters which must be specified:")
            Coll.AddBlank()
            Coll.AddImage("breach_dimensions", 350, HorizontalAlignment.Center)
            Coll.AddBlank()
            Coll.AddLine("The user must select design basis, and those options are explained in further detail below:")
            Coll.AddBlank()
            Coll.AddLine("TROITSKY", Colors.Blue)
            Coll.AddBlank()
            Coll.AddURL("", "https://www.stack-articles.example/troitsky-breach-analysis/", "Article on Troitsky")
            Coll.AddBlank()
            Coll.AddLineMulti("This is the recommended design basis since it is conservative. This design basis largely follows the method outlined in 'Tubular Steel Structures' by M.S. Troitsky. Removing a breach cutout in a stack reduces the cylinders strength, and this method makes sure that vertical stiffeners are selected that completely replace the cross sectional area and moment of inertia that are removed with the cutout. In addition, the vertical stiffeners are designed as pinned-pinned columns that are to take the full load that would have been going through the breach section, if the cutout didn't exist.")
            Coll.AddBlank()
            Coll.AddLineMulti("Valretro deviates a little from the analysis recommended in Troitsky for the circumferential stiffeners, because we have found Troitsky to be extremely conservative and result in unrealistically large stiffening rings. Troitsky indicates that since there is a breach, all of the vertical load that would have passed through the breach region must now be carried by the circumferential stiffener and transferred to each vertical stiffener. The circumferential stiffener is treated as a fixed-fixed beam and the uniform load is applied. This leads to very large stiffeners. Our experience in looking at Finite Element Analysis is that the loads re-distribute around the opening long before the load reaches the opening. Therefore, using this method the software determines how much load the breach can handle through buckling, without any stiffening. Then it calculates the incremental load that is above the sections reduced capacity. This incremental load is then assumed to be carried by the circumferential stiffener and transferred to the vertical stiffeners.")
            Coll.AddBlank()
            Coll.AddLineMulti("In addition, since the circumferential stiffener is also intended to keep the cylinder round, we consider that the rings must replace the moment of inertia that is removed with the cutout. This is the moment of inertia that is effective in resisting ring bending in the cylinder.  ")
            Coll.AddBlank()
            Coll.AddLineMulti("The section properties of the stack are altered to consider the vertical stiffeners. The circumferential stiffeners will also serve as 'Stiffening Rings' in the analysis of the stack as well. ")
            Coll.AddBlank()
            Coll.AddLineMulti("If you have multiple nozzles, especially at the same elevation, then this is the best method to use.  If you design each breach using Troitsky, then you have basically designed the cylinder to be equal to or better than what it was before the breach was added. Although this is a good starting point, we still recommend Finite Element Analysis be performed when complicated situations are encountered.")
            Coll.AddBlank()
            Coll.AddLine("TROITSKY MODIFIED", Colors.Blue)
            Coll.AddBlank()
            Coll.AddLineMulti("Troitsky is the most conservative approach; however, we have found it to be extremely difficult to get a reasonable design using this method. For this reason, Valretro has applied our engineering judgment and modified the Troitsky method accordingly:")
            Coll.AddBlank()
            Coll.AddLineMulti("1) We don't believe that the circumferential beam needs to 'carry' the uniform load to each stiffener, and so this check is removed.")
            Coll.AddBlank()
            Coll.AddLineMulti("2) The stack has some capacity to resist buckling without any stiffeners, and so we take credit for that and only size the vertical stiffeners for the load that is in excess of the shell buckling capacity.")
            Coll.AddBlank()
            Coll.AddLineMulti("3) Troitsky recommends adding stiffeners that completely replace the area removed due to the breach. This can be conservative and somewhat counter-intuitive because making the stack thicker actually requires the stiffener to be bigger since there is more area to be replaced. Since the section properties used by ValretroStack do take into account the vertical stiffeners, then we believe that this check alone should be adequate.")
            Coll.AddBlank()
            Coll.AddLineMulti("4) Troitsky recommends adding stiffeners that completely replace the moment of inertia to replace that removed by the breach. This can be conservative and somewhat counter-intuitive because making the stack thicker actually requires the stiffener to be bigger since there is more moment of inertia to be replaced. Since the section properties used by ValretroStack do take into account the vertical stiffeners, then we believe that this check alone should be adequate.")
            Coll.AddBlank()
            Coll.AddBlank()
            Coll.AddLine("SECTION PROPERTIES", Colors.Blue)
            Coll.AddBlank()
            Coll.AddURL("", "https://www.stack-articles.example/life-is-a-breach/", "LIfe is a Breach Article")
            Coll.AddBlank()
            Coll.AddLineMulti("Prior to the Troitsky method being considered in ValretroStack, the analysis simply consisted of calculating section properties with the vertical stiffeners included. The stiffeners were only considered to be an 'area' and that area was considered in the new section properties of the section, but the exact shape being used (I-Beam, Channel, Angle, etc..) wasn't important, since the local moment of inertia of the stiffener wasn't considered. No other analysis was performed on the breach, only the section properties were revised.")
            Coll.AddBlank()
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Breach", "Breach", "", "", Coll.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    ''' <summary>
    ''' Revalidates every input and republishes its state. DisableValidation is raised first, so any
    ''' nested call to Validate during this pass returns at once, and it is lowered only at the end.
    ''' Errors are cleared and rebuilt on each pass, and ValidateParent passes the outcome upward.
    ''' </summary>
    Public Overrides Sub Validate()
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Breach"
        ' The 95 % width limit is applied only when an OD is found at this elevation and is
        ' nonzero. For a 120 in OD the width may not exceed 114 in.
        Dim StackOD = FindOD(Elevation, 0)?.Inches
        If StackOD.IsNotZero() Then Width.Inches.ValueMeets("<=", 0.95 * StackOD, "", True, False, 0.01)
        Width.Inches.ValueMeets(">", 0, "", False, False, 0.01)
        Orientation.Degrees.ValueMeets(">=", 0, "", True, False, 0.01)
        Orientation.Degrees.ValueMeets("<", 360, "", False, False, 0.01)
        Tilt.Degrees.ValueMeets("<", 90, "", True, False, 0.01)
        Projection.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        ' Flange dimensions are optional. Both may be zero, but once either exceeds the 0.0001
        ' tolerance, both must be positive.
        If FlangeWidth.IsNotZero(0.0001) Or FlangeThk.IsNotZero(0.0001) Then
            FlangeWidth.Inches.ValueMeets(">", 0, "", True, False, 0.01)
            FlangeThk.Inches.ValueMeets(">", 0, "", True, False, 0.01)
        End If

        ' Elevation is first checked against the stack and then required to be above zero.
        ValidateElevation("Elev", Elevation, Header)
        ValueMeets("Elev", Elevation, ">", 0, PublicUnits.Unit.Elevation.Flex3, Header, "", False, False, 0.01)

        Height.Inches.ValueMeets(">", 0, "", False, False, 0.01)
        ' Thickness must stay below half the width and half the height, which keeps the inner duct
        ' outline in Entities_Rect (smaller by two thicknesses) positive. It must also be at least
        ' 0.125 in.
        Thickness.Inches.ValueMeets("<", 0.5 * Width, "", True, False, 0.01)
        Thickness.Inches.ValueMeets("<", 0.5 * Height, "", False, False, 0.01)
        Thickness.Inches.ValueMeets(">", 0, "", False, False, 0.01)
        Thickness.Inches.ValueMeets(">=", 0.125, "", False, True, 0.001)

        ' Custom stiffeners are rejected under both Troitsky bases and are accepted only with
        ' Section Properties.
        If (VStiff.StiffType.In("Custom") Or CStiff.StiffType.In("Custom")) AndAlso (Design_Basis.In("Troitsky", "Troitsky Modified")) Then AddError(NameOf(Design_Basis), "Custom stiffeners can only be used with the Section Property method", Header)
        ' Flange and height entries are refreshed explicitly before the bulk refresh, because
        ' their enabled state and errors depend on other inputs such as IsRound and each other.
        RaisePropertyChanged(NameOf(FlangeWidth))
        RaisePropertyChanged(NameOf(FlangeThk))
        RaisePropertyChanged(NameOf(Height))
        IEntryHelper.RaisePropertyChangedAll(Me)
        ValidateParent()
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' One-based label from Index: Index 0 gives "Breach # 1". The constructors build the stiffener
    ''' titles from it while Index is still 0.
    ''' </summary>
    Private Function TitlePrefix() As String
        Return $"Breach # {Index + 1}"
    End Function
#End Region
#Region "Vertical and Circumferential Stiffeners"
    ''' <summary>
    ''' Vertical and circumferential stiffener definitions, each created with this breach as parent.
    ''' A Shape of "NONE" disables that stiffener in checks, drawing and weight even when IsReinf is
    ''' true.
    ''' </summary>
    Public Property VStiff As Stiffener
    Public Property CStiff As Stiffener
    ''' <summary>
    ''' Position used in titles. Analysis overwrites it with the index passed by the caller.
    ''' </summary>
    Public Property Index As Integer
    ''' <summary>
    ''' Layout distances: the gap from the opening side to the vertical stiffener, how far the
    ''' vertical stiffener runs past the opening top and bottom, and where the rings sit above and
    ''' below. InvalidInputs requires the vertical extensions to reach the rings and each gap and
    ''' ring offset to be at least 0.5 in.
    ''' </summary>
    Public Property VStiff_Dist_Beside_Opening As Units.Length
    Public Property VStiff_Ext_Above_Opening As Units.Length
    Public Property VStiff_Ext_Below_Opening As Units.Length
    Public Property CStiff_Above_Opening As Units.Length
    Public Property CStiff_Below_Opening As Units.Length
    ''' <summary>
    ''' Selects allowable stress design. It drives FScomp (0.6 for ASD, 0.9 otherwise) and is passed
    ''' to every AISC member check.
    ''' </summary>
    Public Property ASD As Units.Boolean
    ''' <summary>
    ''' Report context copied in by Analysis and read by the unity properties when they add headings
    ''' and worst-case ratios. These fields carry no meaningful value until Analysis has run.
    ''' </summary>
    Private TOCLevel, LoadNum As Integer
    Private Config As ClsConfig
    Private Prefix As String
    Private Worst_Cases As ClsWorstCase_Collection
    ''' <summary>
    ''' Stiffener titles reused as prefixes in report headings and as the worst-case label for the
    ''' vertical stiffener.
    ''' </summary>
    Private ReadOnly Property VerticalStiffDescription As String
        Get
            Return VStiff.TitlePrefix
        End Get
    End Property
    Private ReadOnly Property CircumferentialStiffDescription As String
        Get
            Return CStiff.TitlePrefix
        End Get
    End Property
    ''' <summary>
    ''' Stiffener used by the circumferential carry check. A FLAT bar is replaced by a Custom clone
    ''' whose section is built from two strips of corroded shell plus the bar, so the adjacent shell
    ''' counts in its properties; every other shape passes through unchanged. The shell strips sit
    ''' at negative x around −Tc/2, one above and one below y = 0, and the bar sits at positive x
    ''' around FlatDepth/2.
    ''' </summary>
    Private ReadOnly Property CStiffEff As Stiffener
        Get
            Select Case CStiff.Shape
                Case "FLAT"
                    Dim _CStiff = CStiff.Clone()
                    _CStiff.StiffType = "Custom"
                    Dim ClsRect As New ClsRectangle_Collection
                    ' Effective shell strip heights are capped at 8 × Tc. With Tc = 0.25 in,
                    ' CStiff_Above_Opening = 3 in and FlatThk = 0.5 in, the upper strip is 2 in
                    ' and the lower is Min(2, 3 − 0.25) = 2 in.
                    Dim ClsRect_AboveOpening As Double = 8 * Tc.Inches
                    Dim ClsRect_BelowOpening As Double = Math.Min(8 * Tc.Inches, CStiff_Above_Opening.Inches - CStiff.FlatThk.Inches / 2)
                    ClsRect.Add(New ClsRectangle("Shell Above", Tc.Inches, ClsRect_AboveOpening, -Tc.Inches / 2, ClsRect_AboveOpening / 2))
                    ClsRect.Add(New ClsRectangle("Shell Below", Tc.Inches, ClsRect_BelowOpening, -Tc.Inches / 2, -ClsRect_BelowOpening / 2))
                    ClsRect.Add(New ClsRectangle("Flat Bar", CStiff.FlatDepth.Inches, CStiff.FlatThk.Inches, CStiff.FlatDepth.Inches / 2, 0))
                    ' Analyze runs before the collection is assigned, so the custom stiffener
                    ' carries computed section properties.
                    ClsRect.Analyze()

                    _CStiff.StiffenerCustomCol.RectangleCol = ClsRect
                    Return _CStiff.With
                Case Else
                    Return CStiff
            End Select
        End Get
    End Property
    Public Property CSTiff_FullRing As Boolean
    Public Property IsReinf As Boolean
#End Region

#Region "Opening Properties"
    'Round Properties - Assumes Pinned Pinned
    Private ReadOnly Property G As Units.Force
        Get
            ' Axial load from the vertical load: V·α/(2π), which is half of V's share over the
            ' opening arc 2α. With V = 100,000 lb and α = 0.1002 rad, this gives 100,000 × 0.1002
            ' / 6.283 ≈ 1,594 lb.
            Return New Units.Force(Me, "G", $"Axial Due to {V}: {V}•{Alpha}/(2•π)", Nothing, PublicConst.Sign.Signed, "G") With {.SetDefaultValue = Units.Force.From.Pounds(V.Pounds * Alpha.Radians / (2 * Math.PI)), .SetDefaultKipKN = True}
        End Get
    End Property
    Private ReadOnly Property Dm As Units.Length
        Get
            Return Breach_Statics.Dm.MoveTo(Me, "Dm")
        End Get
    End Property
    Private ReadOnly Property Pw As Units.Force
        Get
            ' Axial load from the overturning moment: M·α/(0.5·π·Dm), with Dm from the statics
            ' helper. With M = 1,000,000 lb-in, α = 0.1002 rad and Dm = 120 in, this gives
            ' 1,000,000 × 0.1002 / 188.5 ≈ 531 lb.
            Return New Units.Force(Me, Html.Subscript("P", "w"), $"Axial Due to {M}: {M}•{Alpha}/(0.5•π*{Dm})", Nothing, PublicConst.Sign.Signed, "Pw") With {.SetDefaultValue = Units.Force.From.Pounds(M.PoundInch * Alpha.Radians / (0.5 * Math.PI * Dm.Inches)), .SetDefaultKipKN = True}
        End Get
    End Property
    Private ReadOnly Property Pr As Units.Force
        Get
            ' Design axial load on a vertical stiffener: (G + Pw) scaled by
            ' VerticalStiffenerRatio. With the example loads and a ratio of 0.2, Pr = (1,594 +
            ' 531) × 0.2 ≈ 425 lb. Under Troitsky the ratio is 1, so the full 2,125 lb applies and
            ' the ratio entry is echoed before Pr.
            Dim Output As New Units.Force(Me, Html.Subscript("P", "r"), $"Axial Load ({G}+{Pw})•{VerticalStiffenerRatio}", Nothing, PublicConst.Sign.Signed, "Pr") With {.SetDefaultValue = Units.Force.From.Pounds((G.Pounds + Pw.Pounds) * VerticalStiffenerRatio.Value), .SetDefaultKipKN = True}
            If IsTroitsky() Then Output.EntriesPre = New Entries From {VerticalStiffenerRatio}
            Return Output
        End Get
    End Property
    Private ReadOnly Property d As Units.Length
        Get
            Return VStiff.D.MoveTo(Me, "d")
        End Get
    End Property
    Private ReadOnly Property dvr As Units.Length
        Get
            ' Radial stiffener depth: a copy of d kept as a separate report entry.
            Return New Units.Length(Me, Html.Subscript("d", "vr"), "Radial Stiffener Depth", Nothing, PublicConst.Sign.Signed, "dvr") With {.SetDefaultValue = d}
        End Get
    End Property
    Private ReadOnly Property Lv As Units.Length
        Get
            ' Column length for the vertical stiffener AISC check: the opening height on the shell
            ' plus both ring offsets, for example 12 + 3 + 3 = 18 in.
            Return New Units.Length(Me, Html.Subscript("L", "v"), $"Effective Length {HeightShell}+{CStiff_Above_Opening}+{CStiff_Below_Opening}", Nothing, PublicConst.Sign.Signed, "Lv") With {.SetDefaultValue = Units.Length.From.Inches(HeightShell.Inches + CStiff_Above_Opening.Inches + CStiff_Below_Opening.Inches)}
        End Get
    End Property

    ''' <summary>
    ''' Strong and weak moments taken from VerticalGetMoments for the current Pr and d; each read
    ''' recomputes the pair.
    ''' </summary>
    Private ReadOnly Property Mrs As Units.Moment
        Get
            Return VerticalGetMoments(Pr, d).Strong.MoveTo(Me, "Mrs")
        End Get
    End Property
    Private ReadOnly Property Mrw As Units.Moment
        Get
            Return VerticalGetMoments(Pr, d).Weak.MoveTo(Me, "Mrw")
        End Get
    End Property
    Private ReadOnly Property Ycv As Units.Length
        Get
            ' Centroid distance returned by VStiff for the current stack OD, relabelled for this
            ' report.
            Return VStiff.Dist_Stiff_Centroid(True, CDbl(Ds.Inches)).MoveTo(Me, "Ycv").ChangeParameter(Html.Subscript("Y", "cv"))
        End Get
    End Property
    Private ReadOnly Property Dsv As Units.Length
        Get
            ' Lever arm of the stiffener centroid: (Ds/2 + Ycv)·cos α. With Ds = 120 in, Ycv = 2
            ' in and α = 0.1002 rad, this is 62 × 0.995 ≈ 61.69 in. It is used in both the area
            ' and the inertia replacement checks.
            Return New Units.Length(Me, Html.Subscript("d", "cv"), $"Stiff Dist ({Ds}/2+{Ycv})*Cos({Alpha})", Nothing, PublicConst.Sign.Signed, "Dsv") With {.SetDefaultValue = Units.Length.From.Inches((Ds.Inches / 2 + Ycv.Inches) * ValretroFunctions.Cos(CDbl(Alpha.Radians), False))}
        End Get
    End Property
#End Region

#Region "Sizing of Reinforcement"
    Private ReadOnly Property RiserDims As RiserDims.ClsRiserDims
        Get
            ' Stack dimension tables. DsValue falls back to a 360 in OD when these are missing or
            ' have no diameters.
            Return Riser.Dims
        End Get
    End Property
#End Region
#End Region

#Region "Public Internal"
    ''' <summary>
    ''' Duct length along its centreline in feet. SolveBreachGeometry sets it and Entities_Rect uses
    ''' it as the extrusion length.
    ''' </summary>
    Public Property Projection_CtrLine As Double
    ''' <summary>
    ''' Vertical stiffener end elevations in feet. SolveBreachGeometry sets them, and
    ''' Elev_In_VStiff, List_Elev and the stiffener weight read them.
    ''' </summary>
    Public Property ELtop_Vstiff As Double
    Public Property ELbot_Vstiff As Double
    ''' <summary>
    ''' Re-entrancy flag that is true while SolveBreachGeometry runs, so the Eltop and Elbot getters
    ''' return their raw values instead of starting another solve.
    ''' </summary>
    Public Property Solving_Geometry As Boolean
    Public Property IsNozzle As Boolean    'Is this breach actually part of a Nozzle and due just to the presence of a repad
    Public Property Nozzle As ClsNozzle
#End Region

#Region "Initial-Defaults"
    ''' <summary>
    ''' Builds a breach from explicit values in inches and pounds, including a stack OD and corroded
    ''' thickness that Ds and Tc return while unit testing is active, and loads V and M. Unlike the
    ''' parameterless constructor it does not call Defaults, so orientation and flange sizes keep
    ''' the values their new entries start with.
    ''' </summary>
    Public Sub New(ByVal _Width As Double, ByVal _Height As Double, ByVal _Thickness As Double, ByVal _Projection As Double, VStiffXAbove As Double, VStiffXBelow As Double, CStiffAbove As Double, CStiffBelow As Double, ByVal _Tilt As Double, ByVal _DsInch As Double, ByVal _TcInch As Double, _VPound As Double, _MPoundInch As Double, Optional ByVal _Design_Basis As String = "Troitsky Modified", Optional _IsNozzle As Boolean = False, Optional _IsRound As Boolean = False, Optional _IsReinf As Boolean = False, Optional CStiffFullRing As Boolean = True, Optional CStiffShape As String = "NONE", Optional VStiffShape As String = "NONE")
        'Default assignments could be in initialization of property itself, but I left them here so they are together with the other defaults.
        ElevUI = New Units.Length(Me, "EL", "Elev of Breach/Stack Intersect", "Elevation where the centerline of the breach intersects the centerline of the stack. For a tilted breach this elevation may be confusing, please refer to the sketch for an illustration.", PublicConst.Sign.Signed, "ElevUI") With
            {.BaseOverride = NameOf(ElevInch), .SetDefaultFeetMeters = True}
        ' Lazy getter: a stored zero means the geometry has not been solved yet, so it solves
        ' first unless a solve is already in progress.
        Eltop = New Units.Length(Me, Html.Subscript("EL", "t"), "Elev at Breach Top", Nothing, PublicConst.Sign.Signed, "Eltop") With {.BaseOverrideGet = Function(x)
                                                                                                                                                If Eltop.NativeValue = 0 And Not Solving_Geometry Then SolveBreachGeometry()
                                                                                                                                                Return Eltop.NativeValue
                                                                                                                                            End Function, .SetDefaultFeetMeters = True}
        Elbot = New Units.Length(Me, Html.Subscript("EL", "b"), "Elev at Breach Bottom", Nothing, PublicConst.Sign.Signed, "Elbot") With {.BaseOverrideGet = Function(x)
                                                                                                                                                   If x.Elbot.nativevalue = 0 And Not x.Solving_Geometry Then SolveBreachGeometry()
                                                                                                                                                   Return x.Elbot.NativeValue
                                                                                                                                               End Function, .SetDefaultFeetMeters = True}
        ' Read as the average of the current top and bottom, for example 9.5 and 10.5 ft give 10
        ' ft.
        Elmid = New Units.Length(Me, Html.Subscript("EL", "m"), "Elev at Breach Mid Point", Nothing, PublicConst.Sign.Signed, "Elmid") With {.BaseOverrideGet = Function(x) (x.Elbot.INches + x.Eltop.Inches) / 2, .SetDefaultFeetMeters = True}
        _HeightShell = New Units.Length(Me, Html.Subscript("H", "s"), $"Height @ Shell: {Eltop}-{Elbot}", Nothing, PublicConst.Sign.Signed, "HeightShell") With {.BaseOverrideGet = Function(x As ClsBreach) x.Eltop.Inches - x.Elbot.Inches}
        ' Height is disabled for round breaches, where the width acts as the diameter.
        Height = New Units.Length(Me, Html.Subscript("H", "b"), "Breach Height", "The outside height of the ducting connected to the breach. In the case of a tilted nozzle this is not the height of the opening that penetrates the stack cylinder, it is the height of the ducting.  Please refer to the sketch for an illustration.  If the IsRound is checked, then the height is forced to be the same as the width entered, since the opening is round.", PublicConst.Sign.UnSigned, "Height") With {.SetEnable = Function(x As ClsBreach) Not x.IsRound, .Header = "Height"}
        Width = New Units.Length(Me, Html.Subscript("W", "B"), "Breach Width", "The outside width of the ducting, which will be the same as the width of the breach opening in the cylindrical shell. Refer to the sketch for an illustration. If the IsRound option is selected, then the width entry is the Outer Diameter of the nozzle. The Actual Width of the Breach should be <= 95% of the stack OD at this elevation, otherwise it creates instability in the analysis. If a full width breach is required, then the user will need to validate that is acceptable through their own experience or by use of some other method such as Finite Element Analysis.", PublicConst.Sign.UnSigned, "Width") With {.Header = "Width"}
        Orientation = New Units.Angular(Me, "Orientation", "Orientation", "The orientation of the breach centerline. This is used to allow the user to rotate around the circumference of the stack to the desired location.", PublicConst.Sign.UnSigned, "Orientation")
        Tilt = New Units.Angular(Me, "Tilt", "Tilt angle of breach", "This is the tilt of the breach, if it is a radial breach with no tilt then enter zero. The tilt is assumed to be downward, and so positive values will tilt the nozzle downward. Please refer to the sketch for an illustration.", PublicConst.Sign.UnSigned, "Tilt")
        Thickness = New Units.Length(Me, "Thickness", "Thickness", "The un-corroded thickness of the breach wall where it penetrates the stack shell. The thickness is primarily used for the 3D graphics and also for the weight calculations. The breach calculation doesn't have the capability to consider any support provided by the ducting, and so it is not used for that purpose.", PublicConst.Sign.UnSigned, "Thickness")
        Projection = New Units.Length(Me, "Projection", "Projection", "The projection from the OD of stack to the face of the breach flange (if applicable). If the nozzle is tilted then the projection is taken from the bottom chord of the breach. Refer to sketch for illustration.", PublicConst.Sign.UnSigned, "Projection")
        FlangeWidth = New Units.Length(Me, $"Flange{Environment.NewLine}Width", "Flange_Width", "The width of the flange (if applicable) from the outside of the duct to the outside of the flange. This is only used to calculate the flange weight and will not display on the graphic. If no flange is present, enter zero.", PublicConst.Sign.UnSigned, "FlangeWidth")
        FlangeThk = New Units.Length(Me, $"Flange{Environment.NewLine}Thickness", "Flange_Thickness", "The flange thickness (if applicable). This is only used to calculate the weight and will not display on the graphic. If no flange is present, then enter zero.", PublicConst.Sign.UnSigned, "FlangeThk")
        IsRound = New Units.Boolean(Me, "Is" & Environment.NewLine & "Round", "Is The Breach Round", "If the breach is actually round then check this option. It will graphically show a round nozzle; however, the calculations are basically performed as if it were a square opening with the height and width the same as the diameter. When the IsRound option is checked, the user then can only specify the Width which is effectively the Outer Diameter of the nozzle and the Height is forced to be the same.", "IsRound")
        Design_BasisUI = New UIDropDown(Me, NameOf(Design_Basis), "Design Basis", "Select the design basis for the analysis. Refer to the help for more detail on the options.", "Design_BasisUI") With {.BindItemSource = "Design_Basis_List"}
        ReinforcementUI = New UIButton(Me, NameOf(Reinforcement), "Reinforcement", "Click to select the reinforcement options for this breach.", "ReinforcementUI") With {.ClickMethod = AddressOf ReinforcementClick, .Description = "Reinforcement"}
        Index = 0
        ' Stiffeners are created after Index is set to 0, so their titles read "Breach # 1 …".
        VStiff = New Stiffener("Breach Vertical Stiffener", $"{TitlePrefix()} Vertical Stiffener", 0) With {.Parent = Me}
        CStiff = New Stiffener("Breach Circumferential Stiffener", $"{TitlePrefix()} Circumferential Stiffener", 0) With {.Parent = Me}
        VStiff_Dist_Beside_Opening = New Units.Length(Me, Html.Subscript("D", "v"), "Dist to Edge of Stiffener", Nothing, PublicConst.Sign.Signed, "VStiff_Dist_Beside_Opening")
        VStiff_Ext_Above_Opening = New Units.Length(Me, Html.Subscript("D", "va"), "Dist to Stiff Top Above Breach", Nothing, PublicConst.Sign.Signed, "VStiff_Ext_Above_Opening")
        VStiff_Ext_Below_Opening = New Units.Length(Me, Html.Subscript("D", "vb"), "Dist to Stiff Top Below Breach", Nothing, PublicConst.Sign.Signed, "VStiff_Ext_Below_Opening")
        CStiff_Above_Opening = New Units.Length(Me, Html.Subscript("D", "ca"), "Dist to Circ Stiff Above Breach", Nothing, PublicConst.Sign.Signed, "CStiff_Above_Opening")
        CStiff_Below_Opening = New Units.Length(Me, Html.Subscript("D", "cb"), "Dist to Circ Stiff Below Breach", Nothing, PublicConst.Sign.Signed, "CStiff_Below_Opening")
        Nozzle = New ClsNozzle

        V = New Units.Force(Me, "V", "Vertical Load", Nothing, PublicConst.Sign.Signed, "V") With {.SetDefaultKipKN = True}
        M = New Units.Moment(Me, "M", "*Moment due to Lateral Loads", Nothing, PublicConst.Sign.Signed, "M") With {.SetDefaultKipIn_KNcm = True}
        ' Stack OD read on demand: normally from the riser dimensions at this elevation, or the
        ' test value from the parameterized constructor while unit testing is active.
        _Ds = New Units.Length(Me, Html.Subscript("D", "s"), "Stack OD", Nothing, PublicConst.Sign.Signed, "Ds") With {.BaseOverrideGet = Function(x As ClsBreach) CDbl(If(Not GlobalInfo.UnitTestingActive, x.DsValue(), _DsTestInch))}
        ' Uncorroded thickness always comes from the stack at this elevation. The corroded
        ' thickness below switches to its test value during unit testing, like Ds.
        _Tu = New Units.Length(Me, Html.Subscript("T", "u"), "Stack Un-corroded Thickness", Nothing, PublicConst.Sign.Signed, "Tu") With {.BaseOverrideGet = Function(x As ClsBreach) FindThk(x.Elevation, False, 0).Inches.Value}
        _Tc = New Units.Length(Me, Html.Subscript("T", "c"), "Stack Corroded Thickness", Nothing, PublicConst.Sign.Signed, "Tc") With {.BaseOverrideGet = Function(x As ClsBreach) If(Not GlobalInfo.UnitTestingActive, FindThk(x.Elevation, True, 0).Inches.Value, _TcTestInch)}
        E = New Units.Stress(Me, "E", "Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, "E")
        _Ffab = New Units.Dimensionless(Me, Html.Subscript("F", "fab"), $"Fab Factor {Html.Subscript("ASCE Steel Liners")}", Nothing, PublicConst.Sign.Signed, "Ffab") With {.SetDefaultValue = Units.Dimensionless.From.All(0.2)}
        ' Classic shell buckling stress 0.6·E·Tc/R with R = Ds/2, which equals the 1.2·E·Tc/Ds in
        ' its label. With E = 29,000,000 psi, Tc = 0.25 in and Ds = 120 in, it gives 0.6 ×
        ' 29,000,000 × 0.25 / 60 = 72,500 psi.
        _Fclassic = New Units.Stress(Me, Html.Subscript("F", "cl"), $"Classic Buckling: 1.2•{E}•{Tc}/{Ds}", Nothing, PublicConst.Sign.Signed, "Fclassic") With {.BaseOverrideGet = Function(x As ClsBreach) 0.6 * x.E.PSI * x.Tc.Inches / (x.Ds.Inches / 2)}
        ' Compression factor read on demand from ASD: 0.6 when true, 0.9 otherwise.
        _FScomp = New Units.Dimensionless(Me, Html.Subscript("FS", "c"), $"Compression Safety Fac {Html.Subscript($"AISC {Ref.Sec}E")}", Nothing, PublicConst.Sign.Signed, "FScomp") With {.BaseOverrideGet = Function(x As ClsBreach) If(CBool(ASD), 0.6, 0.9)}
        ASD = New Units.Boolean(Me, "ASD", "Is Allowable Stress Design", Nothing, "ASD") With {.SetDefaultValue = Units.Boolean.From.All(True)}
        ' Statics helper with this breach as parent. Dm, R, Fmax, AllTens and the neutral-axis
        ' solve all come from it.
        _Breach_Statics = New ClsBreach_Statics With {.Parent = Me}

        'Private backing field assignments (normally the base class InitialValue would each input value, but we don't call it to limit unnecessary code re-validation)
        _DsTestInch = _DsInch
        ' Both test values are stored before any public assignment, so Ds and Tc already return
        ' them when the Elevation setter below starts validation.
        _TcTestInch = _TcInch

        'Public assignments
        Elevation = 10

        ' Inputs are written in inches and pounds regardless of the global unit system.
        Width.Inches.Value = _Width
        Height.Inches.Value = _Height
        Thickness.Inches.Value = _Thickness
        Projection.Inches.Value = _Projection
        VStiff_Ext_Above_Opening.Inches.Value = VStiffXAbove
        VStiff_Ext_Below_Opening.Inches.Value = VStiffXBelow
        CStiff_Above_Opening.Inches.Value = CStiffAbove
        CStiff_Below_Opening.Inches.Value = CStiffBelow

        ' Design_Basis is assigned through its property, which reruns Validate.
        Design_Basis = _Design_Basis
        IsNozzle = _IsNozzle
        IsRound.Value = _IsRound
        IsReinf = _IsReinf
        CSTiff_FullRing = CStiffFullRing
        CStiff.Shape = CStiffShape
        VStiff.Shape = VStiffShape

        Tilt.Degrees.Value = _Tilt
        V.Pounds.Value = _VPound
        M.PoundInch.Value = _MPoundInch
    End Sub
    'Tilt is positive in downward direction: thus, tilt angle is positive.
    Public Sub New()
        'Define UIs
        ElevUI = New Units.Length(Me, "EL", "Elev of Breach/Stack Intersect", "Elevation where the centerline of the breach intersects the centerline of the stack. For a tilted breach this elevation may be confusing, please refer to the sketch for an illustration.", PublicConst.Sign.Signed, "ElevUI") With
            {.BaseOverride = NameOf(ElevInch), .SetDefaultFeetMeters = True}
        Eltop = New Units.Length(Me, Html.Subscript("EL", "t"), "Elev at Breach Top", Nothing, PublicConst.Sign.Signed, "Eltop") With {.BaseOverrideGet = Function(x)
                                                                                                                                                If Eltop.NativeValue = 0 And Not Solving_Geometry Then SolveBreachGeometry()
                                                                                                                                                Return Eltop.NativeValue
                                                                                                                                            End Function, .SetDefaultFeetMeters = True}
        Elbot = New Units.Length(Me, Html.Subscript("EL", "b"), "Elev at Breach Bottom", Nothing, PublicConst.Sign.Signed, "Elbot") With {.BaseOverrideGet = Function(x)
                                                                                                                                                   If x.Elbot.nativevalue = 0 And Not x.Solving_Geometry Then SolveBreachGeometry()
                                                                                                                                                   Return x.Elbot.NativeValue
                                                                                                                                               End Function, .SetDefaultFeetMeters = True}
        Elmid = New Units.Length(Me, Html.Subscript("EL", "m"), "Elev at Breach Mid Point", Nothing, PublicConst.Sign.Signed, "Elmid") With {.BaseOverrideGet = Function(x) (x.Elbot.INches + x.Eltop.Inches) / 2, .SetDefaultFeetMeters = True}
        _HeightShell = New Units.Length(Me, Html.Subscript("H", "s"), $"Height @ Shell: {Eltop}-{Elbot}", Nothing, PublicConst.Sign.Signed, "HeightShell") With
            {.BaseOverrideGet = Function(x As ClsBreach) x.Eltop.Inches - x.Elbot.Inches}
        Height = New Units.Length(Me, Html.Subscript("H", "b"), "Breach Height", "The outside height of the ducting connected to the breach. In the case of a tilted nozzle this is not the height of the opening that penetrates the stack cylinder, it is the height of the ducting.  Please refer to the sketch for an illustration.  If the IsRound is checked, then the height is forced to be the same as the width entered, since the opening is round.", PublicConst.Sign.UnSigned, "Height") With
            {.SetEnable = Function(x As ClsBreach) Not x.IsRound, .Header = "Height"}
        Width = New Units.Length(Me, Html.Subscript("W", "B"), "Breach Width", "The outside width of the ducting, which will be the same as the width of the breach opening in the cylindrical shell. Refer to the sketch for an illustration. If the IsRound option is selected, then the width entry is the Outer Diameter of the nozzle. The Actual Width of the Breach should be <= 95% of the stack OD at this elevation, otherwise it creates instability in the analysis. If a full width breach is required, then the user will need to validate that is acceptable through their own experience or by use of some other method such as Finite Element Analysis.", PublicConst.Sign.UnSigned, "Width") With {.Header = "Width"}
        Orientation = New Units.Angular(Me, "Orientation", "Orientation", "The orientation of the breach centerline. This is used to allow the user to rotate around the circumference of the stack to the desired location.", PublicConst.Sign.UnSigned, "Orientation")
        Tilt = New Units.Angular(Me, "Tilt", "Tilt angle of breach", "This is the tilt of the breach, if it is a radial breach with no tilt then enter zero. The tilt is assumed to be downward, and so positive values will tilt the nozzle downward. Please refer to the sketch for an illustration.", PublicConst.Sign.UnSigned, "Tilt")
        Thickness = New Units.Length(Me, "Thickness", "Thickness", "The un-corroded thickness of the breach wall where it penetrates the stack shell. The thickness is primarily used for the 3D graphics and also for the weight calculations. The breach calculation doesn't have the capability to consider any support provided by the ducting, and so it is not used for that purpose.", PublicConst.Sign.UnSigned, "Thickness")
        Projection = New Units.Length(Me, "Projection", "Projection", "The projection from the OD of stack to the face of the breach flange (if applicable). If the nozzle is tilted then the projection is taken from the bottom chord of the breach. Refer to sketch for illustration.", PublicConst.Sign.UnSigned, "Projection")
        FlangeWidth = New Units.Length(Me, $"Flange{Environment.NewLine}Width", "Flange_Width", "The width of the flange (if applicable) from the outside of the duct to the outside of the flange. This is only used to calculate the flange weight and will not display on the graphic. If no flange is present, enter zero.", PublicConst.Sign.UnSigned, "FlangeWidth")
        FlangeThk = New Units.Length(Me, $"Flange{Environment.NewLine}Thickness", "Flange_Thickness", "The flange thickness (if applicable). This is only used to calculate the weight and will not display on the graphic. If no flange is present, then enter zero.", PublicConst.Sign.UnSigned, "FlangeThk")
        IsRound = New Units.Boolean(Me, "Is" & Environment.NewLine & "Round", "Is The Breach Round", "If the breach is actually round then check this option. It will graphically show a round nozzle; however, the calculations are basically performed as if it were a square opening with the height and width the same as the diameter. When the IsRound option is checked, the user then can only specify the Width which is effectively the Outer Diameter of the nozzle and the Height is forced to be the same.", "IsRound")
        Design_BasisUI = New UIDropDown(Me, NameOf(Design_Basis), "Design Basis", "Select the design basis for the analysis. Refer to the help for more detail on the options.", "Design_BasisUI") With {.BindItemSource = "Design_Basis_List"}
        ReinforcementUI = New UIButton(Me, NameOf(Reinforcement), "Reinforcement", "Click to select the reinforcement options for this breach.", "ReinforcementUI") With {.ClickMethod = AddressOf ReinforcementClick, .Description = "Reinforcement"}
        Index = 0
        VStiff = New Stiffener("Breach Vertical Stiffener", $"{TitlePrefix()} Vertical Stiffener", 0) With {.Parent = Me}
        CStiff = New Stiffener("Breach Circumferential Stiffener", $"{TitlePrefix()} Circumferential Stiffener", 0) With {.Parent = Me}
        VStiff_Dist_Beside_Opening = New Units.Length(Me, Html.Subscript("D", "v"), "Dist to Edge of Stiffener", Nothing, PublicConst.Sign.Signed, "VStiff_Dist_Beside_Opening")
        VStiff_Ext_Above_Opening = New Units.Length(Me, Html.Subscript("D", "va"), "Dist to Stiff Top Above Breach", Nothing, PublicConst.Sign.Signed, "VStiff_Ext_Above_Opening")
        VStiff_Ext_Below_Opening = New Units.Length(Me, Html.Subscript("D", "vb"), "Dist to Stiff Top Below Breach", Nothing, PublicConst.Sign.Signed, "VStiff_Ext_Below_Opening")
        CStiff_Above_Opening = New Units.Length(Me, Html.Subscript("D", "ca"), "Dist to Circ Stiff Above Breach", Nothing, PublicConst.Sign.Signed, "CStiff_Above_Opening")
        CStiff_Below_Opening = New Units.Length(Me, Html.Subscript("D", "cb"), "Dist to Circ Stiff Below Breach", Nothing, PublicConst.Sign.Signed, "CStiff_Below_Opening")
        Nozzle = New ClsNozzle

        V = New Units.Force(Me, "V", "Vertical Load", Nothing, PublicConst.Sign.Signed, "V") With {.SetDefaultKipKN = True}
        M = New Units.Moment(Me, "M", "*Moment due to Lateral Loads", Nothing, PublicConst.Sign.Signed, "M") With {.SetDefaultKipIn_KNcm = True}
        _Ds = New Units.Length(Me, Html.Subscript("D", "s"), "Stack OD", Nothing, PublicConst.Sign.Signed, "Ds") With {.BaseOverrideGet = Function(x As ClsBreach) CDbl(If(Not GlobalInfo.UnitTestingActive, x.DsValue(), _DsTestInch))}
        _Tu = New Units.Length(Me, Html.Subscript("T", "u"), "Stack Un-corroded Thickness", Nothing, PublicConst.Sign.Signed, "Tu") With {.BaseOverrideGet = Function(x As ClsBreach) FindThk(x.Elevation, False, 0).Inches.Value}
        _Tc = New Units.Length(Me, Html.Subscript("T", "c"), "Stack Corroded Thickness", Nothing, PublicConst.Sign.Signed, "Tc") With {.BaseOverrideGet = Function(x As ClsBreach) If(Not GlobalInfo.UnitTestingActive, FindThk(x.Elevation, True, 0).Inches.Value, _TcTestInch)}
        E = New Units.Stress(Me, "E", "Modulus of Elasticity", Nothing, PublicConst.Sign.Signed, "E")
        _Ffab = New Units.Dimensionless(Me, Html.Subscript("F", "fab"), $"Fab Factor {Html.Subscript("ASCE Steel Liners")}", Nothing, PublicConst.Sign.Signed, "Ffab") With {.SetDefaultValue = Units.Dimensionless.From.All(0.2)}
        _Fclassic = New Units.Stress(Me, Html.Subscript("F", "cl"), $"Classic Buckling: 1.2•{E}•{Tc}/{Ds}", Nothing, PublicConst.Sign.Signed, "Fclassic") With {.BaseOverrideGet = Function(x As ClsBreach) 0.6 * x.E.PSI * x.Tc.Inches / (x.Ds.Inches / 2)}
        _FScomp = New Units.Dimensionless(Me, Html.Subscript("FS", "c"), $"Compression Safety Fac {Html.Subscript($"AISC {Ref.Sec}E")}", Nothing, PublicConst.Sign.Signed, "FScomp") With {.BaseOverrideGet = Function(x As ClsBreach) If(CBool(ASD), 0.6, 0.9)}
        ASD = New Units.Boolean(Me, "ASD", "Is Allowable Stress Design", Nothing, "ASD") With {.SetDefaultValue = Units.Boolean.From.All(True)}
        _Breach_Statics = New ClsBreach_Statics With {.Parent = Me}
        ' Defaults runs last, after every entry exists, because its assignments trigger Validate,
        ' which reads most of them.
        Solving_Geometry = False
        Defaults()
        Solving_Geometry = False
    End Sub
    ''' <summary>
    ''' Loads starting inputs in English or metric sizes depending on the global unit setting.
    ''' Elevation and Design_Basis go through setters that run Validate, and DisableValidation is
    ''' cleared at the end so later edits validate normally.
    ''' </summary>
    Private Sub Defaults()
        If GlobalVars.UnitsGlobal = "ENGLISH" Then
            Elevation = 10
            Width.Inches.Value = 12
            Height.Inches.Value = 12
            Thickness.Inches.Value = 0.25
            Projection.Inches.Value = 12
            VStiff_Ext_Above_Opening.Inches.Value = 3
            VStiff_Ext_Below_Opening.Inches.Value = 3
            VStiff_Dist_Beside_Opening.Inches.Value = 3
            CStiff_Above_Opening.Inches.Value = 3
            CStiff_Below_Opening.Inches.Value = 3

        Else
            Elevation = 9.842487393414064
            Width.Millimeters.Value = 300
            Height.Millimeters.Value = 300
            Thickness.Millimeters.Value = 6
            Projection.Millimeters.Value = 300
            VStiff_Ext_Above_Opening.Millimeters.Value = 75
            VStiff_Ext_Below_Opening.Millimeters.Value = 75
            VStiff_Dist_Beside_Opening.Millimeters.Value = 75
            CStiff_Above_Opening.Millimeters.Value = 75
            CStiff_Below_Opening.Millimeters.Value = 75

        End If
        Design_Basis = "Troitsky Modified"
        IsNozzle = False
        IsRound.Value = False
        IsReinf = False
        CSTiff_FullRing = True
        CStiff.Shape = "NONE"
        VStiff.Shape = "NONE"
        Orientation.Degrees.Value = 0
        Tilt.Degrees.Value = 0
        FlangeWidth.Inches.Value = 0
        FlangeThk.Inches.Value = 0
        DisableValidation = False
    End Sub
    ''' <summary>
    ''' Clears the cached results that depend on loads, modulus or geometry, so the next read of
    ''' Alpha, Fmax, the shell buckling unity or the stiffener ratio recomputes them. Analysis calls
    ''' this before loading new values.
    ''' </summary>
    Private Sub ResetBackingFields()
        _VerticalStiffenerRatio = Nothing
        _UnityShellBuckling = Nothing
        _Alpha = Nothing
        _Fmax = Nothing
    End Sub
#End Region

#Region "Methods"

    'Public Methods
    Public Function Elev_In_Breach(ByVal Elev As Double) As Boolean
        ' Half-open membership test with a 0.01 ft tolerance: the top counts as outside and the
        ' bottom as inside, so a boundary shared by two sections belongs to one side only. With
        ' Elbot = 9.5 and Eltop = 10.5 ft, 10.5 gives False, 9.5 gives True and 10.0 gives True.
        If IsEqual(Elev, Eltop.Feet.Value, 0.01) Then
            Return False
        ElseIf IsEqual(Elev, Elbot.Feet.Value, 0.01) Then
            Return True
        Else
            Return Elev < Eltop.Feet And IsGreaterThanOrEqual(Elev, CDbl(Elbot.Feet), 0.01)
        End If
    End Function
    Public Function Elev_In_VStiff(ByVal Elev As Double) As Boolean
        ' Same half-open rule over the vertical stiffener span; always False unless the breach is
        ' reinforced and has a vertical stiffener shape.
        If IsReinf = True And VStiff.Shape <> "NONE" Then
            If IsEqual(Elev, ELtop_Vstiff, 0.01) Then
                Return False
            ElseIf IsEqual(Elev, ELbot_Vstiff, 0.01) Then
                Return True
            Else
                Return Elev < ELtop_Vstiff And Elev > ELbot_Vstiff
            End If
        Else
            Return False
        End If
    End Function
#Region "Shared Async"
#Region "Inputs"
    'Hidden Shared
    Public Property V As Units.Force
    Public Property M As Units.Moment
    ''' <summary>
    ''' Stack OD in inches at this elevation, or 360.0 when the riser has no diameter table yet, so
    ''' Ds stays readable before the stack is defined.
    ''' </summary>
    Private Function DsValue() As Object
        If RiserDims Is Nothing OrElse Not RiserDims.DiameterCol.HasItems Then Return 360.0
        Return RiserDims.FindOD(Elevation, 0).Inches.Value
    End Function
    Private _DsTestInch As Double
    Public ReadOnly Property Ds As Units.Length
    Private _TcTestInch As Double
    Public ReadOnly Property Tu As Units.Length
    Public ReadOnly Property Tc As Units.Length
    ''' <summary>
    ''' Modulus in psi, written by Analysis from its hot-modulus argument and read by Fclassic.
    ''' </summary>
    Private Property E As Units.Stress
    ''' <summary>
    ''' Fabrication reduction, fixed by default at 0.2. UnityShellBuckling uses the smaller of this
    ''' and the cutout reduction.
    ''' </summary>
    Private ReadOnly Property Ffab As Units.Dimensionless
    Private ReadOnly Property Fclassic As Units.Stress
    Private ReadOnly Property FScomp As Units.Dimensionless
#End Region
#End Region

#Region "Round Breach"
    ''' <summary>
    ''' Exact match on "Troitsky" only; "Troitsky Modified" and "Section Properties" both return
    ''' False.
    ''' </summary>
    Private Function IsTroitsky() As Boolean
        Return Design_Basis = "Troitsky"
    End Function
    ''' <summary>
    ''' Buckling capacity ratio for a rectangular cutout. It forms rbar = (W + Hs)/(4·√(R·Tc)) with
    ''' R = Ds/2 and looks it up in the X/Y table. With W = 12 in, Hs = 12 in, Ds = 120 in and Tc =
    ''' 0.25 in, √15 ≈ 3.873 and rbar = 24 / 15.49 ≈ 1.55. Any result at or below 0.01 is raised to
    ''' 0.01 with a red note, and rbar is echoed before the value.
    ''' </summary>
    Public Function Buckling_Reduction_Rectangle() As Units.Dimensionless
        Dim rbar = New Units.Dimensionless(Me, Html.Subscript("r", "bar"), "Parameter: ", Nothing, PublicConst.Sign.Signed, "Buckling_Reduction_Rectangle") With {.SetDefaultValue = Units.Dimensionless.From.All((Width.Inches + HeightShell.Inches) / (4 * ((Ds.Inches / 2 * Tc.Inches) ^ 0.5)))}
        'Reduction factor as a function of r bar shown in figure 5-23 in troitsky (Rectangular)

        Dim X As New List(Of Double)
        Dim Y As New List(Of Double)

        X.Add(0)
        Y.Add(0.6)
        X.Add(0.44)
        Y.Add(0.6)
        X.Add(1)
        Y.Add(0.33)
        X.Add(1.5)
        Y.Add(0.26)
        X.Add(2)
        Y.Add(0.24)
        X.Add(2.5)
        Y.Add(0.24)
        X.Add(3)
        Y.Add(0.24)
        X.Add(3.5)
        Y.Add(0.22)
        X.Add(4)
        Y.Add(0.22)
        X.Add(4.5)
        Y.Add(0.21)
        X.Add(5)
        Y.Add(0.2)
        X.Add(5.5)
        Y.Add(0.19)
        X.Add(6)
        Y.Add(0.18)
        X.Add(6.5)
        Y.Add(0.17)
        X.Add(7)
        Y.Add(0.16)
        X.Add(14.5)
        Y.Add(0.01)

        Dim PPcl As Double = ValretroFunctions.List_Lookup(X, Y, rbar.Value, False, True)
        Dim txt As String = Html.Subscript("P/P", "cl")

        Dim Output As New ClsOutput_Collection
        If PPcl <= 0.01 Then
            PPcl = 0.01
            Output.AddLineMulti($"The extrapolation lead to a negative value, so the {txt} value is set to 0.01.", Colors.Red)
        End If

        Return New Units.Dimensionless(Me, txt, $"Buckling Capacity Ratio {Html.Subscript(Ref.Fig & "5-23")}", Nothing, PublicConst.Sign.Signed, "Buckling_Reduction_Rectangle") With {.SetDefaultValue = Units.Dimensionless.From.All(PPcl), .EntriesPre = New Entries From {rbar}, .TwoColumns = True, .OutputPre = Output}
    End Function
    ''' <summary>
    ''' Round-cutout version with rbar = W/(2·√(R·Tc)). For W = 12 in, Ds = 120 in and Tc = 0.25 in
    ''' it is 12 / 7.746 ≈ 1.55. The same 0.01 floor and note apply. UnityShellBuckling uses only
    ''' the rectangular function, whatever IsRound is.
    ''' </summary>
    Public Function Buckling_Reduction_Round() As Units.Dimensionless
        Dim rbar = New Units.Dimensionless(Me, Html.Subscript("r", "bar"), "Parameter: ", Nothing, PublicConst.Sign.Signed, "Buckling_Reduction_Round") With {.SetDefaultValue = Units.Dimensionless.From.All(Width.Inches / (2 * ((Ds.Inches / 2 * Tc.Inches) ^ 0.5)))}
        'Reduction factor as a function of r bar shown in figure 5-25 in troitsky (Round)
        Dim X As New List(Of Double)
        Dim Y As New List(Of Double)

        X.Add(0) : Y.Add(0.6)
        X.Add(0.42) : Y.Add(0.6)
        X.Add(0.43) : Y.Add(0.49)
        X.Add(1) : Y.Add(0.385)
        X.Add(1.5) : Y.Add(0.3)
        X.Add(2) : Y.Add(0.27)
        X.Add(2.5) : Y.Add(0.26)
        X.Add(3) : Y.Add(0.26)
        X.Add(3.5) : Y.Add(0.245)
        X.Add(4) : Y.Add(0.241)
        X.Add(4.5) : Y.Add(0.232)
        X.Add(5) : Y.Add(0.22)
        X.Add(5.5) : Y.Add(0.21)
        X.Add(6) : Y.Add(0.2)
        X.Add(6.5) : Y.Add(0.19)
        X.Add(7) : Y.Add(0.185)
        X.Add(24.75) : Y.Add(0.01)

        Dim PPcl As Double = ValretroFunctions.List_Lookup(X, Y, CDbl(rbar), False, True)
        Dim txt As String = Html.Subscript("P/P", "cl")

        Dim Output As New ClsOutput_Collection
        If PPcl <= 0.01 Then
            PPcl = 0.01
            Output.AddLineMulti($"The extrapolation lead to a negative value, so the {txt} value is set to 0.01.", Colors.Red)
        End If

        Return New Units.Dimensionless(Me, txt, $"Buckling Capacity Ratio {Html.Subscript(Ref.Fig & "5-25")}", Nothing, PublicConst.Sign.Signed, "Buckling_Reduction_Round") With {.SetDefaultValue = Units.Dimensionless.From.All(PPcl), .EntriesPre = New Entries From {rbar}, .TwoColumns = True, .OutputPre = Output}
    End Function
    Private _Alpha As Units.Angular
    ''' <summary>
    ''' Opening half angle asin((W/2)/(Ds/2)) = asin(W/Ds), cached until ResetBackingFields. With W
    ''' = 12 in and Ds = 120 in, this is asin(0.1) ≈ 0.1002 rad (5.74°). Asin returns NaN for a
    ''' width above the OD; Validate's 95 % width limit keeps the argument below 1.
    ''' </summary>
    Public ReadOnly Property Alpha As Units.Angular
        Get
            If _Alpha Is Nothing Then
                _Alpha = New Units.Angular(Me, "α", $"Opening Half Angle: Sin({Width}/{Ds})", Nothing, PublicConst.Sign.Signed, "Alpha") With {.SetDefaultValue = Units.Angular.From.Radians(Math.Asin(Width.Inches * 0.5 / (Ds.Inches / 2))), .SetDefaultRadians = True}
            End If
            Return _Alpha
        End Get
    End Property
#End Region

#Region "Unity Checks"
    ''' <summary>
    ''' Runs one load case for the breach. It clears cached results and stores the loads, hot
    ''' modulus, ASD flag and report context in fields the unity properties read. It then returns
    ''' the input echo, the statics and the shell buckling unity in that order, so Fmax is read only
    ''' after Solve_Neutral_Axis has run. Any exception yields Nothing instead of a partial
    ''' collection.
    ''' </summary>
    Public Function Analysis(ByVal _TOCLevel As Integer, _Index As Integer, ByVal Mom_lb_in As Double, ByVal Ver_lb As Double, ByVal EHot_Psi As Double, ByVal AllowLocBuckling As Double, ByRef _Worst_Cases As ClsWorstCase_Collection, _LoadNum As Integer, _Config As ClsConfig, _Prefix As String, _ASD As Boolean) As ClsOutput_Collection
        Try
            ResetBackingFields()
            V.Pounds.Value = Ver_lb
            M.PoundInch.Value = Mom_lb_in

            E.PSI.Value = EHot_Psi
            ASD.Value = _ASD
            TOCLevel = _TOCLevel
            Prefix = _Prefix
            LoadNum = _LoadNum
            Config = _Config
            Worst_Cases = _Worst_Cases
            Index = _Index

            Dim Output As New ClsOutput_Collection
            Output.Add(AnalysisInputs())
            Output.Add(AnalysisBreachStatics())
            Output.Add(UnityShellBuckling)
            Return Output
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Echoes geometry for the report, with top, bottom and mid elevations shifted by the global
    ''' adjustment (Elev_Adj × 12 in) to match ElevUI. The mid elevation is listed only for a tilted
    ''' breach, because with zero tilt SolveBreachGeometry centres the opening on Elevation.
    ''' </summary>
    Private Function AnalysisInputs() As ClsOutput_Collection
        'Inputs
        Dim Coll As New ClsOutput_Collection
        Coll.AddLine("Breach Analysis based upon 'Tubular Steel Structures' by M.S. Troitsky", Colors.Maroon, HorizontalAlignment.Center)
        Coll.AddLineMulti("Analysis doesn't consider interaction with other openings.", Colors.Maroon, HorizontalAlignment.Center)

        Coll.AddBlank()

        If IsNozzle Then
            Coll.AddLineMulti("This breach opening is due to a nozzle and was automatically generated by the ValretroStack.", Colors.DarkGoldenrod)
            If VStiff.Shape <> "NONE" Then Coll.AddLineMulti("The vertical and circumferential stiffeners are simulated by treating the repad as a flat bar.", Colors.DarkGoldenrod)
            Coll.AddBlank()
        End If

        Dim InputsEntry As New Entries
        Dim EltopAdj As New Units.Length(Me, Html.Subscript("EL", "t"), "Elev at Breach Top", Nothing, PublicConst.Sign.Signed, "AnalysisInputs") With {.SetDefaultValue = Units.Length.From.Inches(CDbl(Eltop.Inches) + GlobalVars.RefElevs.Elev_Adj * 12), .SetDefaultFeetMeters = True}
        Dim ElbotAdj As New Units.Length(Me, Html.Subscript("EL", "b"), "Elev at Breach Bottom", Nothing, PublicConst.Sign.Signed, "AnalysisInputs") With {.SetDefaultValue = Units.Length.From.Inches(CDbl(Elbot.Inches) + GlobalVars.RefElevs.Elev_Adj * 12), .SetDefaultFeetMeters = True}
        Dim ElmidAdj As New Units.Length(Me, Html.Subscript("EL", "m"), "Elev at Breach Mid Point", Nothing, PublicConst.Sign.Signed, "AnalysisInputs") With {.SetDefaultValue = Units.Length.From.Inches(CDbl(Elmid.Inches) + GlobalVars.RefElevs.Elev_Adj * 12), .SetDefaultFeetMeters = True}

        InputsEntry.AddRange(New IEntry() {EltopAdj, Ds, ElevUI, Tilt, ElbotAdj, Tc})
        If Tilt.IsNotZero(0.0001) Then
            InputsEntry.Add(ElmidAdj)
            InputsEntry.AddRange(New IEntry() {Tu, HeightShell})
        Else
            InputsEntry.AddRange(New IEntry() {HeightShell, Tu})
        End If
        InputsEntry.AddRange(New IEntry() {Width, Height})
        Coll.AddEntries2Col(InputsEntry)
        Coll.AddBlank()
        Return Coll
    End Function
    Public ReadOnly Property Breach_Statics As ClsBreach_Statics
    Private _Fmax As Units.Stress
    Private ReadOnly Property Fmax As Units.Stress
        Get
            ' Maximum stress from the statics helper at YbarCenterLine, cached until the next
            ' reset.
            If _Fmax Is Nothing Then _Fmax = Breach_Statics.Fmax(Breach_Statics.YbarCenterLine).MoveTo(Me, "Fmax")
            Return _Fmax
        End Get
    End Property
    ''' <summary>
    ''' Echoes V and M and appends the neutral-axis solution. Analysis runs this before
    ''' UnityShellBuckling reads Fmax from the same helper.
    ''' </summary>
    Private Function AnalysisBreachStatics() As ClsOutput_Collection
        Dim Output As New ClsOutput_Collection
        Output.AddLine("Loads Acting @ Breach (Take worst of loads at Top, Mid and Bot of Breach):", Colors.Blue)
        Output.AddLine("* Moment is for a perfect cylinder and won't match stress summary if eccentric moments are included.", , HorizontalAlignment.Left, 12, General.HTMLFontStyle.Italic)
        Output.AddEntries2Col(V, M)
        Output.Add(Breach_Statics.Solve_Neutral_Axis())
        Return Output
    End Function
    Private _UnityShellBuckling As Units.Unity
    ''' <summary>
    ''' Shell buckling unity Fmax / Fab, where Fab = Min(cutout reduction, Ffab) × Fclassic ×
    ''' FScomp. With a reduction of 0.2, Fclassic = 72,500 psi and FScomp = 0.6, Fab = 8,700 psi, so
    ''' Fmax = 10,000 psi gives 1.149. When the statics report the section all in tension, the ratio
    ''' is 0. The result is cached, and it decides whether the stiffener checks run.
    ''' </summary>
    Private ReadOnly Property UnityShellBuckling As Units.Unity
        Get
            If _UnityShellBuckling Is Nothing Then
                Dim Rectangle = Buckling_Reduction_Rectangle()
                Dim Red = New Units.Dimensionless(Me, Html.Subscript("F", "red"), $"Reduction Fac: Min({Rectangle},{Ffab})", Nothing, PublicConst.Sign.Signed, "UnityShellBuckling") With {.SetDefaultValue = Units.Dimensionless.From.Places3(Math.Min(Rectangle.Value, Ffab.Value)), .SetDefaultPlaces3 = True}
                Dim FAllow = New Units.Stress(Me, Html.Subscript("F", "ab"), $"Allow Buckling: {Red}•{Fclassic}•{FScomp}", Nothing, PublicConst.Sign.Signed, "UnityShellBuckling") With {.SetDefaultValue = Units.Stress.From.PSI(Red.Value * Fclassic.PSI * FScomp.Value)}
                Dim Output As New ClsOutput_Collection
                ' The field is assigned before the stiffener checks below. Those checks reach
                ' VerticalStiffenerRatio, which reads UnityShellBuckling again and so gets this
                ' cached object, already holding its value, instead of recursing without end.
                _UnityShellBuckling = New Units.Unity(Me, Html.Subscript("UR", "sb"), "Unity Cyl Buckling", Nothing, PublicConst.Sign.Signed, "UnityShellBuckling") With {.TwoColumns = True}
                If Breach_Statics.AllTens Then
                    _UnityShellBuckling.Value = 0
                    _UnityShellBuckling.Description &= ": No Compression"
                Else
                    _UnityShellBuckling.Value = Fmax.PSI / FAllow.PSI
                    _UnityShellBuckling.Description &= $": {Fmax}/{FAllow}"
                    _UnityShellBuckling.EntriesPre.Add(New IEntry() {Rectangle, Ffab, Red, FScomp, Fclassic, FAllow})
                End If
                Dim R1 As String
                ' The heading shows PASS for a reinforced breach, because the stiffener checks
                ' decide its adequacy instead of this ratio.
                If IsReinf = False Then R1 = _UnityShellBuckling.Result Else R1 = "PASS"
                Output.AddHdr(TOCLevel + 1, $"{Prefix} Cyl Buckling Capacity".TrimStart, $"{Prefix} Cylinder Buckling Capacity:".TrimStart, "", R1)
                If Not Breach_Statics.AllTens() Then
                    Dim FigRef = If(IsNozzle, $"{Ref.Fig}5-24", $"{Ref.Fig}5-23")
                    Output.AddLineMulti($"This evaluates the reduced buckling capacity of the cylinder, accounting for the weakening effect of the breach cutout. The reduction factor ""{Rectangle}"" is based on Troitsky {FigRef} (Effect of Rectangular Cutout on Cylindrical Buckling Capacity). Additionally, fabrication and erection imperfections are considered with ""{Ffab}"", sourced from ""ASCE Steel Chimney Liners"". The allowable reduced buckling stress ""{FAllow}"" is determined using the lesser of these factors: ""{Red}"".", Colors.Goldenrod, HorizontalAlignment.Left, , General.HTMLFontStyle.Italic)
                End If
                _UnityShellBuckling.EntriesPre.AddRange(New IEntry() {Fmax})
                _UnityShellBuckling.OutputPre = Output

                ' Three outcomes. A pass is recorded and the stiffener checks are skipped. A
                ' failure on a reinforced breach is recorded, runs the vertical and
                ' circumferential checks into OutputPost, and is then overridden to PASS. Anything
                ' else, including a failure without reinforcement, is only recorded.
                If _UnityShellBuckling.Result.IsPass Then
                    ' If Worst_Cases is Nothing, no ratio is recorded. Config is read without a
                    ' check, so Analysis must have supplied one.
                    Worst_Cases?.AddRatio("Cylinder Buckling Capacity w/ Breach", CDbl(_UnityShellBuckling), 1, LoadNum, Config.IsHot, Config.Corroded, CInt(Config.Direction), 0, False, "", Nothing, Nothing)
                    With _UnityShellBuckling.OutputPost
                        .AddBlank()
                        .AddLine("The cylinder has the capacity to resist the loads,  no further reinforcement checks will be performed.", Colors.Green)
                    End With
                ElseIf _UnityShellBuckling.Result.IsFail AndAlso IsReinf Then
                    Worst_Cases?.AddRatio("Cylinder Buckling Capacity w/ Breach", _UnityShellBuckling.Value, 1, LoadNum, Config.IsHot, Config.Corroded, CInt(Config.Direction), 0, True, "", Nothing, Nothing)
                    With _UnityShellBuckling.OutputPost
                        .AddBlank()
                        .AddLineMulti($"The {_UnityShellBuckling} indicates failure, but since the opening is reinforced, we will disregard it and instead evaluate the stiffeners to ensure they adequately reinforce the opening.", Colors.Green)
                        .AddBlank()
                        Dim VStiffUR = UnityVerticalStiffener(_UnityShellBuckling)
                        .Add(VStiffUR)
                        .Add(UnityCircumferentialStiffener(_UnityShellBuckling))
                    End With
                    _UnityShellBuckling.ResultOverride = "PASS" 'Giving this a PASS because we evaluate the reinforcement instead to see if they pass, so no need to report a failure message
                Else
                    Worst_Cases?.AddRatio("Cylinder Buckling Capacity w/ Breach", CDbl(_UnityShellBuckling), 1, LoadNum, Config.IsHot, Config.Corroded, CInt(Config.Direction), 0, False, "", Nothing, Nothing)
                End If
                _UnityShellBuckling.OutputPost.AddBlank()
            End If
            Return _UnityShellBuckling
        End Get
    End Property
    Private _VerticalStiffenerRatio As Units.Dimensionless
    ''' <summary>
    ''' Share of the opening load given to the stiffeners: 1 − 1/UR when the shell unity UR is at
    ''' least 1 (capped at 1), otherwise 0. UR = 1.25 gives 0.2, so the stiffeners take only the
    ''' load beyond the shell's reduced capacity; UR = 0.8 gives 0. Under Troitsky the value is
    ''' forced to 1, and the description says so.
    ''' </summary>
    Private ReadOnly Property VerticalStiffenerRatio As Units.Dimensionless
        Get
            If _VerticalStiffenerRatio Is Nothing Then
                _VerticalStiffenerRatio = New Units.Dimensionless(Me, Html.Subscript("R", "ver"), $"Load Ratio on Stiff: 1-1/{UnityShellBuckling}≤1", Nothing, PublicConst.Sign.Signed, "VerticalStiffenerRatio") With {.SetDefaultValue = Units.Dimensionless.From.All(If(UnityShellBuckling.Value >= 1, Math.Min(1, 1 - 1 / UnityShellBuckling.Value), 0))}
                If IsTroitsky() Then
                    _VerticalStiffenerRatio.Value = 1 '' For TROITSKY Method
                    _VerticalStiffenerRatio.Description = "For Troitsky Method Use 1.0"
                End If
            End If
            Return _VerticalStiffenerRatio
        End Get
    End Property
#Region "Vertical Stiffener"
    ''' <summary>
    ''' Checks the vertical stiffeners only for a reinforced, non-nozzle breach whose shell unity
    ''' exceeds 1; otherwise it returns an empty unity and records nothing. Troitsky reports the
    ''' maximum of area replacement, inertia replacement and the AISC combined check. Other bases
    ''' report only the AISC check when the shell result is a failure, and use the bare AISC unity
    ''' otherwise. Worst_Cases is used here without a null check.
    ''' </summary>
    Private Function UnityVerticalStiffener(ByVal UR_sb As Units.Unity) As Units.Unity
        Dim Unity As New Units.Unity(Me, Html.Subscript("UR", "max"), "Unity Ratio Max", Nothing, PublicConst.Sign.Signed, "UnityVerticalStiffener")
        If IsReinf = True And IsNozzle = False AndAlso UR_sb.Value > 1 Then
            Dim URa = UnityAreaReplacement()
            Dim URi = UnityMomOfInertia()
            Dim URaisc = UnityVerticalAISC(VerticalStiffDescription)
            If IsTroitsky() Then
                Unity = New Units.Unity(Me, Html.Subscript("UR", "max"), $"Maximum Unity Ratio: Max({URa}, {URi}, {URaisc})", Nothing, PublicConst.Sign.Signed, "UnityVerticalStiffener") With {.SetDefaultValue = Units.Unity.From.All({URa.Value, URi.Value, URaisc.Value}.Max)}
                With Unity.OutputPre
                    .AddHdr(TOCLevel + 1, $"{Prefix} Ver Stiff Axial & Bending", $"{Prefix} {VerticalStiffDescription}: Check Combined Axial & Bending:", "", Unity.Result)
                    .AddLineMulti("The section properties for the stack have been modified in the breach region to consider the addition of the vertical stiffeners. The stack stresses and dynamic behavior will all take these modified section properties into account in those analysis.", Colors.Goldenrod, HorizontalAlignment.Left, , General.HTMLFontStyle.Italic)
                    .AddBlank()
                    .Add(InputEchoVerticalStiffener)
                    .Add(VerticalStiffenerLoads)
                    .Add(URa)
                    .Add(URi)
                    .Add(URaisc)
                    .AddBlank()
                    .AddLine($"{Prefix} {VerticalStiffDescription}: Maximum Unity Ratio", Colors.Blue)
                End With
            ElseIf Not IsTroitsky() AndAlso UR_sb.Result.IsFail Then
                Unity = New Units.Unity(Me, Html.Subscript("UR", "max"), $"Maximum Unity Ratio: {URaisc}", Nothing, PublicConst.Sign.Signed, "UnityVerticalStiffener") With {.SetDefaultValue = Units.Unity.From.All(URaisc.Value)}
                With Unity.OutputPre
                    .AddHdr(TOCLevel + 1, $"{Prefix} Ver Stiff Axial & Bending", $"{Prefix} {VerticalStiffDescription}: Check Combined Axial & Bending:", "", Unity.Result)
                    .AddLineMulti("The section properties for the stack have been modified in the breach region to consider the addition of the vertical stiffeners. The stack stresses and dynamic behavior will all take these modified section properties into account in those analysis.", Colors.Goldenrod, HorizontalAlignment.Left, , General.HTMLFontStyle.Italic)
                    .AddBlank()
                    .Add(InputEchoVerticalStiffener)
                    .Add(VerticalStiffenerLoads)
                    .Add(URaisc)
                    .AddBlank()
                    .AddLine($"{Prefix} {VerticalStiffDescription}: Maximum Unity Ratio", Colors.Blue)
                End With
            Else
                Unity = URaisc
            End If
            Unity.OutputPost.AddBlank()
            Worst_Cases.AddRatio(VerticalStiffDescription, Unity.Value, 1, LoadNum, False, False, 0, URaisc.Value, False, "", Nothing, Nothing)
        End If
        Return Unity
    End Function
    ''' <summary>
    ''' Turns the eccentric axial load into one moment, Mr = Pr·d/2, and assigns it to an axis by
    ''' stiffener shape and orientation. Strong-direction I-beams and channels, the listed long-leg
    ''' or equal angles, and tees bend about the strong axis; flats and all other orientations bend
    ''' about the weak axis. Pr = 425 lb and d = 4 in give 850 lb-in. Unlisted shapes such as NONE
    ''' leave both moments unset.
    ''' </summary>
    Private Function VerticalGetMoments(ByVal Pr As Units.Force, ByVal d As Units.Length) As (Strong As Units.Moment, Weak As Units.Moment)
        Dim Mr As New Units.Moment(Me, Html.Subscript("M", "r"), $"{Pr}•({d}/2)", Nothing, PublicConst.Sign.Signed, "VerticalGetMoments") With {.SetDefaultValue = Units.Moment.From.PoundInch(Pr.Pounds * (d.Inches / 2))}
        Dim Mrs As New Units.Moment(Me, Html.Subscript("M", "rs"), "Strong Axis Moment", Nothing, PublicConst.Sign.Signed, "VerticalGetMoments") With {.SetDefaultKipIn_KNcm = True}
        Dim Mrw As New Units.Moment(Me, Html.Subscript("M", "rw"), "Weak Axis Moment", Nothing, PublicConst.Sign.Signed, "VerticalGetMoments") With {.SetDefaultKipIn_KNcm = True}
        Select Case VStiff.Shape
            Case "IBEAM"
                Select Case VStiff.Config
                    Case "IBeam Strong Direction"
                        Mrs.PoundInch.Value = Mr.PoundInch
                        Mrs.Description &= $": {Mr.Description}"
                    Case Else 'IBeam weak direction
                        Mrw.PoundInch.Value = Mr.PoundInch
                        Mrw.Description &= $": {Mr.Description}"
                End Select
            Case "CHANNEL"
                Select Case VStiff.Config
                    Case "Channel in Strong Direction"
                        Mrs.PoundInch.Value = Mr.PoundInch
                        Mrs.Description &= $": {Mr.Description}"
                    Case Else 'Channel in weak direction
                        Mrw.PoundInch.Value = Mr.PoundInch
                        Mrw.Description &= $": {Mr.Description}"
                End Select
            Case "ANGLE"
                Select Case VStiff.Config
                    Case "Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Long Leg Outward", "Equal Angle w/ Leg Inward", "Equal Angle w/ Leg Outward"
                        Mrs.PoundInch.Value = Mr.PoundInch
                        Mrs.Description &= $": {Mr.Description}"
                    Case Else 'All Other Angles w/ Short Leg
                        Mrw.PoundInch.Value = Mr.PoundInch
                        Mrw.Description &= $": {Mr.Description}"
                End Select
            Case "FLAT"
                Mrw.PoundInch.Value = Mr.PoundInch
                Mrw.Description &= $": {Mr.Description}"
            Case "TEE"
                Mrs.PoundInch.Value = Mr.PoundInch
                Mrs.Description &= $": {Mr.Description}"
        End Select
        Return (Mrs, Mrw)
    End Function
    ''' <summary>
    ''' Echoes the stiffener definition, then the layout distances and the derived Ycv, Dsv, d, dvr
    ''' and Lv; reading these runs their computations.
    ''' </summary>
    Private Function InputEchoVerticalStiffener() As ClsOutput_Collection
        Dim Coll As New ClsOutput_Collection
        Coll.Add(VStiff.InputEcho(-1, True))
        Coll.AddEntries2Col(VStiff_Dist_Beside_Opening, VStiff_Ext_Above_Opening, VStiff_Ext_Below_Opening, CStiff_Above_Opening, CStiff_Below_Opening, Ycv, Dsv, d, dvr, Lv)
        Coll.AddBlank()
        Return Coll
    End Function
    Private Function InputEchoCircumferentialStiffener() As ClsOutput_Collection
        Dim Coll As New ClsOutput_Collection
        Coll.Add(CStiff.InputEcho(-1, True))
        Coll.AddEntries2Col(VStiff_Dist_Beside_Opening, VStiff_Ext_Above_Opening, VStiff_Ext_Below_Opening, CStiff_Above_Opening, CStiff_Below_Opening)
        Coll.AddBlank()
        Return Coll
    End Function
    ''' <summary>
    ''' Troitsky area replacement: the required area Tu·(Ds/2)²·sin α / Dsv is compared with the
    ''' stiffener area. With Tu = 0.25 in, Ds = 120 in, α = 0.1002 rad and Dsv = 61.69 in, it gives
    ''' 0.25 × 3,600 × 0.1 / 61.69 ≈ 1.459 in², so a 2 in² stiffener scores 0.729.
    ''' </summary>
    Private Function UnityAreaReplacement() As Units.Unity
        Dim Area As New Units.Area(Me, Html.Subscript("A", "sr"), $"Reqd Area: {Tu}•({Ds}/2){String.Empty.Squared()}•Sin({Alpha})/{Ds}", Nothing, PublicConst.Sign.Signed, "UnityAreaReplacement") With {.SetDefaultValue = Units.Area.From.SquareInches(Tu.Inches * (Ds.Inches / 2) ^ 2 * ValretroFunctions.Sin(CDbl(Alpha.Radians), False) / Dsv.Inches)}
        Dim Unity = (New Units.Unity(Me, Html.Subscript("UR", "A"), $"Unity Ratio of Area:  {Area}/{VStiff.A}", Nothing, PublicConst.Sign.Signed, "UnityAreaReplacement") With {.SetDefaultValue = Units.Unity.From.Places3(Area.SquareInches / VStiff.A.SquareInches), .EntriesPre = New Entries From {Alpha, Area, PublicConst.Blank()}, .TwoColumns = True})
        Dim Output As New ClsOutput_Collection
        Output.AddLine($"{Prefix} {VerticalStiffDescription}: Troitsky Complete Breach Area Replacement:", Colors.Blue)
        Output.AddLine("Vertical Stiffeners must fully replace area of cylinder that is removed by opening", Colors.Goldenrod)
        Unity.OutputPre = Output.With
        Unity.OutputPost.AddBlank()
        Return Unity
    End Function
    ''' <summary>
    ''' Compares half the shell inertia lost to the opening with the stiffener's inertia about the
    ''' section axis. The stiffener's own Ix and Iy are rotated by α, and A·Dsv² is added by the
    ''' parallel-axis rule. The unity Ireq/Iv_tot falls as the stiffener grows. Elsewhere in this
    ''' class, the vertical stiffener is drawn and weighed as a mirrored pair.
    ''' </summary>
    Private Function UnityMomOfInertia() As Units.Unity
        Dim R As Units.Length = Breach_Statics.R
        Dim Ix As Units.MomOfInertia = VStiff.Ix
        Dim Iy As Units.MomOfInertia = VStiff.Iy
        Dim A As Units.Area = VStiff.A
        ' With R = 60 in, α = 0.1002 rad and Tu = 0.25 in, Irmv = 216,000 × (0.1002 + 0.0995) ×
        ' 0.25 ≈ 10,782 in⁴, so Ireq ≈ 5,391 in⁴.
        Dim Irmv = New Units.MomOfInertia(Me, Html.Subscript("I", "rmv"), $"I Removed: {R.Cubed()}•({Alpha}+Sin(2•{Alpha})/2)•{Tu}", Nothing, PublicConst.Sign.Signed, "UnityMomOfInertia") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(R ^ 3 * (Alpha.Radians + ValretroFunctions.Sin(2 * Alpha.Radians, False) / 2) * Tu.Inches), .SetDefaultInCmPrecise = True}
        'Iv_rot = Total moment of inertia of the rotated shell/stiffener combo about tha z-axis
        Dim Iv_rot = New Units.MomOfInertia(Me, Html.Subscript("I", "vRot"), $"{Ix}•Sin({Alpha}){String.Empty.Squared()}+{Iy}•Cos({Alpha}){String.Empty.Squared()}", Nothing, PublicConst.Sign.Signed, "UnityMomOfInertia") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Ix.InchesToFourth * ValretroFunctions.Sin(CDbl(Alpha.Radians), False) ^ 2 + Iy.InchesToFourth * ValretroFunctions.Cos(CDbl(Alpha.Radians), False) ^ 2), .SetDefaultInCmPrecise = True}
        ' The transfer term dominates: A = 2 in² at Dsv = 61.69 in alone adds 2 × 3,806 ≈ 7,611
        ' in⁴.
        Dim Iv_tot = New Units.MomOfInertia(Me, Html.Subscript("I", "vTot"), $"I Actual: {Iv_rot}+{A}•{Dsv.Squared()}", Nothing, PublicConst.Sign.Signed, "UnityMomOfInertia") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Iv_rot.InchesToFourth + A.SquareInches * Dsv.Inches ^ 2), .SetDefaultInCmPrecise = True}
        Dim Ireq = New Units.MomOfInertia(Me, Html.Subscript("I", "req"), $"I Req'd: {Irmv}/2", Nothing, PublicConst.Sign.Signed, "UnityMomOfInertia") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Irmv.InchesToFourth / 2), .SetDefaultInCmPrecise = True}
        Dim Unity = (New Units.Unity(Me, Html.Subscript("UR", "I"), $"Unity Ratio of I: {Ireq}/{Iv_tot}", Nothing, PublicConst.Sign.Signed, "UnityMomOfInertia") With {.SetDefaultValue = Units.Unity.From.All(Ireq.InchesToFourth / Iv_tot.InchesToFourth), .EntriesPre = New Entries From {Irmv, Iv_rot, Iv_tot, Ireq, PublicConst.Blank()}, .TwoColumns = True})
        Dim Output As New ClsOutput_Collection
        Output.AddLine($"{Prefix} {VerticalStiffDescription}: Troitsky Complete Breach Moment of Inertia Replacement:", Colors.Blue)
        Output.AddLine("Vertical Stiffeners must fully replace Moment of Inerta of cylinder that is removed by opening", Colors.Goldenrod)
        Unity.OutputPre = Output.With
        Unity.OutputPost.AddBlank()
        Return Unity
    End Function
    ''' <summary>
    ''' Runs the AISC combined axial and bending check on the vertical stiffener, with length Lv
    ''' about both axes, Pr, Mrs, Mrw and the ASD flag. The label joins the report prefix and the
    ''' stiffener title.
    ''' </summary>
    Private Function UnityVerticalAISC(ByVal Prefix1 As String) As Units.Unity
        'M.S. Troitsky Discusses this approach greater in May/June 2020 ICDD Newsletter, page 4, Issue 32 on Breaches
        'It doesn't appear he suggests the vertical stiffener interaction equation, but this was done in preliminary versions of ValretroStack and was left in as another option for the user.
        Dim VAISC As New ClsMembAISC(VStiff, 1, CDbl(Lv.Inches), CDbl(Lv.Inches))
        Return VAISC.H1($"{Prefix} {Prefix1}", CDbl(Pr.Pounds), CDbl(Mrs.PoundInch), CDbl(Mrw.PoundInch), CBool(ASD))
    End Function
    ''' <summary>
    ''' Echoes the load chain G, Dm, Pw and Pr and the resulting moments, in the order they are
    ''' derived.
    ''' </summary>
    Private Function VerticalStiffenerLoads() As ClsOutput_Collection
        'Return Pr and Mr
        Dim Output As New ClsOutput_Collection
        Output.AddLine($"{Prefix} Vertical Stiffener: Loads Applied", Colors.Blue)
        Output.AddEntries2Col(G, Dm, Pw, Pr, Mrs, Mrw)
        Output.AddBlank()
        Return Output.With
    End Function
#End Region
#Region "Circumferential Stiffener"
    ''' <summary>
    ''' Combines the carry and ring-bending checks. It returns Nothing when neither applies;
    ''' otherwise it returns the larger ratio, or the only one, under a heading with the input echo
    ''' and each check beneath. It records the result in Worst_Cases as Circum Stiff.
    ''' </summary>
    Private Function UnityCircumferentialStiffener(ByVal UR_sb As Units.Unity) As Units.Unity
        Dim URcarry = UnityCircumferentialCarry(UR_sb)
        Dim URring = UnityCircumferentialRingBend()
        If URcarry Is Nothing AndAlso URring Is Nothing Then Return Nothing
        Dim URmax As Units.Unity
        If URcarry IsNot Nothing AndAlso URring IsNot Nothing Then
            URmax = New Units.Unity(Me, Html.Subscript("UR", "max"), $"Max Unity Ratio: Max({URcarry}, {URring})", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialStiffener") With {.SetDefaultValue = Units.Unity.From.All(Math.Max(URcarry.Value, URring.Value)), .TwoColumns = True}
        ElseIf URcarry IsNot Nothing Then
            URmax = New Units.Unity(Me, Html.Subscript("UR", "max"), $"Max Unity Ratio: {URcarry}", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialStiffener") With {.SetDefaultValue = Units.Unity.From.All(URcarry.Value), .TwoColumns = True}
        Else
            URmax = New Units.Unity(Me, Html.Subscript("UR", "max"), $"Max Unity Ratio: {URring}", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialStiffener") With {.SetDefaultValue = Units.Unity.From.All(URring.Value), .TwoColumns = True}
        End If
        With URmax.OutputPre
            .AddHdr(TOCLevel + 1, $"{Prefix} Circum Stiff Stress Checks", $"{Prefix} {CircumferentialStiffDescription}: Stress Checks:", "", URmax.Result)
            .AddBlank()
            .Add(InputEchoCircumferentialStiffener)
            If URcarry IsNot Nothing Then .Add(URcarry)
            If URring IsNot Nothing Then .Add(URring)
            If URcarry IsNot Nothing Or URring IsNot Nothing Then .AddLine($"{Prefix} {CircumferentialStiffDescription}: Maximum Unity Stress Ratio", Colors.Blue)
        End With
        Worst_Cases?.AddRatio("Circum Stiff", URmax.Value, 1, LoadNum, Config.IsHot, Config.Corroded, CInt(Config.Direction), 0, False, "", Nothing, Nothing)
        URmax.OutputPost.AddBlank()
        Return URmax
    End Function
    ''' <summary>
    ''' Runs only for a reinforced, non-nozzle breach with a ring shape under the plain Troitsky
    ''' basis. When the shell unity exceeds 1, the ring is checked as a fixed-ended girder spanning
    ''' the opening and both stiffener gaps, carrying the ratio-scaled uniform load, with CStiffEff
    ''' supplying the section for the AISC routine. Otherwise only an explanatory note is returned.
    ''' </summary>
    Private Function UnityCircumferentialCarry(ByVal UR_sb As Units.Unity) As Units.Unity
        If IsReinf = True And CStiffEff.Shape <> "NONE" And Not IsNozzle And Design_Basis = "Troitsky" Then
            Dim Unity As New Units.Unity(Me, "UR", "Unity Ratio Circ Stiff Carry", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry")
            If UR_sb.Value > 1 Then
                ' Uniform load per inch of circumference: G/(π·Ds) + M/(π·Ds²/4). With G = 1,594
                ' lb, M = 1,000,000 lb-in and Ds = 120 in, this gives 4.23 + 88.42 ≈ 92.65 lb/in.
                Dim w = New Units.UniformForce(Me, "w", $"Uniform Ld: {G}/(π•{Ds})+{M}/(π•{Ds.Squared()}/4)", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry") With {.SetDefaultValue = Units.UniformForce.From.PoundPerInch(G.Pounds / (Math.PI * Ds.Inches) + M.PoundInch / (Math.PI * Ds.Inches ^ 2 / 4)), .SetDefaultKipPerInch_KNPerMillimeter = True}
                Dim w1 = New Units.UniformForce(Me, Html.Subscript("w", "1"), $"Load carried by Stiff: {w}•{VerticalStiffenerRatio}", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry") With {.SetDefaultValue = Units.UniformForce.From.PoundPerInch(w.PoundPerInch * VerticalStiffenerRatio.Value), .SetDefaultKipPerInch_KNPerMillimeter = True}
                ' Span = Ds·α (the full arc 2·R·α) plus the gap to each vertical stiffener: 120 ×
                ' 0.1002 + 2 × 3 ≈ 18.02 in. Mg = w1·Lg²/12 is the fixed-end moment of a uniformly
                ' loaded beam; with w1 = 92.65 lb/in it gives about 2,507 lb-in.
                Dim Lg = New Units.Length(Me, Html.Subscript("L", "g"), $"Girder Length: {Ds}•{Alpha}+2•{VStiff_Dist_Beside_Opening}", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry") With {.SetDefaultValue = Units.Length.From.Inches(Ds.Inches * Alpha.Radians + 2 * VStiff_Dist_Beside_Opening.Inches)}
                Dim Mg = New Units.Moment(Me, Html.Subscript("M", "g"), $"{w1}•{Lg.Squared()}/12", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry") With {.SetDefaultValue = Units.Moment.From.PoundInch(w1.PoundPerInch * Lg.Inches ^ 2 / 12), .SetDefaultKipIn_KNcm = True}
                Dim Mrscw As (Strong As Units.Moment, Weak As Units.Moment) = CircumferentialGetMoments(Mg)

                Dim Pr = New Units.Force(Me, Html.Subscript("P", "r"), "Axial Force", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialCarry")
                Dim CAISC = New ClsMembAISC(CStiffEff, 1, CDbl(Lg.Inches), CDbl(Lg.Inches))
                Unity = CAISC.H1($"{Prefix} {CircumferentialStiffDescription}", CDbl(Pr.Pounds), CDbl(Mrscw.Strong.PoundInch), CDbl(Mrscw.Weak.PoundInch), CBool(ASD))

                Dim OutputArea As New ClsOutput_Collection
                OutputArea.AddLine($"{Prefix} {CircumferentialStiffDescription}: Carry Vertical Load Above Opening:", Colors.Blue)
                OutputArea.AddLine("Circumferential Stiffeners must be able to carry the vertical load above the opening", Colors.Goldenrod)
                ' The last item H1 placed in OutputPre is replaced by this check's own heading
                ' lines.
                Unity.OutputPre.RemoveAt(Unity.OutputPre.Count - 1)
                Unity.OutputPre.Add(OutputArea.With)
                Unity.OutputPost.AddBlank()
                Unity.EntriesPre = New Entries From {w, VerticalStiffenerRatio, w1, Lg, Pr, Mrscw.Strong, Mrscw.Weak}
            Else
                Dim OutputArea As New ClsOutput_Collection
                OutputArea.AddLine($"{Prefix} {CircumferentialStiffDescription}: Carry Vertical Load Above Opening:", Colors.Blue)
                OutputArea.AddLine("Cylinder is able to carry load without any reinforcement, and so Circumferential Stiffener doesn't need to be checked to verify it can carry the load.", Colors.Goldenrod)
                Unity.OutputPre = OutputArea.With
                Unity.OutputPost.AddBlank()
            End If
            ' The parameter label becomes URcarry whichever branch ran.
            Unity.ChangeParameter(Html.Subscript("UR", "carry"))
            Return Unity
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Requires the ring's inertia about its bending axis to match a shell strip as tall as the
    ''' breach: Ireq = Height·Tu³/12. Height = 12 in and Tu = 0.25 in give about 0.0156 in⁴, so a
    ''' ring with I = 0.5 in⁴ scores 0.031. Runs under every design basis when the breach is
    ''' reinforced, has a ring shape and is not a nozzle.
    ''' </summary>
    Private Function UnityCircumferentialRingBend() As Units.Unity
        If IsReinf = True And CStiff.Shape <> "NONE" And Not IsNozzle Then
            Dim Unity As New Units.Unity(Me, Html.Subscript("UR", "ring"), "Unity Ration Ring Bending", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialRingBend") With {.TwoColumns = True}
            Dim Ireq = New Units.MomOfInertia(Me, Html.Subscript("I", "reqd"), $"Req'd I: {Height}•{Tu.Cubed()}/12", Nothing, PublicConst.Sign.Signed, "UnityCircumferentialRingBend") With {.SetDefaultValue = Units.MomOfInertia.From.InchesToFourth(Height.Inches * Tu.Inches ^ 3 / 12), .SetDefaultInCmPrecise = True}
            Dim Iact = CircumferentialI()
            Unity.Value = Ireq.InchesToFourth / Iact.InchesToFourth
            Unity.EntriesPre = New Entries From {Ireq, Iact}
            ' A blank is appended whenever the entry count is even, matching the odd entry counts
            ' the other unity checks in this class use for their two-column layout.
            If Unity.EntriesPre.CountAll.IsEven Then Unity.EntriesPre.Add(PublicConst.Blank())
            Dim Output As New ClsOutput_Collection
            Output.AddLine($"{Prefix} {CircumferentialStiffDescription}: Ring Bending", Colors.Blue)
            If CSTiff_FullRing Then Output.AddLineMulti("The circumferential stiffening rings reinforce the overall stack, helping to resist ovalling deformation. The analysis of ovalling and the stiffeners' effectiveness in mitigating it is conducted elsewhere in this report.", Colors.Goldenrod, HorizontalAlignment.Left, , General.HTMLFontStyle.Italic)
            Unity.OutputPre = Output
            Unity.OutputPost.AddBlank()
            Return Unity
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Assigns the girder moment Mg to one axis by ring shape and orientation. Unlike
    ''' VerticalGetMoments, strong-direction I-beams and channels, the listed angles and tees put Mg
    ''' on the weak-axis moment, and other orientations put it on the strong axis. A pair of flat
    ''' bars takes it on the strong axis and a single bar on the weak axis.
    ''' </summary>
    Private Function CircumferentialGetMoments(ByVal Mg As Units.Moment) As (Strong As Units.Moment, Weak As Units.Moment)
        Dim Mrs As New Units.Moment(Me, Html.Subscript("M", "rs"), "Strong Axis Moment", Nothing, PublicConst.Sign.Signed, "CircumferentialGetMoments") With {.SetDefaultKipIn_KNcm = True}
        Dim Mrw As New Units.Moment(Me, Html.Subscript("M", "rw"), "Weak Axis Moment", Nothing, PublicConst.Sign.Signed, "CircumferentialGetMoments") With {.SetDefaultKipIn_KNcm = True}
        Select Case CStiff.Shape
            Case "IBEAM"
                Select Case CStiff.Config
                    Case "IBeam Strong Direction"
                        Mrs.PoundInch.Value = 0
                        Mrw.PoundInch.Value = Mg.PoundInch
                    Case Else ''IBeam weak direction
                        Mrs.PoundInch.Value = Mg.PoundInch
                        Mrw.PoundInch.Value = 0
                End Select
            Case "CHANNEL"
                Select Case CStiff.Config
                    Case "Channel in Strong Direction"
                        Mrs.PoundInch.Value = 0
                        Mrw.PoundInch.Value = Mg.PoundInch
                    Case Else ''Channel in weak direction
                        Mrs.PoundInch.Value = Mg.PoundInch
                        Mrw.PoundInch.Value = 0
                End Select
            Case "ANGLE"
                Select Case CStiff.Config
                    Case "Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Long Leg Outward", "Equal Angle w/ Leg Inward", "Equal Angle w/ Leg Outward"
                        Mrs.PoundInch.Value = 0
                        Mrw.PoundInch.Value = Mg.PoundInch
                    Case Else 'All Other Angles w/ Short Leg
                        Mrs.PoundInch.Value = Mg.PoundInch
                        Mrw.PoundInch.Value = 0
                End Select
            Case "FLAT"
                If CStiff.FlatQty.Value = 2 Then
                    Mrs.PoundInch.Value = Mg.PoundInch
                    Mrw.PoundInch.Value = 0
                Else
                    Mrs.PoundInch.Value = 0
                    Mrw.PoundInch.Value = Mg.PoundInch
                End If
            Case "TEE"
                Mrs.PoundInch.Value = 0
                Mrw.PoundInch.Value = Mg.PoundInch
        End Select
        ' Only the axis that received the moment gets the girder formula in its description, and
        ' moments of 1,000 kip-in or more switch to one-decimal display.
        If Mrs.Value.IsNotZero Then Mrs.Description &= $": {Mg.Description}"
        If Mrw.Value.IsNotZero Then Mrw.Description &= $": {Mg.Description}"
        If Mrs.KipInch >= 1000 Then Mrs.SetDefaultKipIn_KNcmPlace1 = True
        If Mrw.KipInch >= 1000 Then Mrw.SetDefaultKipIn_KNcmPlace1 = True
        Return (Mrs, Mrw)
    End Function
    ''' <summary>
    ''' Picks Ix or Iy of the ring as its bending inertia, following CircumferentialGetAxis, and
    ''' labels the entry with that axis.
    ''' </summary>
    Private Function CircumferentialI() As Units.MomOfInertia
        Dim I = New Units.MomOfInertia(Me, "I", "Stiffener Moment of Inertia", Nothing, PublicConst.Sign.Signed, "CircumferentialI") With {.SetDefaultInCmPrecise = True}
        Dim Axis = CircumferentialGetAxis()
        I.Parameter = Html.Subscript("I", Axis)
        I.InchesToFourth.Value = If(Axis = "x", CStiff.Ix.InchesToFourth.Value, CStiff.Iy.InchesToFourth.Value)
        Return I
    End Function
    ''' <summary>
    ''' Returns x for strong-direction I-beams and channels, the listed angle orientations, flats,
    ''' custom sections and tees. Returns y for every other orientation and for unrecognised shapes,
    ''' including NONE.
    ''' </summary>
    Private Function CircumferentialGetAxis() As String
        Select Case CStiff.Shape
            Case "IBEAM", "CHANNEL"
                Select Case CStiff.Config
                    Case "IBeam Strong Direction", "Channel in Strong Direction"
                        Return "x"
                    Case Else
                        Return "y"
                End Select
            Case "ANGLE"
                Select Case CStiff.Config
                    Case "Unequal Angle w/ Long Leg Inward", "Unequal Angle w/ Long Leg Outward", "Equal Angle w/ Leg Inward", "Equal Angle w/ Leg Outward"
                        Return "x"
                    Case Else 'All Other Angles w/ Short Leg
                        Return "y"
                End Select
            Case "FLAT", "Custom"
                Return "x"
            Case "TEE"
                Return "x"
            Case Else
                Return "y"
        End Select
    End Function
#End Region

#End Region

#Region "3D Entities"
    ''' <summary>
    ''' Builds the 3D model of the breach. Geometry is solved first; then either a round nozzle
    ''' (moved to the Breach layer) or the rectangular duct with its shell cut is drawn, followed,
    ''' when reinforced, by both circumferential rings and the mirrored vertical stiffener pair.
    ''' Model units are feet, with profile sizes converted from inches by /12, and solids are raised
    ''' by the global elevation adjustment. Errors are logged and whatever was built is returned.
    ''' </summary>
    Public Overrides Function Entities(Optional Adjust As ClsEntitiesAdjust = Nothing) As EntityList Implements Eyeshot_Methods.IEntities.Entities
        Dim EList As New EntityList
        Try
            'Solve the exact geometry. The values displayed is where the center of the breach intersects the centerline of the shell/stack.
            SolveBreachGeometry()

            If IsRound Then
                'First create a round nozzle
                Nozzle_Setup()
                EList.AddRange(Nozzle.Entities(Nothing))
                For Each Ent In EList
                    Ent.LayerName = "Breach"
                Next
            Else
                EList.AddRange(Entities_Rect())
            End If

            'Breach Stiffeners
            Dim Alpha As Double = Math.Atan(Calc_Cone_Slope() * 0.5)

            'Add Rectangular Reinforcement (if applicable)
            If CStiff.Shape.ToLower() <> "NONE".ToLower() And IsReinf Then
                ' The local Alpha above, atan(slope/2), is the wall angle of a conical shell. An
                ' OD shrinking 0.2 ft per foot means the radius shrinks 0.1 ft per foot, giving
                ' atan(0.1) ≈ 5.7°. Ring profiles are tilted by it about the wall point, and it
                ' hides the opening half-angle property of the same name inside this method.
                Dim ClsRectangle_Collection = CStiff.RectangleCol(True)
                ClsRectangle_Collection.Analyze()

                'CL to inner edge stiffener above and below
                Dim CtoStiffAbove As Double = ClsRectangle_Collection.Min_Y_Dim() * Math.Cos(Alpha)
                Dim CtoStiffBelow As Double = ClsRectangle_Collection.Max_Y_Dim1() * Math.Cos(Alpha)

                'Get the cylinder elevations at the top and botton of each stiffener
                Dim ELtopStiffener As Double = Me.Eltop.Feet + (CStiff_Above_Opening.Feet + Math.Abs(CtoStiffAbove) / 12)
                ' Ring elevations in feet: each sits beyond the opening by the user offset plus
                ' the inner-edge distance, converted from inches.
                Dim ELbotStiffener As Double = Me.Elbot.Feet - (CStiff_Below_Opening.Feet + Math.Abs(CtoStiffBelow) / 12)
                Dim ShellODtop As Double = RiserDims.FindOD(ELtopStiffener, 0).Feet.Value
                Dim ShellODbot As Double = RiserDims.FindOD(ELbotStiffener, 0).Feet.Value
                Dim ShellOD As Double
                Dim ELtopStiff As Double

                ' Two passes: 0 draws the upper ring at ELtopStiffener and 1 the lower ring at
                ' ELbotStiffener, each using the shell at its own elevation. ShellOD holds half
                ' the OD, that is, a radius.
                Dim FullRingCou As Integer = 0
                Do
                    If FullRingCou = 0 Then
                        ShellOD = ShellODtop / 2
                        ELtopStiff = ELtopStiffener
                    Else
                        ShellOD = ShellODbot / 2
                        ELtopStiff = ELbotStiffener
                    End If
                    Dim rotAxis As Point3D = New Point3D(ShellOD, 0, 0)
                    ' The sweep for a partial ring is taken from the top OD for both rings.
                    Dim VstiffAng As Double = VStiff_Half_Angle_Rads(ShellODtop)

                    For RectIdx = 0 To ClsRectangle_Collection.Count - 1
                        Dim Rectangle = ClsRectangle_Collection(RectIdx)
                        If Rectangle.Dx > 0 And Rectangle.Dy > 0 Then 'to skip zero size rectangles
                            ' Profile corners in feet, pushed outward by the shell radius so the
                            ' rectangle lies on the wall in the x-y plane before being revolved
                            ' about the stack axis Y.
                            Dim min As Point3D = New Point3D(ShellOD + (Rectangle.Xc - Rectangle.Dx / 2) / 12, (Rectangle.Yc - Rectangle.Dy / 2) / 12, 0)
                            Dim xmin_ymx As Point3D = New Point3D(ShellOD + (Rectangle.Xc + Rectangle.Dx / 2) / 12, (Rectangle.Yc - Rectangle.Dy / 2) / 12, 0)
                            Dim max As Point3D = New Point3D(ShellOD + (Rectangle.Xc + Rectangle.Dx / 2) / 12, (Rectangle.Yc + Rectangle.Dy / 2) / 12, 0)
                            Dim xmx_ymin As Point3D = New Point3D(ShellOD + (Rectangle.Xc - Rectangle.Dx / 2) / 12, (Rectangle.Yc + Rectangle.Dy / 2) / 12, 0)

                            Dim EL As New LinearPath(New Point3D() {min, xmin_ymx, max, xmx_ymin, min})
                            Dim Regn As New Region(EL)
                            Regn.Rotate(Alpha, Vector3D.AxisZ, rotAxis)

                            'Rotate and then Revolve
                            Dim RegnR As New Solid
                            Dim RegnR1 As New Solid
                            ' A full ring sweeps 2π. Otherwise the arc runs from 0 to the vertical
                            ' stiffener half angle and is mirrored across the XY plane rotated by
                            ' Orientation to cover the other side.
                            If CSTiff_FullRing = True Then
                                RegnR = Regn.RevolveAsSolid(0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
                            Else
                                RegnR = Regn.RevolveAsSolid(0, VstiffAng, Vector3D.AxisY, Point3D.Origin, 100, 0.01)
                                Dim Pln As Plane = Plane.XY
                                Pln.Rotate(Orientation.Radians, Vector3D.AxisY)
                                Dim Mir As New Mirror(Pln)
                                RegnR1 = Eyeshot_Methods.MirrorEntity(Pln, RegnR)
                                EList.Add(RegnR1, "Breach")
                            End If
                            ' Both solids are lifted to the ring elevation plus the global
                            ' adjustment. For a full ring, RegnR1 remains the empty solid it was
                            ' created as and is never added.
                            RegnR.Translate(0, ELtopStiff + GlobalVars.RefElevs.Elev_Adj, 0)
                            RegnR1.Translate(0, ELtopStiff + GlobalVars.RefElevs.Elev_Adj, 0)

                            EList.Add(RegnR, "Breach")
                        End If
                    Next
                    FullRingCou += 1
                Loop While FullRingCou <= 1
            End If

            'Add Rectangular Reinforcement (if applicable)
            If VStiff.Shape.ToLower() <> "NONE".ToLower() And IsReinf Then
                'Figure out Shell OD near this elev
                Dim ELtopVS As Double = Me.Eltop.Feet + Me.VStiff_Ext_Above_Opening.Feet / Math.Cos(Alpha)
                Dim ShellODtop As Double = RiserDims.FindOD(Me.Eltop.Feet, 0).Feet
                ' The stiffener top is Eltop plus the upper extension divided by the cosine of the
                ' wall angle, and the shell radius there positions the profile.
                Dim ClsRectangle_Collection_Vstiff = VStiff.RectangleCol(True)
                Dim VstiffAng As Double = VStiff_Half_Angle_Rads(ShellODtop)
                ' Stiffener length along the wall: the opening height plus both extensions,
                ' divided by the cosine of the wall angle. For a vertical wall, a 1 ft opening
                ' with 3 in extensions gives 1.5 ft; the extrusion then runs downward, leaning by
                ' that angle.
                Dim VLength As Double = (Me.Eltop.Feet - Me.Elbot.Feet + (Me.VStiff_Ext_Above_Opening.Inches + Me.VStiff_Ext_Below_Opening) / 12) / Math.Cos(Alpha)

                'create stiffener extrude direction
                Dim extrDir As Vector3D = New Vector3D(VLength * Math.Sin(Alpha), -VLength * Math.Cos(Alpha), 0)

                For RectIdx = 0 To ClsRectangle_Collection_Vstiff.Count - 1
                    Dim Rectangle = ClsRectangle_Collection_Vstiff(RectIdx)
                    If Rectangle.Dx > 0 And Rectangle.Dy > 0 Then
                        Dim ODtop = RiserDims.FindOD(ELtopVS, 0).Feet.Value / 2
                        'create stiffener extrusion profile

                        Dim min As Point3D = New Point3D(ODtop + (Rectangle.Xc - Rectangle.Dx / 2) / 12, (Rectangle.Yc - Rectangle.Dy / 2) / 12, 0)
                        Dim xmin_ymx As Point3D = New Point3D(ODtop + (Rectangle.Xc + Rectangle.Dx / 2) / 12, (Rectangle.Yc - Rectangle.Dy / 2) / 12, 0)
                        Dim max As Point3D = New Point3D(ODtop + (Rectangle.Xc + Rectangle.Dx / 2) / 12, (Rectangle.Yc + Rectangle.Dy / 2) / 12, 0)
                        Dim xmx_ymin As Point3D = New Point3D(ODtop + (Rectangle.Xc - Rectangle.Dx / 2) / 12, (Rectangle.Yc + Rectangle.Dy / 2) / 12, 0)

                        Dim EL As New LinearPath(New Point3D() {min, xmin_ymx, max, xmx_ymin, min})
                        Dim Regn As New Region(EL)
                        'convert from x-z plane to y-z plane
                        Regn.Rotate(Math.PI / 2, Vector3D.AxisX)
                        ' The profile is moved up to the stiffener top before extrusion, so the
                        ' solid runs down from there.
                        Regn.Translate(New Vector3D(0, ELtopVS, 0))

                        'duplicate 2d region
                        Dim Regn2 As Region = DirectCast(Regn.Clone(), Region)

                        'create the extruded solid and translate in y-direction for elevation
                        Dim stiff As Solid = Regn2.ExtrudeAsSolid(extrDir, 0.01)
                        'determine the total rotation to be applied
                        Dim VStiffOrientTotal As Double = Me.Orientation.Radians + VstiffAng
                        ' Each stiffener is swung to Orientation plus the half angle that clears
                        ' the opening, the gap and half the stiffener. It is then mirrored across
                        ' the plane rotated by Orientation to make its twin on the other side of
                        ' the opening.
                        stiff.Rotate(VStiffOrientTotal, Vector3D.AxisY)
                        stiff.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)
                        EList.Add(stiff, "Breach")
                        Dim LastBreach As Entity = EList(EList.Count - 1)
                        Dim plane As Plane = Plane.XY
                        plane.Rotate(Me.Orientation.Radians, Vector3D.AxisY)
                        Dim BreachVStiffMirror As Entity = Eyeshot_Methods.MirrorEntity(plane, LastBreach)
                        'Mirror the stiffener
                        EList.Add(BreachVStiffMirror, "Breach")
                    End If
                Next
            End If
        Catch ex As Exception
            'Not rethrown, because during a re-size operation it may not have geometry
            ValretroLog.ValretroLogAppend($"ClsBreach:Entities Error: {vbCrLf}{ex.Message}", False)
            ' Breaks into the debugger only for users the application flags as master users;
            ' everyone else gets just the log entry.
            If Valretro_ApplicationInfo.IsValretroMasterUser Then System.Diagnostics.Debugger.Break()
        End Try
        ' The origin adjustment is applied to whatever was built, even after a caught error.
        If Adjust IsNot Nothing Then Adjust.TranslateOrigin(EList)
        Return EList
    End Function
    ''' <summary>
    ''' Draws the rectangular duct as a hollow box extruded along the tilted centreline, then trims
    ''' away the part inside the stack. The trim is first a box over the hole's elevation band, then
    ''' a revolved solid that follows the shell's inner diameter over an extended band. The solid is
    ''' finally raised by the elevation adjustment and turned about Y to the breach orientation. Any
    ''' failure, or an opening bottom below zero, returns an empty list.
    ''' </summary>
    Private Function Entities_Rect() As EntityList
        Try
            Dim EList As New EntityList
            'Create the outer and inner duct outlines
            Dim circle As Region = Region.CreateRectangle(Width.Feet, Height.Feet, True)
            ' The inner outline is smaller by one wall thickness on each side. Validate keeps the
            ' thickness below half the width and height, so this stays positive.
            Dim circleInner As Region = Region.CreateRectangle(Width.Feet - 2 * Thickness.Feet, Height.Feet - 2 * Thickness.Feet, True)
            'Rotate as necessary and translate elevation
            circle.Rotate(Tilt.Radians, Vector3D.AxisX)
            circle.Translate(0, Elevation, 0)
            circleInner.Rotate(Tilt.Radians, Vector3D.AxisX)
            circleInner.Translate(0, Elevation, 0)

            'create the extruded solid and translate in y-direction for elevation
            Dim Stiff As Solid = circle.ExtrudeAsSolid(Projection_CtrLine, 0.1)

            'Remove the inside
            Stiff.ExtrudeRemove(circleInner, Projection_CtrLine, 0.1)

            'obtain thickness
            Dim Thk As Units.Length = FindThk(Elevation, False, 0)

            'Create the hole into the cylinder, and remove it
            Dim ELtop_hole As Double = Eltop.Feet.Value
            ' The top of the cut is clamped to the stack height.
            If ELtop_hole > RiserHt Then ELtop_hole = RiserHt
            Dim ELbot_hole As Double = Elbot.Feet.Value
            If ELbot_hole < 0 Then Return New EntityList

            'Angle for outside corners
            Dim ELtopInit As Double = Calc_El_Top_Initial()
            Dim deltaEL As Double = 0.1
            'Slope of the corners
            Dim ODtop As CommonUnit = Riser.Dims.FindID(ELtopInit, 0).Feet
            Dim ODtopELup As CommonUnit = Riser.Dims.FindID(ELtopInit + deltaEL, 0).Feet
            Dim slope As Double = (ODtop - ODtopELup) / deltaEL 'if ELup is = to ELtop then this will be zero, and just use OD as not function of EL
            Dim ODup As Double = ODtop - slope * (ELtop_hole - ELtopInit)
            Dim ODdwn As Double = ODtop + slope * (ELtopInit - ELbot_hole)
            Dim ODmax As Double = Math.Max(ODup, ODdwn)
            Dim x_rad As Double = ODmax * 0.5
            'create the inner hole
            Dim EL As New LinearPath(New Point3D() {
            New Point3D(-x_rad, ELbot_hole, 0),
            New Point3D(x_rad, ELbot_hole, 0),
            New Point3D(x_rad, ELbot_hole, -x_rad),
            New Point3D(-x_rad, ELbot_hole, -x_rad),
            New Point3D(-x_rad, ELbot_hole, 0)})
            Dim Regn As New Region(EL)
            Stiff.ExtrudeRemove(Regn, ELtop_hole - ELbot_hole, 0.01)

            'extend the hole past the top and past the bottom of the hole
            Dim ELbot2 As Double = ELbot_hole - (ELtop_hole - ELbot_hole)
            ' The revolved cut reaches one hole height beyond each end, so a hole from 9.5 to 10.5
            ' ft is cut from 8.5 to 11.5 ft. The diameters at the extended ends come from
            ' Interpolate_LinLin on the ODdwn/ODup pair.
            Dim ELtop2 As Double = ELtop_hole + (ELtop_hole - ELbot_hole)
            Dim ODbot2 As Double = ValretroFunctions.Interpolate_LinLin(ELbot_hole, ELbot2, ELtop_hole, ODdwn, ODup, True)
            Dim ODtop2 As Double = ValretroFunctions.Interpolate_LinLin(ELbot_hole, ELtop2, ELtop_hole, ODdwn, ODup, True)

            'Create the linear path for revolve
            Dim EL1 As New LinearPath(New Point3D() {New Point3D(0, ELbot2, 0),
            New Point3D(ODbot2 / 2, ELbot2, 0),
            New Point3D(ODtop2 / 2, ELtop2, 0),
            New Point3D(0, ELtop2, 0),
            New Point3D(0, ELbot2, 0)})

            Dim Regn1 As New Region(EL1)

            'revolve the region
            Stiff.RevolveRemove(Regn1, 0, 2 * Math.PI, Vector3D.AxisY, Point3D.Origin, 100, 0.01)

            'translate the region for the appropriate elevation
            Stiff.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)

            'Rotate in x-z plane as necessary to obtain proper angular orientation
            Stiff.Rotate(Math.PI / 2 + Orientation.Radians, Vector3D.AxisY)
            EList.Add(Stiff, "Breach")

            Return EList
        Catch ex As Exception
            Return New EntityList
        End Try
    End Function
    ''' <summary>
    ''' Draws the breach on a short piece of stack for a standalone view. A clone goes into a fresh
    ''' collection whose parent is the original's grandparent, and that collection is passed to
    ''' DrawCone. Each stack segment overlapping the opening is drawn; a straight segment is trimmed
    ''' to the opening plus 0.75 × HeightShell and the given ring offsets, parsed with Val so
    ''' non-numeric text counts as 0. The clone's own entities are added last.
    ''' </summary>
    Public Function Entities_Breach(ByVal TxtCircDistAbove As String, ByVal TxtCircDistBelow As String) As EntityList
        Dim EList As New EntityList
        Try
            'Draw the cylinder around the opening
            Dim ClsBreach = Me.Clone()
            Dim B = New ClsBreach_Collection With {.Parent = ClsBreach.Parent.Parent}
            Dim ClsBreach_Collection1 As ClsBreach_Collection = B
            ClsBreach_Collection1.Add(ClsBreach)

            'Loop through each sgements of the stack
            For i = 0 To RiserDims.DiameterCol.Count - 1
                Dim ClsDiameter As ClsDiameter = RiserDims.DiameterCol(i)
                ' The last segment pairs with itself, and its bottom elevation is taken as 0.
                Dim ClsDiameter_IP1 As ClsDiameter = RiserDims.DiameterCol(i + If(i < RiserDims.DiameterCol.Count - 1, 1, 0))

                'Get the inside and outside diameter
                Dim Dcyl_odTop As Double = ClsDiameter.OD
                Dim Dcyl_odBot As Double = ClsDiameter_IP1.OD

                'Get the stack segment elevations
                Dim Elev_odTop As Double = ClsDiameter.Elevation + GlobalVars.RefElevs.Elev_Adj
                Dim Elev_odbot As Double = If(i < RiserDims.DiameterCol.Count - 1, ClsDiameter_IP1.Elevation + GlobalVars.RefElevs.Elev_Adj, 0)

                'If inelevation range
                If In_Elev_Range(Elev_odbot, Elev_odTop) Then
                    ' Trim example: with HeightShell = 1 ft and offsets of 6 in, the drawn shell
                    ' runs 1.25 ft above the top and below the bottom. Conical segments are drawn
                    ' over their full length.
                    If ValretroFunctions.IsMatch(Dcyl_odTop, Dcyl_odBot, 0.01) Then 'Stiffening on a straight stack
                        Dim Elev_Above As Double = Eltop.Feet + 0.75 * HeightShell.Feet + (Val(TxtCircDistAbove) / 12)
                        Dim Elev_Below As Double = Elbot.Feet - 0.75 * HeightShell.Feet - (Val(TxtCircDistBelow) / 12)
                        Elev_odTop = Math.Min(Elev_Above, Elev_odTop)
                        Elev_odbot = Math.Max(Elev_Below, Elev_odbot)
                    End If
                    'Create the stack
                    Dim EL = Eyeshot_Methods.DrawCone(Dcyl_odTop, Dcyl_odBot, CDbl(FindThk(Elev_odTop, False, 0).Feet), Elev_odTop - Elev_odbot, 0, Elev_odbot, 0, 0, ClsBreach_Collection1, Nothing, "Stack", Nothing)
                    EL.Translate(0, GlobalVars.RefElevs.Elev_Adj, 0)
                    EList.AddRange(EL, "Stack")
                End If
            Next

            EList.AddRange(ClsBreach.Entities(Nothing))
            Return EList


        Catch ex As Exception
            Return New EntityList
        End Try
    End Function
    ''' <summary>
    ''' Angle from the opening centreline to the middle of a vertical stiffener on a shell of the
    ''' given OD in feet. It sums asin(half chord / radius) for the opening half width, the gap and
    ''' half the stiffener profile height (Y/24 turns inches into half a length in feet). OD 10 ft,
    ''' width 1 ft, gap 3 in and a 4 in profile give 0.1002 + 0.0500 + 0.0333 ≈ 0.184 rad. Returns 0
    ''' when the stiffener has no rectangles.
    ''' </summary>
    Public Function VStiff_Half_Angle_Rads(ByVal OD As Double) As Double
        Dim RectCol As ClsRectangle_Collection = VStiff.RectangleCol(True)
        If Not RectCol.HasItems Then Return 0
        Dim CL_up As Double = RectCol.YList.Max
        Dim CL_dwn As Double = RectCol.YList.Min
        Dim CL = CL_up - CL_dwn 'used so we can show that stiffener extends beyond ends of steel,
        Dim Y As Double
        ' For angles with a leg inward, only the first rectangle's height counts as the profile
        ' extent.
        If VStiff.Shape = "ANGLE" And (VStiff.Config = "Equal Angle w/ Leg Inward" Or VStiff.Config = "Unequal Angle w/ Long Leg Inward" Or VStiff.Config = "Unequal Angle w/ Short Leg Inward") Then
            Y = RectCol(0).Dy
        Else
            Y = CL
        End If
        Dim HalfAng_Vstiff As Double = Math.Asin(Width.Feet * 0.5 / (OD / 2)) + Math.Asin(VStiff_Dist_Beside_Opening / 12 / (OD / 2)) + Math.Asin(Y / 24 / (OD / 2))
        Return HalfAng_Vstiff
    End Function

    ''' <summary>
    ''' Strict overlap test: the opening overlaps a segment when its top is above the segment bottom
    ''' and its bottom is below the segment top; merely touching does not count.
    ''' </summary>
    Public Function In_Elev_Range(ByVal Stack_El_Bot As Double, ByVal Stack_El_Top As Double) As Boolean
        Return Eltop.Feet > Stack_El_Bot AndAlso Elbot.Feet < Stack_El_Top
    End Function
    ''' <summary>
    ''' Horizontal position, at height y, of the tilted duct's top face. The numerator equals
    ''' 0.5·H/cos(tilt) − y, so the face crosses x = 0 at 0.5·H/cos(tilt) and falls with slope
    ''' tan(tilt). It divides by tan(tilt), which is why the solver avoids it when tilt is near
    ''' zero.
    ''' </summary>
    Private Function Calc_x_upr(ByVal y As Double) As Double
        Dim _Height As CommonUnit = Height.Feet
        Dim _Tilt As CommonUnit = Tilt.Radians
        Return (0.5 * _Height * Math.Cos(_Tilt) + 0.5 * _Height * Math.Sin(_Tilt) * Math.Tan(_Tilt) - y) / (Math.Tan(_Tilt))
    End Function
    ''' <summary>
    ''' First estimate of the opening top: half the duct height over cos(tilt), lowered by the tilt
    ''' drop across the shell half chord √(r² − (W/2)²). With zero tilt the result is Elevation +
    ''' H/2. If the width exceeds the OD, the NaN chord becomes 0 and no drop is applied.
    ''' </summary>
    Private Function Calc_El_Top_Initial() As Double
        If Height Is Nothing Then Return 0
        Dim yCalc As Double = 0.5 * Height?.Feet / ValretroFunctions.Cos(CDbl(Tilt?.Degrees), True)
        Dim ODcyl_Top As Double = FindOD(Elevation, 0).Feet.Value
        Dim xCalc As Double = ((0.5 * ODcyl_Top) ^ 2 - (0.5 * Width.Feet) ^ 2) ^ 0.5
        If Double.IsNaN(xCalc) Then xCalc = 0
        Dim y_Corr As Double = xCalc * ValretroFunctions.Tan(CDbl(Tilt.Degrees), True)
        Return Elevation + yCalc - y_Corr
    End Function
    ''' <summary>
    ''' Bottom elevation of a tilted opening, from the solved top and the linear OD change between
    ''' that top and Elevation. A zero El_Top falls back to the initial top estimate.
    ''' SolveBreachGeometry calls this only when tilt is nonzero.
    ''' </summary>
    Private Function Calc_El_Bot(Optional ByVal El_Top As Double = 0) As Double
        If Tilt Is Nothing Then Return 0
        If El_Top.IsZero(0.0001) Then El_Top = Calc_El_Top_Initial()
        Dim ODtop As CommonUnit = FindOD(El_Top, 0).Feet
        Dim ODbot As CommonUnit = FindOD(Elevation, 0).Feet
        Dim _slope As Double = (ODbot - ODtop) / (El_Top - Elevation)
        Dim _tilt_rad As CommonUnit = Tilt.Radians
        Dim _Height As CommonUnit = Height.Feet
        Return Elevation + ((-_Height * (Math.Cos(_tilt_rad) + Math.Sin(_tilt_rad) * Math.Tan(_tilt_rad))) - Math.Tan(_tilt_rad) * (ODtop + _slope * El_Top - _slope * Elevation)) / (2 - _slope * Math.Tan(_tilt_rad))
    End Function
    Private Function Calc_OD_Top_Initial() As Double
        Return FindOD(Calc_El_Top_Initial(), 0).Feet.Value
    End Function
    ''' <summary>
    ''' Change of OD over the foot above the breach elevation, positive when the stack narrows
    ''' upward. An OD of 10 ft at Elevation and 9.8 ft one foot higher gives 0.2; a straight stack
    ''' gives 0.
    ''' </summary>
    Private Function Calc_Cone_Slope() As Double
        Dim ODbot = FindOD(Elevation, 0).Feet.Value
        Dim ODtop = FindOD(Elevation + 1, 0).Feet.Value
        Dim _slope = (ODbot - ODtop) / 1 'Rise over run of 1 ft
        Return _slope
    End Function
    ''' <summary>
    ''' Half chord where a plane of the opening width cuts the shell at height y above the top
    ''' estimate. The local OD is ODtop − slope·y and the result is √(r² − (W/2)²); OD 10 ft and
    ''' width 1 ft give 4.975 ft. The NaN produced when the width exceeds the OD is turned into 0.
    ''' </summary>
    Private Function Calc_Dist_Pen_Upr(ByVal y As Double, ByVal ODtop As Double, ByVal ELtopFt As Double) As Double
        'Calculate the x coordinate on ASC where the PL is tangent to cone as it penetrates cone
        'Purely based on geomtry
        If Width Is Nothing Then Return 0
        Dim _slope = Calc_Cone_Slope()
        Dim x_cone_curr = ODtop + -_slope * y
        Dim xCalc = (((x_cone_curr / 2) ^ 2) - (Width.Feet / 2) ^ 2) ^ 0.5
        If Double.IsNaN(xCalc) Then xCalc = 0
        Return xCalc
    End Function
    ''' <summary>
    ''' Replaces Nozzle with a fresh custom nozzle built from this breach's elevation, width (as
    ''' diameter), thickness, tilt, orientation and projection, with breach analysis on. It is
    ''' called before each round solve and draw, so the nozzle matches the current inputs.
    ''' </summary>
    Private Sub Nozzle_Setup()
        Nozzle = New ClsNozzle With {
            .NomDiaDual = "Custom",
            .Elevation = Elevation,
            .NozLoads = Nothing,
            .Parent = Me
        }
        Nozzle.BreachAnal.Value = True
        Nozzle.Dact.Inches.Value = Width.Inches
        Nozzle.T.Inches.Value = Thickness.Inches
        Nozzle.Tilt.Degrees.Value = Tilt.Degrees
        Nozzle.Orientation.Degrees.Value = Orientation.Degrees
        Nozzle.Projection.Inches.Value = Projection.Inches
    End Sub
    ''' <summary>
    ''' Solves where the duct meets the shell and stores Eltop, Elbot, Elmid, Projection_CtrLine and
    ''' the vertical stiffener ends. Round breaches delegate to the nozzle. Rectangular ones bisect
    ''' on the top offset until the tilted duct face and the shell chord agree within 0.001 ft, with
    ''' at most 50 halvings of a ±0.6·H/cos(tilt) bracket. Returns False when Height is missing, the
    ''' OD is zero or an error occurs; Finally always clears Solving_Geometry.
    ''' </summary>
    Public Function SolveBreachGeometry() As Boolean
        Try
            If Height Is Nothing Then Return False
            Solving_Geometry = True
            Dim Slope As Double = Calc_Cone_Slope()
            If IsRound Then
                'Get Projection_CtrLine, ELtop, and ELbot from the nozzle object
                Nozzle_Setup()
                Nozzle.SolveNozzleGeometry()
                Eltop.Feet.Value = Nozzle.ELtop
                Elbot.Feet.Value = Nozzle.ELbot
                Projection_CtrLine = Nozzle.Projection_CtrLine
                ' Stiffener ends extend from the opening by the user extensions scaled by the
                ' cosine of the cone slope.
                ELtop_Vstiff = Eltop.Feet + Me.VStiff_Ext_Above_Opening.Feet * Math.Cos(Slope)
                ELbot_Vstiff = Elbot.Feet - Me.VStiff_Ext_Below_Opening.Feet * Math.Cos(Slope)
            Else
                Dim ELtopInit As Double = Calc_El_Top_Initial()

                Dim ODtop As Double = Calc_OD_Top_Initial()
                'likely cylinder select is zero or negative.
                If ValretroFunctions.IsMatch(ODtop, 0, 0.01) Then Return False 'should really never happen now, with validation

                Dim err As Double
                Dim Delta_El As Double = 0.001
                ' The bracket starts at ±0.6·H/cos(tilt); a 1 ft duct with no tilt searches from
                ' −0.6 to +0.6 ft.
                Dim Delta_El_high As Double = 0.6 * Height.Feet / Math.Cos(Tilt.Radians) 'guess height
                Dim Delta_El_Low As Double = -Delta_El_high 'guess low
                Dim Delta_El_Sol As Double
                Dim counter As Integer = 0
                'Initialize top breach elevation
                Const N As Integer = 50
                Eltop.Feet.Value = ELtopInit
                Do
                    Delta_El_Sol = (Delta_El_Low + Delta_El_high) / 2
                    Dim x_upr2 As Double = Calc_Dist_Pen_Upr(Delta_El_Sol, ODtop, CDbl(Eltop))
                    Dim x_upr As Double
                    ' With near-zero tilt the two distances are made equal, so the error is 0 and
                    ' the loop stops on its first pass without calling Calc_x_upr, which would
                    ' divide by tan(0).
                    If Tilt.Radians.IsZero(0.01) Then 'Tilt is zero or close to zero
                        x_upr = x_upr2
                    Else
                        x_upr = Calc_x_upr(Delta_El_Sol)
                    End If
                    ' A positive error moves the lower bound up, which lowers the duct-face
                    ' distance on the next pass; otherwise the upper bound moves down.
                    err = x_upr - x_upr2
                    If Math.Abs(err) <= Delta_El Then
                        Exit Do
                    ElseIf err > 0 Then
                        Delta_El_Low = Delta_El_Sol
                    Else
                        Delta_El_high = Delta_El_Sol
                    End If
                    counter += 1
                Loop Until counter >= N

                ' With zero tilt the solve result is not used and the opening is centred, so a 1
                ' ft duct at 10 ft gives a top of 10.5 ft and a bottom of 9.5 ft.
                If Tilt.Radians.Value.IsZero(0.0001) Then Eltop.Feet.Value = Elevation + Height.Feet / 2 Else Eltop.Feet.Value = Elevation + Delta_El_Sol
                If Tilt.Radians.Value.IsZero(0.0001) Then Elbot.Feet.Value = Elevation - Height.Feet / 2 Else Elbot.Feet.Value = Calc_El_Bot(Eltop.Feet.Value)

                Dim ODbot As Units.Length = FindOD(Elbot.Feet.Value, 0)

                ' Centreline length = flange projection + bottom radius / cos(tilt) + half the
                ' height × tan(tilt). With OD 10 ft, tilt 0 and a projection of 1 ft, this is 1 +
                ' 5 + 0 = 6 ft.
                Dim Projection_Round As Double = ODbot.Feet * 0.5 / ValretroFunctions.Cos(Tilt)
                Dim Projection_Tilt As Double = Height.Feet * 0.5 * ValretroFunctions.Tan(Tilt)

                'Vstiff Extensions
                Projection_CtrLine = Projection.Feet + Projection_Round + Projection_Tilt
                ELtop_Vstiff = Eltop.Feet + Me.VStiff_Ext_Above_Opening.Feet * Math.Cos(Slope)
                ELbot_Vstiff = Elbot.Feet - Me.VStiff_Ext_Below_Opening.Feet * Math.Cos(Slope)
            End If

            Elmid.Feet.Value = (Eltop.Feet + Elbot.Feet) * 0.5
            Solving_Geometry = False
            Return True
        Catch ex As Exception
            Return False
        Finally
            Solving_Geometry = False
        End Try
    End Function
    ''' <summary>
    ''' Elevations in feet where section results are wanted for this breach. For "Drawing" only the
    ''' mid elevation is added. Any other type adds the top, the hole and duct centres of gravity,
    ''' the mid elevation, Elmid and the bottom. When reinforced it also adds the stiffener ends and
    ''' ring elevations, so stiffened and unstiffened sections line up. The weight calls here are
    ''' used only for their COG outputs, with a density of 490.
    ''' </summary>
    Public Function List_Elev(Optional SequenceType As String = "Analysis") As List(Of Double)
        Dim Lst As New List(Of Double)
        Dim LastElev_Breach As Boolean = If(SequenceType = "Drawing", False, True)
        If LastElev_Breach Then ValretroFunctions.List_Add_Unique_Object(Lst, CDbl(Eltop.Feet))

        'Include shell and breach stiffener elevations (so there is just as many rows for both)
        Dim COG_Removed As Double
        Hole_Wt(490, FindThk(Elevation, True, 0).Inches, False, COG_Removed)
        If LastElev_Breach Then ValretroFunctions.List_Add_Unique_Object(Lst, COG_Removed)

        Dim COG_Breach_Wt As Double
        Duct_Wt(490, Thickness.Inches, False, COG_Breach_Wt)
        If LastElev_Breach Then ValretroFunctions.List_Add_Unique_Object(Lst, COG_Breach_Wt)

        ValretroFunctions.List_Add_Unique_Object(Lst, (Eltop.Feet + Elbot.Feet) * 0.5) 'Add COG of Breach so it matches for each dimension listed
        If LastElev_Breach Then
            ValretroFunctions.List_Add_Unique_Object(Lst, CDbl(Elmid.Feet)) 'Add COG of Breach so it matches for each dimension listed
            ValretroFunctions.List_Add_Unique_Object(Lst, CDbl(Elbot.Feet))
        End If

        'Add the cross sectional properties at both the Vstiffener extended elevations so lines match up and are relative to stiffeners
        If IsReinf AndAlso VStiff.Shape <> "NONE" AndAlso LastElev_Breach Then
            ValretroFunctions.List_Add_Unique_Object(Lst, ELtop_Vstiff)
            ValretroFunctions.List_Add_Unique_Object(Lst, ELbot_Vstiff)
        End If

        If IsReinf AndAlso CStiff.Shape <> "NONE" AndAlso LastElev_Breach Then
            Dim ELtop_Cstiff = Eltop.Feet + CStiff_Above_Opening.Feet
            Dim ELbot_Cstiff = Elbot.Feet - CStiff_Below_Opening.Feet
            ValretroFunctions.List_Add_Unique_Object(Lst, ELtop_Cstiff)
            ValretroFunctions.List_Add_Unique_Object(Lst, ELbot_Cstiff)
        End If
        Return Lst
    End Function
    ''' <summary>
    ''' Echoes the breach inputs for the report, adding the vertical stiffener echo only when
    ''' reinforced; returns Nothing on any error.
    ''' </summary>
    Public Function Generate_Output() As ClsOutput_Collection
        Try
            Dim Coll As New ClsOutput_Collection
            Coll.AddEntries2Col(ElevUI, Width, Orientation, Height, Tilt, Thickness)
            Coll.AddDescVal2Col("Projection of Duct", Projection.Inches, PublicUnits.Unit.Length.In_mm, "Basis of Breach Design", Design_Basis, PublicUnits.Unit.String, Nothing)
            Coll.AddEntries2Col(FlangeWidth, FlangeThk)
            Coll.AddBlank()
            Coll.Add("Reinf", "Is there reinforcement for the Breach", IsReinf.ToString, "ENGLISH", PublicUnits.Unit.String)
            Coll.Add(IsRound)
            Coll.AddBlank()
            If IsReinf Then
                Coll.Add(InputEchoVerticalStiffener)
            End If
            Return Coll
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Checks stiffener layout rules in a fixed priority and prompts only for the first one broken.
    ''' The vertical extensions must reach the rings, or past a double flat ring's spacing and
    ''' thickness, and each ring offset and the side gap must be at least 0.5 in. Yes writes the
    ''' minimum value; anything else cancels. Returns True to cancel, including on any error. An
    ''' upper extension of 2 in with a 3 in ring offset prompts, and Yes sets 3 in.
    ''' </summary>
    Public Function InvalidInputs() As Boolean
        Try
            Dim Cancel As Boolean = False
            'Check that Vertical Stiffener extends at least up to the circumferential ring
            If VStiff_Ext_Above_Opening.Inches < CStiff_Above_Opening.Inches Then
                If ValretroBox.Show($"Error, the Vertical Stiffener must extend at least up to the Circumferential Stiffening ring. {Environment.NewLine} Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    VStiff_Ext_Above_Opening.Inches.Value = CStiff_Above_Opening.Inches
                Else
                    Cancel = True
                End If
            ElseIf CStiff.Shape = "FLAT" And CStiff.FlatQty.All = 2 And VStiff_Ext_Above_Opening.Inches < CStiff_Above_Opening.Inches + CStiff.FlatSpacing.Inches + CStiff.FlatThk.Inches Then
                If ValretroBox.Show($"Error, the Vertical Stiffener must extend at least up to top of the Circumferential Stiffening ring. {Environment.NewLine} Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    VStiff_Ext_Above_Opening.Inches.Value = CStiff_Above_Opening.Inches + CStiff.FlatSpacing.Inches + CStiff.FlatThk.Inches
                Else
                    Cancel = True
                End If
            ElseIf VStiff_Ext_Below_Opening.Inches < CStiff_Below_Opening.Inches Then 'Check that Vertical Stiffener extends at least down to the circumferential ring
                If ValretroBox.Show($"Error, The vertical Stiffener must extend at least down to the circumferential ring below the opening.{Environment.NewLine} Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    VStiff_Ext_Below_Opening.Inches.Value = CStiff_Below_Opening.Inches
                Else
                    Cancel = True
                End If
            ElseIf CStiff.Shape = "FLAT" And CStiff.FlatQty.All = 2 And VStiff_Ext_Below_Opening < CStiff_Below_Opening + CStiff.FlatSpacing.Inches + CStiff.FlatThk.Inches Then
                If ValretroBox.Show($"Error, the Vertical Stiffener must extend at least up to bottom of the Circumferential Stiffening ring. {Environment.NewLine} Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    VStiff_Ext_Below_Opening.Inches.Value = CStiff_Below_Opening.Inches + CStiff.FlatSpacing.Inches + CStiff.FlatThk.Inches
                Else
                    Cancel = True
                End If
            ElseIf CStiff_Above_Opening.Inches < 0.5 Then
                If ValretroBox.Show($"Error, the Circumferential Stiffener is too close to the top of the opening, please increase to at least 0.5 in [12 mm].{Environment.NewLine} Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    CStiff_Above_Opening.Inches.Value = 0.5
                Else
                    Cancel = True
                End If
            ElseIf CStiff_Below_Opening.Inches < 0.5 Then
                If ValretroBox.Show($"Error, the Circumferential Stiffener is too close to the bottom of the opening, please increase to at least 0.5 in [12 mm].{Environment.NewLine}Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    CStiff_Below_Opening.Inches.Value = 0.5
                Else
                    Cancel = True
                End If
            ElseIf VStiff_Dist_Beside_Opening.Inches < 0.5 Then
                If ValretroBox.Show($"Error, the Vertical Stiffener is too close to the side Of the opening, please increase to at least 0.5 in [12 mm].{Environment.NewLine}  Do you want the value automatically corrected?", "", MessageBoxButton.YesNo, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel") = MessageBoxResult.Yes Then
                    VStiff_Dist_Beside_Opening.Inches.Value = 0.5
                Else
                    Cancel = True
                End If
            End If
            Return Cancel
        Catch ex As Exception
            Return True
        End Try
    End Function
#End Region

#Region "Weight"
    ''' <summary>
    ''' Duct wall weight in pounds and its COG elevation in feet, summed from flat plates, tilt
    ''' wedges and the pieces inside the shell arc. A refractory lining shrinks the inner size by
    ''' two thicknesses. Any non-positive projection, thickness or size returns 0 with COG 0. Cubic
    ''' inches become pounds through density/1728; the two plates for projection 12 in, height 12 in
    ''' and thickness 0.25 in at 490 weigh 2 × 36 × 490 / 1728 ≈ 20.4 lb.
    ''' </summary>
    Public Function Duct_Wt(ByVal Dens_pcf As Double, ByVal ThkUsed As Double, ByVal IsRefractory As Boolean, ByRef COG_Elev As Double) As Double
        Dim _Height As Double
        Dim _Width As Double
        If IsRefractory Then
            _Height = Height.Inches - 2 * ThkUsed
            _Width = Width.Inches - 2 * ThkUsed
        Else
            _Height = Height.Inches
            _Width = Width.Inches
        End If
        Dim OD_Elev As CommonUnit = FindOD(Elevation, 0).Feet
        COG_Elev = 0
        If Projection.Inches <= 0 Or ThkUsed <= 0 Or _Height <= 0 Or _Width <= 0 Then Return 0
        If Not IsRound Then
            'Top and bottom of rectangular opening
            Dim Wt_Top As Double = 2 * (Projection.Inches * _Height * ThkUsed) * Dens_pcf / 1728
            Dim COG_Wt_top As Double = Elbot.Feet + (_Height / 12) * 0.5 * ValretroFunctions.Cos(Tilt.Degrees, True) - Projection.Feet * 0.5 * ValretroFunctions.Sin(Tilt.Degrees, True)   'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            'Left and right side of rectangular opening
            Dim Wt_left As Double = Projection.Inches * _Width * ThkUsed * Dens_pcf / 1728
            Dim COG_Wt_left As Double = Elbot.Feet + (_Height / 12) * ValretroFunctions.Cos(Tilt.Degrees, True) - Projection.Feet * 0.5 * ValretroFunctions.Sin(Tilt.Degrees, True)  'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid
            Dim Wt_right As Double = Projection * _Width * ThkUsed * Dens_pcf / 1728
            Dim COG_Wt_right As Double = Elbot.Feet - Projection / 12 * 0.5 * ValretroFunctions.Sin(Tilt.Degrees, True)      'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            'Truncated cone portion wt
            Dim TruncConeHt As Double = _Height * ValretroFunctions.Tan(Tilt.Degrees, True)
            Dim Wt_top_Cone As Double = 0.5 * _Height * TruncConeHt * ThkUsed * 2 * Dens_pcf / 1728
            Dim COG_Wt_Top_Cone As Double = Elbot.Feet + 2 / 3 * _Height * ValretroFunctions.Cos(Tilt.Degrees, True) * (1 / 12) + 1 / 3 * TruncConeHt * ValretroFunctions.Sin(Tilt.Degrees, True) * (1 / 12)    'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            Dim Wt_Bot_Cone As Double = TruncConeHt * _Width * ThkUsed * Dens_pcf / 1728
            Dim COG_Wt_Bot_Cone As Double = Elbot.Feet + _Height * ValretroFunctions.Cos(Tilt.Degrees, True) * (1 / 12) + TruncConeHt * ValretroFunctions.Sin(Tilt.Degrees, True) * (1 / 12)    'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            'Stack Cylinder Portion
            Dim CylSolidHt As Double = 0.5 * OD_Elev - ((OD_Elev * 0.5) ^ 2 - (_Width / 24) ^ 2) ^ 0.5
            ' Sloped height of the duct across the shell, H/cos(tilt), in feet.
            Dim XTilt As Double = _Height / (12 * ValretroFunctions.Cos(Tilt.Degrees, True))
            Dim Wt_CylDuct As Double = XTilt * CylSolidHt * (ThkUsed / 12) * 2 * Dens_pcf
            Dim COG_CylDuct As Double = Elbot.Feet + CylSolidHt * ValretroFunctions.Tan(Tilt.Degrees, True) + XTilt * 0.5

            Dim Wt_CylDuctVert As Double = 2 * (_Width / 12 * (CylSolidHt / ValretroFunctions.Cos(Tilt.Degrees, True))) * (ThkUsed / 12) * Dens_pcf

            'Total Breach Weight
            Duct_Wt = Wt_Top + Wt_left + Wt_right + Wt_top_Cone + Wt_Bot_Cone + Wt_CylDuct + Wt_CylDuctVert

            'Calc COG
            COG_Elev += Wt_Top * COG_Wt_top
            COG_Elev += Wt_left * COG_Wt_left
            COG_Elev += Wt_right * COG_Wt_right
            COG_Elev += Wt_top_Cone * COG_Wt_Top_Cone
            COG_Elev += Wt_Bot_Cone * COG_Wt_Bot_Cone
            COG_Elev += Wt_CylDuct * COG_CylDuct
            COG_Elev += Wt_CylDuctVert * COG_CylDuct 'assume it is the same point as the top flat piece
            COG_Elev /= Duct_Wt
        Else
            '90 degree up section of circle
            Dim Wt_PerimCircle As Double = 0.25 * Math.PI * (((_Width / 12) ^ 2) - ((_Width / 12 - ThkUsed / 12) ^ 2)) * Projection.Feet * Dens_pcf
            Dim COG_PerimCircle As Double = Elbot.Feet + ((_Width / 12) * 0.5) * ValretroFunctions.Cos(Tilt.Degrees, True) - Projection.Feet * 0.5 * ValretroFunctions.Sin(Tilt.Degrees, True)   'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            'Truncated cone portion wt
            Dim TruncConeHt As Double = _Width * ValretroFunctions.Tan(Tilt.Degrees, True)
            Dim Wt_top_Cone As Double = 0.25 * Math.PI * (((_Width / 12) ^ 2) - ((_Width / 12 - ThkUsed / 12) ^ 2)) * (0.5 * TruncConeHt / 12) * Dens_pcf
            Dim COG_Wt_Top_Cone As Double = Elbot.Feet + 2 / 3 * _Width * ValretroFunctions.Cos(Tilt.Degrees, True) * (1 / 12) + 1 / 3 * TruncConeHt * ValretroFunctions.Sin(Tilt.Degrees, True) * (1 / 12)    'Use the top of the breach opening since we need this to translate the 2D region into the 3D solid

            'Stack Cylinder Portion
            Dim CylSolidHt As Double = 0.5 * OD_Elev - ((OD_Elev * 0.5) ^ 2 - (_Width / 24) ^ 2) ^ 0.5
            Dim XTilt As Double = _Width / (12 * ValretroFunctions.Cos(Tilt.Degrees, True))
            Dim Wt_Cyl As Double = 0.25 * Math.PI * (((_Width / 12) ^ 2) - ((_Width / 12 - 2 * ThkUsed / 12) ^ 2)) * (0.5 * CylSolidHt) * Dens_pcf
            Dim COG_Cyl As Double = Elbot.Feet + CylSolidHt * ValretroFunctions.Tan(Tilt.Degrees, True) + XTilt * 0.5

            'Total Breach Weight
            Duct_Wt = Wt_PerimCircle + Wt_top_Cone + Wt_Cyl

            'Calc COG
            COG_Elev += Wt_PerimCircle * COG_PerimCircle
            COG_Elev += Wt_top_Cone * COG_Wt_Top_Cone
            COG_Elev += Wt_Cyl * COG_Cyl
            COG_Elev /= Duct_Wt
        End If
        Return Duct_Wt
    End Function
    ''' <summary>
    ''' Negative weight of the shell removed by the opening: the shell annulus area (wall Thk in
    ''' inches) times the arc fraction from Calc_Arc_Total_Angle_Rad, the opening height and the
    ''' density. For refractory, the OD is first reduced by twice the uncorroded wall. The COG is
    ''' the opening's mid elevation.
    ''' </summary>
    Public Function Hole_Wt(ByVal Dens As Double, ByVal Thk As Double, ByVal IsRefractory As Boolean, ByRef COG_Elev As Double) As Double
        Dim OD_Elev As CommonUnit = FindOD(Elevation, 0).Feet
        Dim Used_OD As Double = If(IsRefractory = True, OD_Elev - 2 * FindThk(Elevation, False, 0).Feet, CDbl(OD_Elev))
        Dim Arc_Deg As Double = ValretroFunctions.Calc_Arc_Total_Angle_Rad(CDbl(Width.Feet), Used_OD / 2) * 180 / Math.PI
        Hole_Wt = -(Math.PI / 4) * (Used_OD ^ 2 - (Used_OD - 2 * Thk / 12) ^ 2) * (Arc_Deg / 360) * (Eltop.Feet - Elbot.Feet) * Dens
        COG_Elev = (Eltop.Feet + Elbot.Feet) / 2
    End Function
    ''' <summary>
    ''' Clears and fills four parallel lists with six rows in a fixed order: removed shell, duct,
    ''' flange, vertical stiffeners, upper ring and lower ring, with zeros for absent stiffeners.
    ''' Shell, duct and flange are always added to RisMasses as point loads at their COG. Rings are
    ''' added as point loads, and the vertical stiffeners as a uniform member load, only when their
    ''' area is positive.
    ''' </summary>
    Public Sub Wt_COG(ByRef Wt As List(Of Double), ByRef Wt_Desc1 As List(Of Object), ByRef Wt_Desc2 As List(Of Object), ByRef COG As List(Of Double), RisMasses As ClsRisMembJointLoad_Collection)
        Wt.Clear()
        COG.Clear()
        Wt_Desc1.Clear()
        Wt_Desc2.Clear()
        Dim Dens As Double = 490

        'Remove Hole in Shell Arc
        Dim Wt_Removed As Double
        Dim COG_Removed As Double
        Wt_Removed = Hole_Wt(Dens, FindThk(Elevation, False, 0).Inches, False, COG_Removed)
        Wt.Add(Wt_Removed)
        Wt_Desc1.Add("Removed")
        Wt_Desc2.Add("Shell")
        COG.Add(COG_Removed)
        RisMasses.AddJointLd("Breach Shell", COG_Removed, Wt_Removed, "Dead", Wt_Removed, "Breach(s)", True)

        'Breach Weight
        Dim Wt_Breach As Double
        Dim COG_Breach_Wt As Double
        Wt_Breach = Duct_Wt(Dens, Thickness.Inches, False, COG_Breach_Wt)
        Wt.Add(Wt_Breach)
        Wt_Desc1.Add("Duct")
        Wt_Desc2.Add("")
        COG.Add(COG_Breach_Wt)
        RisMasses.AddJointLd("Breach Duct", COG_Breach_Wt, Wt_Breach, "Dead", Wt_Breach, "Breach(s)", True)

        'Flange weight
        Dim Wt_Flange As Double
        If Not IsRound Then
            ' Frame area of a rectangular flange times its thickness. With W = H = 12 in, a 2 in
            ' flange width and 0.5 in thickness, (256 − 144) × 0.5 × 490 / 1728 ≈ 15.9 lb.
            Wt_Flange = ((Width.Inches + 2 * FlangeWidth.Inches) * ((Height.Inches + 2 * FlangeWidth.Inches)) - Width.Inches * Height.Inches) * FlangeThk.Inches * Dens / 1728
            Wt.Add(Wt_Flange)
            Wt_Desc1.Add("Flange")
            Wt_Desc2.Add("")
            COG.Add(COG_Breach_Wt)
            RisMasses.AddJointLd("Breach Flange", COG_Breach_Wt, Wt_Flange, "Dead", Wt_Flange, "Breach(s)", True)
        Else
            ' A round flange is weighed with the same frame form using equal sides, (W + 2·flange
            ' width)² − W².
            Wt_Flange = (((Width.Inches + 2 * FlangeWidth.Inches) ^ 2) - Width.Inches ^ 2) * FlangeThk.Inches * Dens / 1728
            Wt.Add(Wt_Flange)
            Wt_Desc1.Add("Flange")
            Wt_Desc2.Add("")
            COG.Add(COG_Breach_Wt)
            RisMasses.AddJointLd("Breach Flange", COG_Breach_Wt, Wt_Flange, "Dead", Wt_Flange, "Breach(s)", True)
        End If

        'Vertical Stiffener
        Dim Wt_Vert_Upr As Double
        Dim Wt_Vert_Mdl As Double
        Dim COG_VertMdl As Double
        If IsReinf And VStiff.Shape <> "NONE" Then
            Dim Vstiff_Bar As Stiffener = VStiff

            If Vstiff_Bar.A.SquareInches > 0 Then
                'Vstiff model
                COG_VertMdl = (ELtop_Vstiff + ELbot_Vstiff) / 2 'elev in ft
                ' Per-foot weight of the stiffener pair, A × density / 144 × 2. A = 2 in² gives
                ' about 13.6 lb/ft, and the total covers ELtop_Vstiff to ELbot_Vstiff.
                Wt_Vert_Mdl = Vstiff_Bar.A.SquareInches * Dens * (1 / 144) * 2
                Wt_Vert_Upr = Wt_Vert_Mdl * (ELtop_Vstiff - ELbot_Vstiff)
                'Model as a beam in RISA
                RisMasses.AddMembUni_lb_per_ft("Breach Vert Stiffener", ELtop_Vstiff, ELbot_Vstiff, Wt_Vert_Mdl, "Dead", Wt_Vert_Mdl, "Breach(s)", True)
            Else
                Wt_Vert_Upr = 0
                COG_VertMdl = 0
            End If
        Else
            Wt_Vert_Upr = 0
            COG_VertMdl = 0
        End If
        Wt.Add(Wt_Vert_Upr)
        Wt_Desc1.Add("Vertical")
        Wt_Desc2.Add("Stiff")
        COG.Add(COG_VertMdl)

        'Circumferential Rings
        Dim Wt_Cstiff_Upr As Double
        Dim Wt_Cstiff_Lwr As Double

        Dim COG_ELcstiff_Upr As Double
        Dim COG_ELcstiff_Lwr As Double
        If IsReinf And CStiff.Shape <> "NONE" Then
            Dim Cstiff_Bar As Stiffener = CStiff
            If Cstiff_Bar.A.SquareInches > 0 Then
                'Upper and lower ring
                COG_ELcstiff_Upr = Eltop.Feet + CStiff_Above_Opening.Feet
                COG_ELcstiff_Lwr = Elbot.Feet - CStiff_Below_Opening.Feet
                ' Ring weight = density/144 × A × π × (shell OD + stiffener depth in feet). With A
                ' = 1 in², OD 10 ft and depth 3 in, this gives 3.403 × π × 10.25 ≈ 109.6 lb.
                Dim CstiffRadUpr As Double = FindOD(COG_ELcstiff_Upr, 0).Feet.Value + (Cstiff_Bar.D.Inches / 12)
                Dim CstiffRadBot As Double = FindOD(COG_ELcstiff_Lwr, 0).Feet.Value + (Cstiff_Bar.D.Inches / 12)
                Wt_Cstiff_Upr = Dens / 144 * (Cstiff_Bar.A.SquareInches) * Math.PI * (CstiffRadUpr)
                Wt_Cstiff_Lwr = Dens / 144 * (Cstiff_Bar.A.SquareInches) * Math.PI * (CstiffRadBot)
                RisMasses.AddJointLd("Breach Circ Stiffener", COG_ELcstiff_Upr, Wt_Cstiff_Upr, "Dead", Wt_Cstiff_Upr, "Breach(s)", True)
                RisMasses.AddJointLd("Breach Circ Stiffener", COG_ELcstiff_Lwr, Wt_Cstiff_Lwr, "Dead", Wt_Cstiff_Lwr, "Breach(s)", True)
            Else
                Wt_Cstiff_Lwr = 0
                Wt_Cstiff_Upr = 0
                COG_ELcstiff_Lwr = 0
                COG_ELcstiff_Upr = 0
            End If
        Else
            Wt_Cstiff_Lwr = 0
            Wt_Cstiff_Upr = 0
            COG_ELcstiff_Lwr = 0
            COG_ELcstiff_Upr = 0
        End If
        Wt.Add(Wt_Cstiff_Upr)
        Wt_Desc1.Add("Stiff Ring")
        Wt_Desc2.Add("Upper")
        COG.Add(COG_ELcstiff_Upr)

        Wt.Add(Wt_Cstiff_Lwr)
        Wt_Desc1.Add("Stiff Ring")
        Wt_Desc2.Add("Lower")
        COG.Add(COG_ELcstiff_Lwr)
    End Sub
#End Region
#End Region

End Class
