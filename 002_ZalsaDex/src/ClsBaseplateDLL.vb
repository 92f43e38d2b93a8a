' Models a stack baseplate, anchor chair or support lug as an editable input object. The
' constructor first builds UI descriptors with their visibility rules and loads parallel lookup
' tables. It then copies the caller's dimensions and child objects (washer, concrete, bolt
' material, pretension, plate material) into the instance. Pbolt_STS and FcMax_STS turn the moment
' Mbp and vertical load Vbp into a bolt load and a bearing stress. The private lookup helpers map
' ratios or bolt diameters to tabulated coefficients and standard dimensions. Help and InputEcho
' assemble report collections, and InputEcho returns nothing when BaseplateType is "None".
Imports System.Windows
Imports System.Windows.Media

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput
    Implements IStackWeight

    Implements IWindArea
    Implements IInputEcho

    ''' <summary>
    ''' The descriptors are built first and the passed values are assigned afterwards. Those
    ''' assignments write into existing unit objects through their Inches, PSI, Places2 or All
    ''' views, so each of those objects must already exist here or the assignment throws. _Washer
    ''' replaces the washer instance created earlier in this constructor.
    ''' </summary>
    Public Sub New(_Baseplatetype As String, _OD As Double, _Dbc As Double, _ID As Double, _Dbolt As Double, _Dbh As Double, _Nbolt As Integer, _At As Double, _Hg As Double, _Tg As Double, _Wg As Double, _Ngus As Double, _Tb As Double, _Tt As Double, _BasisBoltDesign As String, _BasisTension As String, _SupportType As String, _friction As Double, StackOD_in As Double, StackThk_in As Double, _Fw As Double, _Washer As ClsPlateWasher, _Concrete As ClsConcrete, _AnchorBoltPretension As ClsAnchorBoltPretension, _BoltMaterial As ClsBoltMatl, _Material As ClsMaterial, WeldUltStress As Double)


        ' Each SetVisibility lambda receives the baseplate itself. The flat dimension shows only
        ' when BaseplateType matches "Single Baseplate with Gussets" exactly.
        Fg = New Units.Length(Me, Html.Subscript("F", "g"), "Gusset Flat Dimension", "On the bottom end of the gusset there is a flat section, this is the dimension of that flat section.", PublicConst.Sign.UnSigned, "Fg") With {
            .SetVisibility = Function(x As ClsBaseplate) (x.BaseplateType.In("Single Baseplate with Gussets")),
            .Col0Color = ColorGusset
        }

        OD = New Units.Length(Me, Html.Subscript("D", "o"), "Outer Diameter", "The outside diameter of the baseplate", PublicConst.Sign.UnSigned, "OD") With {
            .SetVisibility = Function(x As ClsBaseplate) (x.IsBaseplate)
        }

        ' ID is also visible for support chairs, whereas OD requires IsBaseplate.
        ID = New Units.Length(Me, Html.Subscript("D", "i"), "Inside Diameter", "The inside diameter of the baseplate", PublicConst.Sign.UnSigned, "ID") With {
            .SetVisibility = Function(x As ClsBaseplate) (x.IsBaseplate Or x.IsSupportChair)
        }

        ' Visible only for the exact type string "Chair Segmented Plate".
        At = New Units.Length(Me, Html.Subscript("A", "t"), "Width of the Segmented Top Plate", "Width of the segmented top plate that is used to make up the anchor bolt chair.  It must be wide enough to span both gusset plates with the corresponding fillet welds.", PublicConst.Sign.UnSigned, "At") With {
            .SetVisibility = Function(x As ClsBaseplate) (x.BaseplateType = "Chair Segmented Plate")
        }

        ' Visible when the chair type is neither "Support Lug Chair" nor "None", or when a
        ' baseplate exists on a "Concrete Foundation" support. The choices are bound to the
        ' property named BasisTensList.
        BasisTensionUI = New UIDropDown(Me, "BasisTension", Html.Subscript("Basis", "T"),
           "Brownell and Young - This is using the iterative method documented in 'Process Equipment Design' by Brownell and Young.  It considers the interaction between the steel and concrete.  This method can only be utilized if there is a concrete support.  A link to a pdf of this method is provided in the help.  ASME STS-1 - This uses the formula provided in ASME STS-1:  P = 4 • Mbp / (N • Dbc) - Vbp / N  .  This method is automatically used if there is a steel support.", "BasisTensionUI") With {
            .Description = "Tension Calculation Basis",
            .BindItemSource = "BasisTensList",
            .Col0Color = ColorBolt,
            .SetVisibility = Function(x As ClsBaseplate) ((x.SupportChairType.NotIn("Support Lug Chair", "None")) Or ((x.BaseplateType.NotIn("None")) AndAlso x.SupportType = "Concrete Foundation"))
        }

        ' This instance is parented here but is later overwritten by the _Washer argument.
        ' InputEchoFull re-parents whichever washer is held at that time.
        Washer = New ClsPlateWasher With {
            .Parent = Me
        }
        ' ExcludedInputEcho keeps the button out of the standard echo. The washer's own echo is
        ' added separately in InputEchoFull, and only when WasherVisible is Visible.
        WasherUI = New UIButton(Me, NameOf(ButtonWasherText), "Washer",
                                "Click to specify the Plate Washer Dimensions. The plate washer is not included in any baseplate calculations, but it still generally recommended to use a plate washer so that the bolt load can be adequately spread out into the baseplate.", NameOf(WasherUI)) With {
            .Description = "Plate Washer",
            .ClickMethod = AddressOf WasherClick,
            .Col0Color = ColorWasher,
            .SetVisibility = Function(x As ClsBaseplate) (x.BaseplateType.NotIn("Support Lug Chair", "None")),
            .ExcludedInputEcho = True
        }

        ' LBratios serves as the key list for both C1values and C2values through List_Lookup. All
        ' three lists must keep the same count (nine) and the same ordering, or the keys and
        ' values fall out of step.
        LBratios = New List(Of Double) From {0, 0.333, 0.5, 0.666, 1, 1.5, 2, 3, 99999}
        C1values = New List(Of Double) From {0, 0.0078, 0.0293, 0.0558, 0.0972, 0.123, 0.131, 0.133, 0.133}
        C2values = New List(Of Double) From {0.5, 0.428, 0.319, 0.227, 0.119, 0.124, 0.125, 0.125, 0.125}
        ' BLratios (seven entries) keys both gamma lists. Its keys start at 1, which matches the
        ' guard in Gama1 and Gama2 that returns 0 for ratios below 1.
        BLratios = New List(Of Double) From {1, 1.2, 1.4, 1.6, 1.8, 2, 99999}
        Gama1values = New List(Of Double) From {0.565, 0.35, 0.211, 0.125, 0.073, 0.042, 0}
        Gama2values = New List(Of Double) From {0.125, 0.115, 0.085, 0.057, 0.037, 0.023, 0}

        ' Fourteen standard chair bolt diameters key nine dimension lists of equal length. Adding
        ' a diameter means adding one entry to every list at the same position.
        StandardChairDbolt = New List(Of Double) From {0.75, 1, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.25, 2.5, 2.75, 3}
        StandardChairA1 = New List(Of Double) From {1.25, 1.5, 1.625, 1.75, 1.875, 2, 2.125, 2.25, 2.375, 2.5, 2.75, 3, 3.25, 3.5}
        StandardChairB1 = New List(Of Double) From {1.125, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.125, 2.375, 2.625, 2.75, 2.875}
        StandardChairD1 = New List(Of Double) From {3, 3, 3, 3, 3.5, 3.5, 3.5, 3.5, 4, 4, 4, 4.5, 5, 5.5}
        StandardChairE1 = New List(Of Double) From {0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5, 0.5}
        StandardChairG1 = New List(Of Double) From {4, 4, 4, 4, 4.125, 4.25, 4.375, 4.5, 4.75, 5, 5.75, 6.25, 6.75, 7.25}
        StandardChairH1 = New List(Of Double) From {2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.375, 2.5, 2.75, 3, 3, 3.5}
        StandardChairJ1 = New List(Of Double) From {4, 4, 4, 4, 4, 4.5, 4.5, 4.5, 4.5, 5, 5, 5.5, 6, 6}
        StandardChairK1 = New List(Of Double) From {3.5, 3.5, 3.5, 3.5, 3.5, 4, 4, 4, 4, 4.5, 4.5, 5, 5.5, 5.5}
        StandardChairL1 = New List(Of Double) From {0.625, 0.625, 0.625, 0.75, 0.75, 0.75, 0.75, 0.75, 0.75, 0.75, 1, 1, 1, 1}

        ' Seventeen single-baseplate bolt diameters key I2 and I3, and the same equal-length rule
        ' applies.
        StandardSingleDbolt = New List(Of Double) From {0.5, 0.625, 0.75, 0.875, 1, 1.125, 1.25, 1.375, 1.5, 1.625, 1.75, 1.875, 2, 2.25, 2.5, 2.75, 3}
        StandardSingleI2 = New List(Of Double) From {2, 2, 2.125, 2.125, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.25, 2.375, 2.5, 2.75, 3, 3.25, 3.5}
        StandardSingleI3 = New List(Of Double) From {1.5, 1.5, 1.625, 1.625, 1.75, 1.75, 1.75, 1.875, 2, 2.125, 2.25, 2.375, 2.5, 3, 3.25, 3.5, 3.75}

        ' Starts at 0 psi until a value is assigned.
        FcMax = New Units.Stress(Me, Html.SubscriptDouble("f", "c", "max"), "Maximum Allowable Concrete Bearing Stress", Nothing, PublicConst.Sign.Signed, "FcMax") With {
            .SetDefaultValue = Units.Stress.From.[PSI](0)
        }

        ' Cached HTML labels for the thickness symbols, built once here.
        tbtS = Html.Subscript("t", "bt")
        tbcS = Html.Subscript("t", "bc")
        tbS = Html.Subscript("t", "b")


        ' Shown only when SupportType is neither "Support Lug Chair" nor "None" and a baseplate
        ' type other than "None" is set.
        StraddleCenterlines = New Units.Boolean(Me, "Ctr", "Bolts Straddle Center lines", "Check to have the bolt holes straddle center lines (2 Hole), if unchecked holes will be on the centerline (1 Hole). This has no impact on the calculations, it's only used for the graphical representation.", "StraddleCenterlines") With {
            .SetVisibility = Function(x As ClsBaseplate) (Not x.SupportType.In("Support Lug Chair", "None") And Not x.BaseplateType.In("None")),
            .Col0Color = ColorBolt
        }
        Header = "Baseplate"

        BaseplateType = _Baseplatetype
        OD.Inches.Value = _OD
        Dbc.Inches.Value = _Dbc
        ID.Inches.Value = _ID
        Dbolt.Inches.Value = _Dbolt
        Dbh.Inches.Value = _Dbh
        Nbolt.All.Value = _Nbolt
        At.Inches.Value = _At
        Hg.Inches.Value = _Hg
        Tg.Inches.Value = _Tg
        Wg.Inches.Value = _Wg
        ' Convert.ToInt32 rounds to the nearest integer with ties going to even, so 2.5 becomes 2
        ' and 3.5 becomes 4, rather than truncating.
        NumGusset = Convert.ToInt32(_Ngus)
        Tb.Inches.Value = _Tb
        TT.Inches.Value = _Tt

        ' Dstk also feeds the bearing-stress estimate in FcMax_STS.
        Dstk = Units.Length.From.Inches(StackOD_in) 'this is all only going to be used by the Plate Washer, no need for a special struc for this.
        Tstk = Units.Length.From.Inches(StackThk_in)

        Fw.Inches.Value = _Fw
        SupportType = _SupportType
        ' Friction is written through its two-decimal-place view.
        Friction.Places2.Value = _friction

        BasisBoltDesign = _BasisBoltDesign
        BasisTension = _BasisTension


        Washer = _Washer
        Concrete = _Concrete
        AnchorBoltPretension = _AnchorBoltPretension
        BoltMaterial = _BoltMaterial

        MaterialBP = _Material

        DisableValidation = False

        ' The weld ultimate stress is taken in psi.
        Fuw.PSI.Value = WeldUltStress

        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Returns a single elevation, Hg converted to feet, for example 18 in giving 1.5. For "None"
    ''' it returns an empty array, so no elevation is contributed.
    ''' </summary>
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        If BaseplateType.NotIn("None") Then
            Return {Hg.Feet.Value}
        End If
        Return New Double() {}
    End Function

    ''' <summary>
    ''' Delegates to the shared WPF editor under the title "Baseplate" and returns that editor's
    ''' Boolean result.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return WPFUserInputEyeshot.Edit(Me, "Baseplate")
    End Function

    ''' <summary>
    ''' Computes 4·Mbp/(N·Dbc) − Vbp/N and clamps the result at zero, so net compression gives no
    ''' bolt load. For example, Mbp = 1,200,000 lb·in, N = 8, Dbc = 30 in and Vbp = 40,000 lb give
    ''' 20,000 − 5,000 = 15,000 lb. Positive Vbp is compression, per the loads heading in
    ''' InputEchoFull.
    ''' </summary>
    Public Function Pbolt_STS() As Units.Force
        Return New Units.Force(Me, Html.Subscript("P", "bolt"), $"Max Bolt Load 4•{Mbp}/({Nbolt}•{Dbc})-{Vbp}/{Nbolt} ≥ 0 [STS Eq 4-18]", Nothing, PublicConst.Sign.Signed, "Pbolt_STS") With {
            .SetDefaultValue = Units.Force.From.Pounds(Math.Max(0, 4 * Mbp.PoundInch / (Nbolt.All * Dbc.Inches.Value) - Vbp.Pounds / Nbolt.All))
        }
    End Function

    ''' <summary>
    ''' The code divides each term by the bearing width separately: 4·Mbp/(π·Dstk²·w) +
    ''' Vbp/(π·Dstk·w), where w = (OD−ID)·0.5. This is algebraically the bracketed form shown in the
    ''' label. For example, Mbp = 1,200,000 lb·in, Dstk = 60 in and OD−ID = 12 in (w = 6) give about
    ''' 70.7 psi, and Vbp = 40,000 lb adds about 35.4 psi, for roughly 106 psi. Negative totals
    ''' clamp to 0, and the metric display defaults to kPa.
    ''' </summary>
    Public Function FcMax_STS() As Units.Stress
        Return New Units.Stress(Me, Html.SubscriptDouble("F", "c", "max"), Html.Superscript($"[4•{Mbp}/(π•{Dstk}", "2") & $") + {Vbp}/(π•{Dstk})] / [({OD}-{ID})•0.5] ≥0", Nothing, PublicConst.Sign.Signed, "FcMax_STS") With {
            .SetDefaultValue = Units.Stress.From.[PSI](Math.Max(0, 4 * Mbp.PoundInch / (Math.PI * Dstk.Inches ^ 2 * (OD.Inches.Value - ID.Inches.Value) * 0.5) + Vbp.Pounds / (Math.PI * Dstk.Inches * (OD.Inches.Value - ID.Inches.Value) * 0.5))),
            .SetDefaultMetric = "KPa"
        }
    End Function

    ''' <summary>
    ''' Negative ratios are raised to 0, the first key, so the lookup never goes below the table.
    ''' CC2val does the same against C2values.
    ''' </summary>
    Private Function CC1val(lbratio As Double) As Double
        Return ValretroFunctions.List_Lookup(LBratios, C1values, Math.Max(lbratio, 0))
    End Function
    Private Function CC2val(lbratio As Double) As Double
        Return ValretroFunctions.List_Lookup(LBratios, C2values, Math.Max(lbratio, 0))
    End Function
    ''' <summary>
    ''' Ratios under 1 return 0 without a lookup, because the BLratios keys begin at 1. Gama2
    ''' follows the same rule.
    ''' </summary>
    Private Function Gama1(blratio As Double) As Double
        If blratio >= 1 Then
            Return ValretroFunctions.List_Lookup(BLratios, Gama1values, blratio)
        Else
            Return 0
        End If
    End Function
    Private Function Gama2(blratio As Double) As Double
        If blratio >= 1 Then
            Return ValretroFunctions.List_Lookup(BLratios, Gama2values, blratio)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Each of the nine dimensions is looked up separately against the fourteen-entry diameter key
    ''' list using the same bolt diameter.
    ''' </summary>
    Private Function StandardChairDims(BoltDia As Double) As StandardChairStruc
        Return New StandardChairStruc With {
            .A1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairA1, BoltDia),
            .B1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairB1, BoltDia),
            .D1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairD1, BoltDia),
            .E1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairE1, BoltDia),
            .G1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairG1, BoltDia),
            .H1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairH1, BoltDia),
            .J1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairJ1, BoltDia),
            .K1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairK1, BoltDia),
            .L1 = ValretroFunctions.List_Lookup(StandardChairDbolt, StandardChairL1, BoltDia)
        }
    End Function
    ''' <summary>
    ''' Looks up I2 and I3 against the seventeen-entry single-baseplate diameter list.
    ''' </summary>
    Private Function StandardSingleDims(BoltDia As Double) As StandardSingleStruc
        Return New StandardSingleStruc With {
            .I2 = ValretroFunctions.List_Lookup(StandardSingleDbolt, StandardSingleI2, BoltDia),
            .I3 = ValretroFunctions.List_Lookup(StandardSingleDbolt, StandardSingleI3, BoltDia)
        }
    End Function

    ''' <summary>
    ''' Builds the help in two parts. The first is a section of intro text, reference links and
    ''' seven labelled design images, wrapped by the standard help builder. The help of the child
    ''' objects is then appended in a fixed order: concrete, bolt material, pretension, washer, then
    ''' 3D graphics.
    ''' </summary>
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim output As New ClsOutput_Collection

            Dim sect As New ClsOutput_Collection
            sect.AddBlank()
            sect.AddLineMulti("These resources were used To derive the baseplate calculation which Is performed: ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            sect.AddBlank()
            sect.addURL("", "http://www.vendorsite.example/downloads/software/Brownell_and_Youg_Baseplate_Design.pdf", "Brownell & Young 'Process Equipment Design' (Out of Publication)")
            sect.addURL("", "http://www.supercivilcd.com/FRICTION.htm", "Typical Friction Values")
            sect.AddBlank()
            sect.AddHdr(TOCLevel + 1, "Baseplate Articles", "Baseplate Articles", "", "NEUTRAL")
            sect.AddBlank()
            sect.AddLineMulti("Here are some articles related to base plates which could be helpful:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            sect.AddBlank()
            sect.addURL("", "https://www.vendorsite.example/anchor-bolt-design/", "Anchor Bolt Design")
            sect.addURL("", "https://support.vendorsite.example/a/solutions/articles/43000626856", "How to design a solid baseplate")
            sect.addURL("", "https://support.vendorsite.example/a/solutions/articles/43000650854", "Baseplate Calculation Revisions")
            sect.addURL("", "https://www.vendorsite.example/anchor-bolt-pretension/", "Anchor Bolt Pretension")

            sect.AddBlank()
            sect.AddLineMulti("There are countless variations on baseplate designs, and so it is not realistic to include every possible option.  We have chosen some of the most common designs and those are included:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            sect.AddBlank()
            sect.AddLine("Single Baseplate No Gussets:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("Single0Gus", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Single Baseplate with 1 Gusset per Bolt:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("Single1Gus", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Single Baseplate with 2 Gussets per Bolt:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("Single2Gus", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Anchor Chair with 1 Gusset per Bolt:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("ChairCont1Gus", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Anchor Chair with 2 Gussets per Bolt:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("ChairCont2Gus", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Anchor Chair with Segmented Top Plate:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("ChairSeg", 350, HorizontalAlignment.Center)
            sect.AddBlank()
            sect.AddLine("Support Lug Chair:", Colors.Blue, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
            sect.addImage("SupportLug", 350, HorizontalAlignment.Center)

            ' The finished section is passed through sect.With before the reference is dropped.
            output.Add(HelpBuilders.HelpBuilder.Standard(UserInput, "Baseplate", "Baseplate, Anchor Chair and Support Lug", "", "", sect.With, TOCLevel, HeaderTextHorizontalAlignment))
            sect = Nothing

            With output
                .AddBlank()
                .Add(Concrete.Help(TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                .Add(BoltMaterial.Help(TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                .Add(AnchorBoltPretension.Help(TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                .Add(Washer.Help(TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                .Add(Eyeshot3D.HelpEyeshot("Baseplate 3D Graphics", TOCLevel, HeaderTextHorizontalAlignment))
                .AddBlank()
                Return .With
            End With

        End Get
    End Property

    ''' <summary>
    ''' "None" yields an empty collection. Otherwise the full echo is produced with a TOC entry and
    ''' title prefixed by the riser type, and with loads omitted.
    ''' </summary>
    Public Function InputEcho(TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        If BaseplateType = "None" Then
            Return New ClsOutput_Collection
        Else
            Return InputEchoFull(TOCLevel, $"{Riser.RiserType}Baseplate", $"{Riser.RiserType}Baseplate", False)
        End If
    End Function
    ''' <summary>
    ''' Returns an empty collection for "None". Otherwise sections appear in a fixed order: standard
    ''' inputs, optional loads, stack size, bolt material, pretension, optional washer, optional
    ''' concrete, plate material.
    ''' </summary>
    Public Function InputEchoFull(Optional TOCLevel As Integer = 1, Optional TOCEntry As String = "", Optional Title As String = "", Optional IncludeLoads As Boolean = True) As ClsOutput_Collection
        Dim output As New ClsOutput_Collection

        If BaseplateType = "None" Then Return output.With

        ' The bold "Inputs" line is added only when no TOC entry is supplied.
        If ValretroFunctions.IsBlank(TOCEntry) Then output.AddLine("Inputs",,,, General.HTMLFontStyle.Bold)

        output.Add(InputEchoBuilder.Standard(Me, TOCLevel, TOCEntry, Title, "", "", True, Nothing, 12, General.HTMLFontStyle.Bold, True))
        output.AddBlank()

        ' Loads are included by default; InputEcho turns them off.
        If IncludeLoads Then
            output.addline("Loads: (+ Vertical Load = Compression)", , , , General.HTMLFontStyle.Bold)
            output.addentries2Col(Mbp, Vbp, Sbp)
            output.AddBlank()
        End If

        output.addline("Stack Dimensions:", , , , General.HTMLFontStyle.Bold)
        output.addentries2col(Dstk, Tstk)
        output.AddBlank()

        output.Add(BoltMaterial.InputEcho)
        output.AddBlank()

        ' The pretension object's Parent is set to this baseplate each time, before its echo is
        ' built. The washer receives the same treatment when it is shown.
        AnchorBoltPretension.Parent = Me
        output.Add(AnchorBoltPretension.InputEcho)
        output.AddBlank()

        If WasherVisible = Visibility.Visible Then
            Washer.Parent = Me
            output.Add(Washer.InputEcho)
            output.AddBlank()
        End If

        ' Concrete is echoed only when ConcreteUI's internal visibility converts to True.
        If ConcreteUI.InternalVisibility.ToBoolean Then
            output.Add(Concrete.InputEcho)
            output.AddBlank()
        End If

        ' The plate material echo always comes last, with no trailing blank line.
        output.Add(MaterialBP.InputEcho)

        Return output.With
    End Function


End Class
