' Holds the inputs and defaults for a stack baseplate or anchor bolt chair, and feeds them to the
' rest of the partial class and to the input screens. The constructor builds each input entry with
' a visibility rule keyed to BaseplateType, SupportType or SupportChairType, fills the lookup
' lists, and then assigns defaults. StandardDimensions asks for a nominal bolt diameter and
' overwrites the plate, gusset and washer sizes for the chosen baseplate type. The Pw, Pl, Pdh and
' Pt properties store nothing themselves; they read and write the shared Washer object in inches.
' Because of that, Washer must exist before any of these properties is touched.
Imports System.ComponentModel
Imports System.Windows
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.Units

<Serializable()> Partial Public Class ClsBaseplate : Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho
    ''' <summary>
    ''' HTML-subscripted labels for the thickness symbols, built once in the constructor so other
    ''' members of the class can reuse them.
    ''' </summary>
    Private tbS, tbcS, tbtS As String

    ''' <summary>
    ''' Builds a new array on every read, listing the entries this object exposes as user input;
    ''' FcMax is not among them.
    ''' </summary>
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {BasePlateTypeUI, StandardlUI, SupportTypeUI, ConcreteUI, Friction, BoltMatlUI, BasisTensionUI, BasisBoltDesignUI,
                    PretensionUI, Nbolt, Dbolt, Dbh, CAbolt, StraddleCenterlines, MaterialUI, Caplt,
                    ID, Dbc, OD, Tb, TT, At, Fw, Fuw, NumGussetUI, Hg, Tg, Wg, Fg, WasherUI}
        End Get
    End Property

    ''' <summary>
    ''' Visible only for "Single Baseplate with Gussets", as set in the constructor.
    ''' </summary>
    Public Property Fg As Length

#Region " Properties "

    Public Property OD As Length

    Public Property ID As Length

    Public Property At As Length

    ''' <summary>
    ''' The setter replaces any value not in BasisTensList with the first entry, "Brownell &amp;
    ''' Young", so a null or misspelled value never gets stored, and it then revalidates.
    ''' </summary>
    Public Property BasisTension As String
        Set(value As String)
            If value.NotIn(Me.BasisTensList) Then value = Me.BasisTensList.First
            _BasisTension = value
            Validate()
        End Set
        Get
            ' For any support other than "Concrete Foundation", the stored choice is ignored and
            ' "ASME STS-1" is returned, even though _BasisTension keeps its old value.
            If SupportType.NotIn("Concrete Foundation") Then Return "ASME STS-1"
            Return _BasisTension
        End Get
    End Property
    Private _BasisTension As String

    ''' <summary>
    ''' A new two-item array is built on every read; its first item is the fallback used by the
    ''' BasisTension setter.
    ''' </summary>
    Public ReadOnly Property BasisTensList As IEnumerable(Of String)
        Get
            Return {"Brownell & Young", "ASME STS-1"}
        End Get
    End Property
    'Brownell and Young - This is using the iterative method documented in 'Process Equipment Design' by Brownell and Young.  It considers the interaction between the steel and concrete.  This method can only be utilized if there is a concrete support.  A link to a pdf of this method is provided in the help.
    'ASME STS-1 - This uses the formula provided in ASME STS-1:  P = 4 • Mbp / (N • Dbc) - Vbp / N  .  This method is automatically used if there is a steel support.

    Public Property BasisTensionUI As UIDropDown

    ''' <summary>
    ''' Created in the constructor before the washer defaults are assigned; the Pw, Pl, Pdh and Pt
    ''' properties below fail if it is missing.
    ''' </summary>
    Public Property Washer As ClsPlateWasher

    ''' <summary>
    ''' Width of the washer in inches, passed straight through to Washer.Width with no unit
    ''' conversion.
    ''' </summary>
    Public Property Pw As Double
        Set(value As Double)
            Washer.Width.Inches.Value = value
        End Set
        Get
            Return Washer.Width.Inches.Value
        End Get
    End Property

    Public Property Pl As Double
        Set(value As Double)
            Washer.Length.Inches.Value = value
        End Set
        Get
            Return Washer.Length.Inches.Value
        End Get
    End Property

    Public Property Pdh As Double
        Set(value As Double)
            Washer.HoleDia.Inches.Value = value
        End Set
        Get
            Return Washer.HoleDia.Inches.Value
        End Get
    End Property

    Public Property Pt As Double
        Set(value As Double)
            Washer.Thickness.Inches.Value = value
        End Set
        Get
            Return Washer.Thickness.Inches.Value
        End Get
    End Property

    Public ReadOnly Property ButtonWasherText As String
        Get
            Return Washer.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' The washer is hidden only for the "Support Lug Chair" and "None" baseplate types, which
    ''' matches the WasherUI visibility rule.
    ''' </summary>
    Public ReadOnly Property WasherVisible As Visibility
        Get
            Return Me.BaseplateType.NotIn("Support Lug Chair", "None").ToVisibility
        End Get
    End Property

    Public Property WasherUI As UIButton

    ''' <summary>
    ''' Washer.Edit returns True only when the dialog changed something, and only then does the
    ''' whole object revalidate.
    ''' </summary>
    Private Sub WasherClick()
        If Washer.Edit Then Validate()
    End Sub

    ''' <summary>
    ''' The button caption for this object is the baseplate type itself.
    ''' </summary>
    Public Overrides ReadOnly Property ButtonText As String
        Get
            Return BaseplateType
        End Get
    End Property

    Protected Overrides Sub StandardDimensions()
        MyBase.StandardDimensions()

        ' With no stack diameter, every derived size would be meaningless, so the method returns
        ' before prompting.
        If Dstk.Feet.Value <= 0 Then Return 'no Dstk defined

        'get the Dbolt from user
        Dim Db As Double = Dbolt.Inches.Value
        Const sTitle As String = "Generate Standard Baseplate Dimensions"
        Dim Success As Boolean = EditValues.SingleInput(Db, PublicConst.UITypes.DoubleU, PublicUnits.Unit.Length.In_mm, "Db",
 "Enter the Anchor Bolt Nominal Diameter, and the standard dimensions will be generated based upon this value.",
 "Nominal Bolt Diameter", sTitle, True, "Parameters", "Description", "Value", "Units", True, True, True, True, 10)

        ' Db is copied to Dbolt whatever Success is; only the later dimension updates depend on
        ' Success.
        Dbolt.Inches.Value = Db 'this value is returned from the edit method

        If Success Then

            'set the baseplate dimensions
            Select Case BaseplateType
                Case "Single Baseplate", "Single Baseplate with Gussets"

                    Dim [Single] As StandardSingleStruc = StandardSingleDims(Db)

                    ' Each standard layout needs at least four bolts, so a smaller count is raised
                    ' to 4 and a larger one is kept.
                    If Nbolt.All < 4 Then Nbolt.All.Value = 4

                    ' Example: a 48 in stack with I2 = 2.25 and I3 = 1.75 gives OD = 48 + 2·4 = 56
                    ' in, Dbc = 48 + 4.5 = 52.5 in, and ID = 46 in.
                    OD.Inches.Value = Dstk.Inches + 2 * ([Single].I2 + [Single].I3)
                    ID.Inches.Value = Dstk.Inches - 2
                    Dbc.Inches.Value = Dstk.Inches + 2 * [Single].I2
                    ' The bolt hole gets 0.125 in clearance over the bolt in English units and
                    ' 0.1181 in otherwise.
                    Dbh.Inches.Value = If(GlobalVars.UnitsGlobal = "ENGLISH", Dbolt.Inches.Value + 0.125, Dbolt.Inches.Value + 0.11811023622047245)
                    ' Gusset width steps with the bolt size: 2.5 in below a 1 in bolt, 5 in from 1
                    ' to 3 in, and 1 in more for each inch beyond 3. For example, a 3.5 in bolt
                    ' gives 5.5 in.
                    If Dbolt.Inches.Value < 1 Then
                        Wg.Inches.Value = 2.5
                    ElseIf Dbolt.Inches.Value > 3 Then
                        Wg.Inches.Value = 5 + Dbolt.Inches.Value - 3
                    Else
                        Wg.Inches.Value = 5
                    End If
                    Hg.Inches.Value = 6
                    Tb.Inches.Value = 1
                    Tg.Inches.Value = 0.5
                    Fw.Inches.Value = FilletWeldDims.MaximumSize
                    ' The single baseplate types clear the washer; the chair types set a
                    ' rectangular washer sized from the chair table.
                    Washer.WasherType = "None"

                Case "Chair Continuous Plate", "Chair Segmented Plate"

                    Dim chair As StandardChairStruc = StandardChairDims(Db)

                    If Nbolt.All < 4 Then Nbolt.All.Value = 4

                    ' Here OD and ID sit symmetrically, G1 outside and G1 inside the stack
                    ' diameter, and the bolt circle lies H1 outside the stack.
                    OD.Inches.Value = Dstk.Inches + chair.G1 * 2
                    ID.Inches.Value = Dstk.Inches - chair.G1 * 2
                    Dbc.Inches.Value = Dstk.Inches + 2 * chair.H1
                    Hg.Inches.Value = 12
                    Wg.Inches.Value = chair.D1
                    ' The segmented top plate is made 3 in wider than the gusset spacing so that
                    ' it can span both gussets and their welds.
                    At.Inches.Value = Wg.Inches.Value + 3
                    Washer.WasherType = "Rectangular"
                    Pl = chair.J1
                    Pw = chair.K1
                    Pt = chair.L1
                    ' On chairs, the small bolt clearance goes to the washer hole, while the chair
                    ' hole itself gets a flat 0.5 in over the bolt.
                    Pdh = If(GlobalVars.UnitsGlobal = "ENGLISH", Dbolt.Inches.Value + 0.125, Dbolt.Inches.Value + 0.11811023622047245)
                    Dbh.Inches.Value = Dbolt.Inches.Value + 0.5
                    Tb.Inches.Value = 1
                    TT.Inches.Value = 1
                    Tg.Inches.Value = 0.5
            End Select

        End If
    End Sub

#End Region

#Region " Constants "

    ''' <summary>
    ''' Lookup lists filled in the constructor. The lists in each group have the same length (9, 7,
    ''' 14 and 17 entries), so entries at the same index form one row, and the 99999 entries close
    ''' the ratio lists.
    ''' </summary>
    Private ReadOnly Property LBratios As List(Of Double)
    Private ReadOnly Property C1values As List(Of Double)
    Private ReadOnly Property C2values As List(Of Double)
    Private ReadOnly Property BLratios As List(Of Double)
    Private ReadOnly Property Gama1values As List(Of Double)
    Private ReadOnly Property Gama2values As List(Of Double)

    Private ReadOnly Property StandardChairDbolt As List(Of Double)
    Private ReadOnly Property StandardChairA1 As List(Of Double)
    Private ReadOnly Property StandardChairB1 As List(Of Double)
    Private ReadOnly Property StandardChairD1 As List(Of Double)
    Private ReadOnly Property StandardChairE1 As List(Of Double)
    Private ReadOnly Property StandardChairG1 As List(Of Double)
    Private ReadOnly Property StandardChairH1 As List(Of Double)
    Private ReadOnly Property StandardChairJ1 As List(Of Double)
    Private ReadOnly Property StandardChairK1 As List(Of Double)
    Private ReadOnly Property StandardChairL1 As List(Of Double)
    Private ReadOnly Property StandardSingleDbolt As List(Of Double)
    Private ReadOnly Property StandardSingleI2 As List(Of Double)
    Private ReadOnly Property StandardSingleI3 As List(Of Double)
    ''' <summary>
    ''' Defaults to 0 psi and is signed, unlike the unsigned length inputs.
    ''' </summary>
    Public Property FcMax As Stress

#End Region

#Region " Variables "

    ''' <summary>
    ''' Recomputed on each read from the current BasisBoltDesign, so it always follows the latest
    ''' design basis.
    ''' </summary>
    Private ReadOnly Property Abolt As Area
        Get
            Return Bolt.BoltAreaFromBasis(BasisBoltDesign, True, "Abolt").MoveTo(Me, "Abolt")
        End Get
    End Property

    Private ReadOnly Property Pallow As Force
        Get
            ' The tensile allowance depends on the seismic flag, the ASD setting, the support type
            ' and SF; the SF output is added to the report lines only when SF has a parameter.
            Dim Allow As Entry(Of Double) = Bolt.Tensile_Strength(BasisBoltDesign, IsSeismicLoad, ASD, SupportType, SF, Html.Subscript("P", "allow")).MoveTo(Me, "Pallow")
            If Not IsBlank(SF.Parameter) Then Allow.OutputPre.Add(SF.Output)
            Return Allow
        End Get
    End Property

#End Region

    Public Sub New()
        MyBase.New()

        ' Each entry's SetVisibility lambda receives this baseplate and decides from its current
        ' type strings whether the input is shown.
        Fg = New Length(Me, Html.Subscript("F", "g"), "Gusset Flat Dimension", "On the bottom end of the gusset there is a flat section, this is the dimension of that flat section.",
                        PublicConst.Sign.UnSigned, NameOf(Fg)) With {.SetVisibility = Function(x As ClsBaseplate) x.BaseplateType.In("Single Baseplate with Gussets"), .Col0Color = Me.ColorGusset}
        OD = New Length(Me, Html.Subscript("D", "o"), "Outer Diameter", "The outside diameter of the baseplate",
                        PublicConst.Sign.UnSigned, NameOf(OD)) With {.SetVisibility = Function(x As ClsBaseplate) x.IsBaseplate}
        ID = New Length(Me, Html.Subscript("D", "i"), "Inside Diameter", "The inside diameter of the baseplate",
                        PublicConst.Sign.UnSigned, NameOf(ID)) With {.SetVisibility = Function(x As ClsBaseplate) (x.IsBaseplate Or x.IsSupportChair)}
        At = New Length(Me, Html.Subscript("A", "t"), "Width of the Segmented Top Plate",
        "Width of the segmented top plate that is used to make up the anchor bolt chair.  It must be wide enough to span both gusset plates with the corresponding fillet welds.",
        PublicConst.Sign.UnSigned, NameOf(At)) With {.SetVisibility = Function(x As ClsBaseplate) x.BaseplateType = "Chair Segmented Plate"}
        ' AndAlso binds tighter than Or, so this rule reads: the chair type is not lug chair or
        ' None, or else the baseplate is not None and sits on a concrete foundation.
        BasisTensionUI = New UIDropDown(Me, NameOf(BasisTension), Html.Subscript("Basis", "T"),
        "Brownell and Young - This is using the iterative method documented in 'Process Equipment Design' by Brownell and Young.  It considers the interaction between the steel and concrete.  This method can only be utilized if there is a concrete support.  A link to a pdf of this method is provided in the help.  " &
        "ASME STS-1 - This uses the formula provided in ASME STS-1:  P = 4 • Mbp / (N • Dbc) - Vbp / N  .  This method is automatically used if there is a steel support.", "BasisTensionUI") With {.Description = "Tension Calculation Basis", .BindItemSource = NameOf(BasisTensList), .Col0Color = ColorBolt, .SetVisibility = Function(x As ClsBaseplate) (x.SupportChairType.NotIn({"Support Lug Chair", "None"}) Or x.BaseplateType.NotIn("None") AndAlso x.SupportType = "Concrete Foundation")}
        ' Must come before WasherUI, whose caption is bound to ButtonWasherText and so reads
        ' Washer.ButtonText.
        Washer = New ClsPlateWasher With {.Parent = Me}
        ' ExcludedInputEcho keeps the washer button out of the input echo; the washer's sizes are
        ' reached only through its own dialog.
        WasherUI = New UIButton(Me, NameOf(ButtonWasherText), "Washer",
                    "Click to specify the Plate Washer Dimensions. The plate washer is not included in any baseplate calculations, but it still generally recommended to use a plate " &
                    "washer so that the bolt load can be adequately spread out into the baseplate.", NameOf(WasherUI)) With {.Description = "Plate Washer", .ClickMethod = AddressOf WasherClick,
           .Col0Color = ColorWasher, .SetVisibility = Function(x As ClsBaseplate) x.BaseplateType.NotIn("Support Lug Chair", "None"), .ExcludedInputEcho = True}

        ' Tables run in parallel: each ratio lines up with the C1 and C2 value at the same index.
        _LBratios = New List(Of Double) From {0, 0.333, 0.5, 0.666, 1, 1.5, 2, 3, 99999}
        _C1values = New List(Of Double) From {0, 0.0078, 0.0293, 0.0558, 0.0972, 0.123, 0.131, 0.133, 0.133}
        _C2values = New List(Of Double) From {0.5, 0.428, 0.319, 0.227, 0.119, 0.124, 0.125, 0.125, 0.125}

        ' The Gama1 and Gama2 values fall to 0 at the open-ended last ratio.
        _BLratios = New List(Of Double) From {1, 1.2, 1.4, 1.6, 1.8, 2, 99999}
        _Gama1values = New List(Of Double) From {0.565, 0.35, 0.211, 0.125, 0.073, 0.042, 0}
        _Gama2values = New List(Of Double) From {0.125, 0.115, 0.085, 0.057, 0.037, 0.023, 0}

        ' Chair rows are indexed by nominal bolt diameter from 0.75 to 3 in; every chair list has
        ' 14 entries.
        _StandardChairDbolt = New List(Of Double) From {0.75, 1, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.25, 2.5, 2.75, 3}
        _StandardChairA1 = New List(Of Double) From {1.25, 1.5, 1.625, 1.75, 1.875, 2, 2.125, 2.25, 2.375, 2.5, 2.75, 3, 3.25, 3.5}
        _StandardChairB1 = New List(Of Double) From {1.125, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.125, 2.375, 2.625, 2.75, 2.875}
        _StandardChairD1 = New List(Of Double) From {3, 3, 3, 3, 3.5, 3.5, 3.5, 3.5, 4, 4, 4, 4.5, 5, 5.5}
        _StandardChairE1 = New List(Of Double) From {0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5}
        _StandardChairG1 = New List(Of Double) From {4, 4, 4, 4, 4.125, 4.25, 4.375, 4.5, 4.75, 5, 5.75, 6.25, 6.75, 7.25}
        _StandardChairH1 = New List(Of Double) From {2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.375, 2.5, 2.75, 3, 3, 3.5}
        _StandardChairJ1 = New List(Of Double) From {4, 4, 4, 4, 4, 4.5, 4.5, 4.5, 4.5, 5, 5, 5.5, 6, 6}
        _StandardChairK1 = New List(Of Double) From {3.5, 3.5, 3.5, 3.5, 3.5, 4, 4, 4, 4, 4.5, 4.5, 5, 5.5, 5.5}
        _StandardChairL1 = New List(Of Double) From {0.625, 0.625, 0.625, 0.75, 0.75, 0.75, 0.75, 0.75, 0.75, 0.75, 1, 1, 1, 1}

        ' Single-plate rows cover bolts from 0.5 to 3 in, one more small size range than the chair
        ' table, with 17 entries per list.
        _StandardSingleDbolt = New List(Of Double) From {0.5, 0.625, 0.75, 0.875, 1, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.25, 2.5, 2.75, 3}
        _StandardSingleI2 = New List(Of Double) From {2, 2, 2.125, 2.125, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.375, 2.5, 2.75, 3, 3.25, 3.5}
        _StandardSingleI3 = New List(Of Double) From {1.5, 1.5, 1.625, 1.625, 1.75, 1.75, 1.75, 1.875, 2, 2.125, 2.25, 2.375, 2.5, 3, 3.25, 3.5, 3.75}

        FcMax = New Stress(Me, Html.SubscriptDouble("f", "c", "max"), "Maximum Allowable Concrete Bearing Stress", Nothing, PublicConst.Sign.Signed, NameOf(FcMax)) With {.SetDefaultValue = Stress.From.PSI(0)}
        tbtS = Html.Subscript("t", "bt")
        tbcS = Html.Subscript("t", "bc")
        tbS = Html.Subscript("t", "b")

        ' Visibility here tests SupportType against the lug chair and None names, and tests
        ' BaseplateType only against None.
        StraddleCenterlines = New Units.Boolean(Me, "Ctr", "Bolts Straddle Center lines",
        "Check to have the bolt holes straddle center lines (2 Hole), if unchecked holes will be on the centerline (1 Hole). This has no impact on the calculations, it's only used for the graphical representation.", NameOf(StraddleCenterlines)) With {.SetVisibility = Function(x As ClsBaseplate) Not x.SupportType.In("Support Lug Chair", "None") And Not x.BaseplateType.In("None"), .Col0Color = ColorBolt}

        'set the defaults
        Header = "Baseplate"
        ' The default type is "None", so most dimensional inputs start hidden by their visibility
        ' rules.
        BaseplateType = "None"
        ID.Inches.Value = 0
        OD.Inches.Value = 0
        Dbc.Inches.Value = 0
        NumGusset = 2
        Nbolt.All.Value = 12
        Dbolt.Inches.Value = 1
        ' With the default 1 in bolt, the hole becomes 1.5 in, and the washer hole set below
        ' becomes 1.125 in.
        Dbh.Inches.Value = Dbolt.Inches.Value + 0.5
        FboltUlt.PSI.Value = 58000
        ' This goes through the validating setter, and it is assigned before SupportType, so the
        ' getter's steel-support override takes effect only once SupportType is set.
        BasisTension = "Brownell & Young"
        BasisBoltDesign = "Brownell & Young"
        At.Inches.Value = 6
        Fyh.PSI.Value = 36000
        Tb.Inches.Value = 1
        TT.Inches.Value = 1
        U.Places1.Value = 0.3
        Hg.Inches.Value = 12
        Tg.Inches.Value = 0.5
        Wg.Inches.Value = 4
        Fg.Inches.Value = 1
        TempH = 70
        Eh.PSI.Value = 29300000
        Density = 490
        CAbolt.Inches.Value = 0
        Caplt.Inches.Value = 0
        MaterialBPSpec = "SA-36"
        ' These go straight into Washer, which was created above, and give a 4 × 4 × 0.75 in plate
        ' washer.
        Pw = 4
        Pl = 4
        Pdh = Dbolt.Inches.Value + 0.125
        Pt = 0.75
        Fw.Inches.Value = 0.25
        Fuw.PSI.Value = 70000
        MaterialBolt = "F1554 Gr. 36"
        SupportType = "Concrete Foundation"
        Friction.Places2.Value = 0.4
        AnchorBoltPretension.Percentage = 0
        AnchorBoltPretension.BoltSteelSleeves.Value = False
        Me.Layer = "Baseplate"
        ' Set once every default above has been assigned.
        Me.DisableValidation = False

    End Sub

End Class
