' Models an optional flare tip at the top of the stack as an appurtenance. It holds the tip's
' inputs, checks them, reports them, adds its dead weight as a uniform load and draws it in 3D,
' but it computes no stresses for the tip. The tip's position is always derived: its top is
' RiserHt and its bottom sits one FlareLength below that, so every elevation, load and graphic
' follows those two values. The Type code (NONE, SINGLE or MULTI) decides which inputs are shown
' and validated, what geometry is drawn, and whether weight, elevations and input echo are
' produced at all. The constructor creates the entry objects before applying defaults, because
' setting Type calls Validate, which reads those objects and refreshes the bound UI.
Imports System.Windows
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics

Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.Rendering

<Serializable>
Public Class ClsFlare
    Inherits StackAttachRangeDouble
    Implements IUserInput
    Implements IStackWeight
    Implements IInputEcho
    ''' <summary>
    ''' Backing store for Type. It may briefly hold any string, but reading Type overwrites anything
    ''' other than the three upper-case codes with "NONE".
    ''' </summary>
    Private _Type As String
    ''' <summary>
    ''' Only defaulted to zero and carried through FileIO; nothing else here reads it.
    ''' </summary>
    Private Property Addl_Area As Double
    ''' <summary>
    ''' Reports the weight as a uniform load, which matches the per-foot load that Wt_COG builds.
    ''' </summary>
    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            Return "Uniform"
        End Get
    End Property
    Public Property Type As String
        Get
            ' The comparison is case-sensitive, so Nothing, "" or "single" are all rewritten to
            ' "NONE" on read, and the field itself is changed.
            If Not {"MULTI", "SINGLE", "NONE"}.contains(_Type) Then _Type = "NONE"
            Return _Type
        End Get
        Set(value As String)
            _Type = Value
            ' The visibility flags are computed from the raw value before it is normalized, so a
            ' lower-case value hides both groups.
            Type_Single_Visible = (_Type = "SINGLE").ToVisibility
            Type_Multi_Visible = (_Type = "MULTI").ToVisibility
            ' Re-checks the inputs for the new type and pushes change notifications to the bound
            ' controls.
            Validate()
        End Set
    End Property
    Public ReadOnly Property Type_DropDown As List(Of String)
        Get
            ' Supplies the dropdown choices, bound through TypeUI.BindItemSource.
            Return {"NONE", "SINGLE", "MULTI"}.ToList
        End Get
    End Property
    Public Property Type_Single_Visible As Visibility
    Public Property Type_Multi_Visible As Visibility
    ''' <summary>
    ''' Tooltip text that the constructor builds and hands to the dropdown.
    ''' </summary>
    Private Property TypeTT As String
    Public Property TypeUI As UIDropDown
    Public Property FlareLength As Units.Length
    'Flare Tip
    Public Overrides Property TopElev As Double
        Get
            ' The tip top always equals the riser height. The setter discards assignments, so the
            ' value cannot drift away from the riser.
            Return RiserHt
        End Get
        Set(value As Double)

        End Set
    End Property
    Public Overrides Property ElevBot As Double
        Get
            ' Example: RiserHt 100 ft with FlareLength 120 in gives ElevBot 90 ft. This setter
            ' also ignores assignments.
            Return RiserHt - FlareLength.Feet
        End Get
        Set(value As Double)

        End Set
    End Property
    Public Property Pilots As Units.Integer
    Public Property Barrel_OD As Units.Length
    Public Property Barrel_Len As Units.Length
    Public Property Multi_Point_OD As Units.Length
    Public Property Multi_Point_Num As Units.Integer
    Public Property Wt As Units.Weight
    Public Overrides Sub Validate()
        ' Guards against re-entry, because setters fired inside Validate could call it again. The
        ' flag is cleared on the way out.
        If DisableValidation Then Exit Sub
        DisableValidation = True

        ClearErrorsAll()
        Header = "Flare Tip"

        ' Type is read already normalized, so Case Else here handles only "SINGLE".
        Select Case Type
            Case "NONE"
            Case "MULTI"
                Multi_Point_OD.inches.AcceptableRange(0, 144, 1.315, 12.75)
                Multi_Point_Num.All.AcceptableRange(1, 24, 2, 8)
                If FlareLength.IsNotZero Then
                    ' The barrel length bounds scale with the flare length. With the default 120
                    ' in flare, the call receives 0, 120, 30 and 90.
                    Barrel_Len.inches.AcceptableRange(0, FlareLength.inches, 0.25 * FlareLength.inches, 0.75 * FlareLength.inches)
                Else
                    ' No range can be formed without a flare length, so only a positive barrel
                    ' length is required.
                    Barrel_Len.inches.ValueMeets(">", 0)
                End If
                Barrel_OD.inches.ValueMeets(">", 0)
                ' Checks the barrel OD against the stack OD found at the riser height. The message
                ' treats a match as typical practice.
                Barrel_OD.inches.ValueMeets("=", FindOD(Riser.Ht, 0).inches, "Typically the Tip Barrel OD would match the top of Stack OD", True, True)
            Case Else
                FlareLength.inches.ValueMeets(">", 0)
                If RiserHt > 0 Then
                    ' FlareLength (in inches) must stay below RiserHt (in feet) times 12. The
                    ' check applies only once a riser height exists.
                    FlareLength.inches.ValueMeets("<", RiserHt * 12, "", False)
                End If
                Wt.Lb.ValueMeets(">", 0, "", True, True)
                Pilots.All.ValueMeets("<=", 4, " Number of pilots typically <= 4", True, True)
        End Select

        ' Raises the visibility flags and then every entry, so bound controls re-evaluate
        ' SetVisibility and error states.
        RaisePropertyChanged(NameOf(Type_Single_Visible))
        RaisePropertyChanged(NameOf(Type_Multi_Visible))
        IEntryHelper.RaisePropertyChangedAll(Me)

        DisableValidation = False
    End Sub
    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' This order sets the sequence of entries exposed for editing and passed to the
            ' standard help builder.
            Return {TypeUI,
                    FlareLength,
                    Pilots,
                    Barrel_OD,
    Barrel_Len,
    Multi_Point_OD,
    Multi_Point_Num,
    Wt
                   }
        End Get
    End Property
    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            Dim Output As New ClsOutput_Collection
            With Output
                .AddLineMulti("This option allows a flare tip to be considered on the stack. A flare tip is not considered a structural component; it is treated as an appurtenance. While the flare tip must have structural integrity to handle subjected loads, ValretroStack does not perform this analysis due to the wide variation in flare tip designs. This analysis should be conducted by the flare vendor. ValretroStack includes templates for two types of flare tips: Single Point (Pipe Flare) and Multi-Point. These templates provide a reasonable representation of the wind area and a graphical model on the 3D display. No stresses are calculated for the flare tip.")
                .AddBlank()
                ' Builds subscripted symbols for the formula lines. The entry objects themselves
                ' are interpolated alongside them.
                Dim Cf_Tip = Subscript("C", "f_tip")
                Dim Cf_Util = Subscript("C", "f_util")
                Dim OD_Pipe = Subscript("OD", "pipe")
                .AddLine("Single Point Flare Tip:")
                .AddImage("FlareTipSingle", 350)
                .AddBlank()
                .AddLine("The software automatically calculates wind area for a Single Point flare tip as follows:")
                .AddBlank()
                .AddLine($"{Cf_Tip} = Shape factor based upon Tip OD which is automatically calculated by the software")
                .AddLine($"{Cf_Util} = Shape factor based upon small utility pipe OD which is automatically calculated by the software")
                .AddLine($"{OD_Pipe} = Utility Pipe Outside Diameter of 1.315 inch [33.4 mm] (hard coded and cannot be altered)")
                .AddBlank()
                .AddLine($"Wind Area = {Cf_Tip}•{Barrel_OD} + {Pilots}•{Cf_Util}•2•{OD_Pipe}")
                .AddBlank()
                .AddLine("Example Calculation (Imperial Units):")
                .AddLine($"   - {Cf_Tip} = 0.7, OD = 36 inch [914 mm], {Pilots} = 3, {Cf_Util} = 1.2, {FlareLength} = 10 ft [3.048 m]")
                .AddLine($"   - Wind Area = 0.7 * (36 / 12) + 3 * 1.2 * 2 * (1.315 / 12) = 2.889 ft^2/ft")
                .AddLine($"   - Total Wind Area = 2.889 * 10 = 28.89 ft^2")
                .AddBlank()
                .AddLine("Example Calculation (Metric Units):")
                .AddLine($"   - Wind Area = 0.7 * 0.914 + 3 * 1.2 * 2 * 0.0334 = 0.881 m^2/m")
                .AddLine($"   - Total Wind Area = 0.881 * 3.048 = 2.685 m^2")

                .AddBlank()
                .AddLine("Multi-Point Flare Tip:")
                .AddImage("FlareTipMultipoint", 350)
                .AddBlank()
                .AddLineMulti("For a Multi-Point flare tip, the wind area is calculated with additional parameters:")
                .AddBlank()
                .AddLine($"Wind Area Total = {Cf_Tip}•{Barrel_OD}•{Barrel_Len} + {Cf_Util}•{Pilots}•2•{OD_Pipe}•{FlareLength} + {Cf_Util}•{Multi_Point_OD}•{Multi_Point_Num}•({FlareLength} - {Barrel_Len})")
                .AddLine($"Wind Area = Wind Area Total / {Barrel_Len}")
                .AddBlank()
                .AddLine($"Example Calculation (Imperial Units):")
                .AddLine($"   - {Cf_Tip} = 0.7, {Barrel_OD} = 36 inch [914 mm], {Pilots} = 3, {Cf_Util} = 1.2, {FlareLength} = 10 ft [3.048 m], {Barrel_Len} = 4 ft [1.219 m], {Multi_Point_OD} = 4.5 in [114.3 mm], {Multi_Point_Num} = 8")
                .AddBlank()
                .AddLine($"   - Wind Area Total = 0.7*3*4 + 1.2*3*2*(1.315/12)*10 + 1.2*(4.5/12)*8*(10-4) = 33.945 ft^2")
                .AddLine($"   - Wind Area = 33.945 / 10 = 3.3945 ft^2/ft")
                .AddBlank()
                .AddLine($"Example Calculation (Metric Units):")
                .AddLine($"   - Wind Area Total = 0.7*0.914*1.219 + 1.2*3*2*0.0334*3.048 + 1.2*0.114*8*(3.048-1.219) = 3.154 m^2")
                .AddLine($"   - Wind Area = 3.154 / 3.048 = 1.035 m^2/m")
                .AddBlank()

            End With
            ' Combines the narrative above with the standard help for each entry in UIEntries,
            ' under a "Flare Tip" heading.
            Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Flare Tip", "Flare Tip", "", "", Output.With, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Sub New()

        TypeTT = MultiLine({"The types of flare tips are as follows:",
"  None -   No flare tip is being utilized",
"  Single - This refers to a single point flare tip, such as a Pipe Flare,",
"           Utility Flare, Steam Flare or Air Flare.",
"  Multi -  Multi-Point flare tip, such as a sonic tip."})
        ' Binds the dropdown to Type and takes its choices from Type_DropDown.
        TypeUI = New UIDropDown(Me, NameOf(Type), "Type", TypeTT, NameOf(TypeUI)) With {.Description = "Type of Flare Tip", .BindItemSource = NameOf(Type_DropDown)}
        ' Length, pilots, barrel OD and weight are visible for any tip. Barrel length, arm
        ' diameter and arm count are set visible only for MULTI.
        FlareLength = New Units.Length(Me, "L", "Length of Flare Tip", "Length of Flare tip from Inlet connection to top of flare tip.", PublicConst.Sign.UnSigned, NameOf(FlareLength)) With {.SetVisibility = Function(x As ClsFlare) x.Type <> "NONE"}
        Pilots = New Units.Integer(Me, "N", "Number of Pilots", "Number of Pilots is only used to calculate wind area of the flare tip, some rules of thumb are used based upon the number of pilots.", PublicConst.Sign.UnSigned, NameOf(Pilots)) With {.SetVisibility = Function(x As ClsFlare) x.Type <> "NONE"}
        Barrel_OD = New Units.Length(Me, "OD", "Outer Diameter of the Flare Tip", "Enter the OD of the flare tip.  This is the connection actual diameter of the connection that the flare tip makes to the stack.", PublicConst.Sign.UnSigned, NameOf(Barrel_OD)) With {.SetVisibility = Function(x As ClsFlare) x.Type <> "NONE"}
        Barrel_Len = New Units.Length(Me, Subscript("L", "b"), "Length of Barrel", "Muti-point flare tip barrel length from the inlet to the point where the arms start.  This is only used to make the graphic look somewhat correct and the wind area to be calculated.", PublicConst.Sign.UnSigned, NameOf(Barrel_Len)) With {.SetVisibility = Function(x As ClsFlare) x.Type = "MULTI"}
        Multi_Point_OD = New Units.Length(Me, Subscript("D", "arm"), "Diameter of Multi-Point Arms", "Enter the actual Outer Diameter of the Multi-Point arms.  if there are more than one diameter, then enter the larger value.  This is used to make the graphic look somewhat correct as well as calculate wind area.", PublicConst.Sign.UnSigned, NameOf(Multi_Point_OD)) With {.SetVisibility = Function(x As ClsFlare) x.Type = "MULTI"}
        Multi_Point_Num = New Units.Integer(Me, Subscript("N", "arm"), "Number of Multi-Point Arms", "Enter the number of arms that exist for the multi-tip flare, which is used to create the graphics and also to calculate wind area.", PublicConst.Sign.UnSigned, NameOf(Multi_Point_Num)) With {.SetVisibility = Function(x As ClsFlare) x.Type = "MULTI"}

        Wt = New Units.Weight(Me, "Wt", "Total Weight of the Flare Tip and Pilots", "Enter the total weight of the flare tip with pilots, this weight will be used to account for the total weight of the flare tip.  The cylinder for the stack modeling will stop at the bottom of the flare tip, and so this weight is the only weight considered at the top of the stack in the flare tip region.", PublicConst.Sign.UnSigned, NameOf(Wt)) With {.SetVisibility = Function(x As ClsFlare) x.Type <> "NONE"}

        ' Runs after every entry object exists, because the Type assignment inside Defaults calls
        ' Validate, which reads them.
        Defaults()
    End Sub
    Private Sub Defaults()

        ' Assigning through the setter calls Validate before the remaining defaults are set, and
        ' those later values are not re-validated here.
        Type = "NONE"
        FlareLength.Inches.Value = 120
        Pilots.All.Value = 3
        Barrel_OD.inches.Value = 24
        ' The default barrel length is 40% of the flare length: 120 in × 0.4 = 48 in.
        Barrel_Len.inches.Value = FlareLength.Inches * 0.4
        Multi_Point_OD.inches.Value = 4.5
        Multi_Point_Num.All.Value = 4
        Addl_Area = 0
        Wt.Lb.Value = 0

        ' Leaves the guard cleared so the next input change is validated.
        DisableValidation = False
        ' Sets the header to "Flare", but the next Validate replaces it with "Flare Tip".
        Header = "Flare"
        Layer = "Flare Tip"
    End Sub
    Public Sub Clear()
        ' Resets every input to its default value rather than blanking it.
        Defaults()
    End Sub

    Public Overrides Function Edit() As Boolean
        Return WPFFlare.Edit(Me)
    End Function
    Public Overrides Sub FileIO(prefix As String)
        ' Each key is the caller's prefix plus "_FLARE_" and a field name. Lengths are stored in
        ' inches, weight in pounds and counts as plain numbers.
        prefix = prefix & "_FLARE_"

        If LiftExtraction.Extract Then
            ' During lift extraction, if the extracted lift top lies below the tip bottom, the tip
            ' is skipped and none of its keys are processed.
            If LiftExtraction.Top < ElevBot Then
                Exit Sub
            End If
        End If

        ' Passes "NONE" as the default value for Type.
        LineIO(prefix & "TYPE", Type, "NONE")
        FlareLength.Inches.LineIO(prefix & "LENGTH")
        Pilots.All.LineIO(prefix & "PILOTS")
        Barrel_OD.inches.LineIO(prefix & "BARREL_OD")
        Barrel_Len.inches.LineIO(prefix & "BARREL_LEN")
        Multi_Point_OD.inches.LineIO(prefix & "MULTI_POINT_OD")
        Multi_Point_Num.All.LineIO(prefix & "MULTI_POINT_NUM")
        LineIO(prefix & "ADDL_AREA", Addl_Area)
        Wt.Lb.LineIO(prefix & "WT")
    End Sub

    Public Overrides Function MemberJointLoads() As ClsRisMembJointLoad_Collection
        ' Reuses the uniform load from Wt_COG, so joint loads and the reported weight come from
        ' one calculation.
        Return Wt_COG.MemberJointLoads
    End Function
    Public Function Weights(TOCLevel As Integer) As Dictionary(Of String, WeightDetails) Implements IStackWeight.Weights
        ' Only a "Dead" entry is returned, and it is an empty WeightDetails when the tip has no
        ' applicable weight.
        Return New Dictionary(Of String, WeightDetails) From {{"Dead", Wt_COG()}}
    End Function
    Private Function Wt_COG() As WeightDetails
        Dim weight As New WeightDetails
        ' Weight counts only when it is positive, the length is non-zero and a tip type is set.
        If Wt.Lb > 0 AndAlso FlareLength.IsNotZero AndAlso Type <> "NONE" Then
            ' The COG sits at mid-length of the tip: RiserHt 100 ft with a 10 ft tip gives 95 ft.
            weight = New WeightDetails(LoadType, Header, Wt.Lb, RiserHt - (FlareLength.Feet / 2), New ClsRisMembJointLoad_Collection, New ClsOutput_Collection, Nothing)
            ' Spreads the weight evenly from the tip top to its bottom: 500 lb over 10 ft gives 50
            ' lb/ft.
            weight.MemberJointLoads.AddMembUni_lb_per_ft("Flare", TopElev, ElevBot, Wt.Lb / FlareLength.Feet, "Dead", Wt.Lb / FlareLength.Feet, "Flare", True)
        End If
        Return weight
    End Function


    Public Function InputEcho(ByVal TOCLevel As Integer) As ClsOutput_Collection Implements IInputEcho.InputEcho
        ' With no tip, an empty echo section is returned.
        If Type = "NONE" Then
            Return New ClsOutput_Collection
        Else
            ' Prefixes the titles with the riser type text.
            Return InputEchoBuilder.Standard(Me, TOCLevel, $"{Riser.RiserType}Flare Tip", $"{Riser.RiserType}Flare Tip:")
        End If

    End Function
    Public Overrides Function Entities(Optional ByVal Adjust As ClsEntitiesAdjust = Nothing) As devDept.Eyeshot.EntityList
        Try
            Dim MyEnts As New devDept.Eyeshot.EntityList

            ' Sizes and heights are in feet, and each elevation is shifted by the global reference
            ' elevation adjustment.
            Select Case Type
                Case "NONE"
                Case "SINGLE"
                    ' A single tip is one cone with equal end sizes, running from ElevBot for the
                    ' full flare length.
                    MyEnts.Add(Eyeshot_Methods.DrawCone(Barrel_OD.feet, Barrel_OD.feet, 1 / 48, FlareLength.feet, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj, 0), Layer)
                Case "MULTI"

                    ' Draws the multi-point barrel from ElevBot for Barrel_Len.
                    MyEnts.Add(Eyeshot_Methods.DrawCone(Barrel_OD.feet, Barrel_OD.feet, 1 / 48, Barrel_Len.feet, 0, ElevBot + GlobalVars.RefElevs.Elev_Adj, 0), Layer)

                    ' Adds a 1 ft transition between the arm and barrel sizes, then a core of arm
                    ' size for the remaining FlareLength - Barrel_Len - 1 ft.
                    MyEnts.Add(Eyeshot_Methods.DrawCone(Multi_Point_OD.feet, Barrel_OD.feet, 1 / 48, 1, 0, ElevBot + Barrel_Len.feet + GlobalVars.RefElevs.Elev_Adj, 0), Layer)
                    MyEnts.Add(Eyeshot_Methods.DrawCone(Multi_Point_OD.feet, Multi_Point_OD.feet, 1 / 48, FlareLength.feet - Barrel_Len.feet - 1, 0, ElevBot + Barrel_Len.feet + 1 + GlobalVars.RefElevs.Elev_Adj, 0), Layer)

                    Dim ArmRad = Multi_Point_OD.feet / 2

                    ' Splits the arms into two rings. Dividing with / gives a Double that is
                    ' rounded to even on conversion, so 4 arms give 2+2, 3 arms give 2+1, 5 arms
                    ' give 2+3 and 1 arm gives 0+1.
                    Dim NumC As Integer = Multi_Point_Num.All / 2
                    Dim NumC2 As Integer = Multi_Point_Num.All - NumC
                    For i = 1 To NumC

                        Dim crvs = New List(Of icurve)

                        Dim x(10), y(10), z(10) As Double

                        ' The arm path starts inward of Barrel_OD.feet/2 by 0.707 times the arm
                        ' radius. First-ring arms start one third of the way up the barrel.
                        x(1) = Barrel_OD.feet / 2 - Multi_Point_OD.feet / 2 * 0.707
                        y(1) = 0
                        z(1) = ElevBot + Barrel_Len.feet / 3 + GlobalVars.RefElevs.Elev_Adj

                        x(2) = Barrel_OD.feet
                        y(2) = 0
                        ' Rising by the same amount the path moves outward makes this segment run
                        ' at 45 degrees.
                        z(2) = z(1) + (x(2) - x(1))


                        x(3) = Barrel_OD.feet
                        y(3) = 0
                        ' From there the arm runs vertically up to the tip top.
                        z(3) = TopElev + GlobalVars.RefElevs.Elev_Adj


                        ' The path is built from the top down, so the sweep starts at the top
                        ' point, where the profile circle is centred.
                        Dim crv = New devDept.Eyeshot.Entities.Line(New Point3D(x(3), y(3), z(3)), New Point3D(x(2), y(2), z(2)))
                        crvs.Add(crv)

                        crv = New devDept.Eyeshot.Entities.Line(New Point3D(x(2), y(2), z(2)), New Point3D(x(1), y(1), z(1)))
                        crvs.Add(crv)

                        Dim cir As New devDept.Eyeshot.Entities.Circle(x(3), y(3), z(3), ArmRad)
                        Dim cmp As New CompositeCurve(crvs)

                        Dim reg As devDept.Eyeshot.Entities.Region = New Region(cir) ' create the region from the circle
                        Dim sol As devDept.Eyeshot.Entities.Solid = reg.SweepAsSolid(cmp, PublicConst.DwgTol, sweepMethodType.BSpline)

                        ' Spaces the first ring evenly about the Z axis through the origin; 2 arms
                        ' land at 0° and 180°.
                        sol.Rotate((i - 1) * (2 * Math.PI / NumC), Vector3D.AxisZ, New Point3D(0, 0, 0))
                        ' The arm, built with elevation along Z, is then turned a quarter turn
                        ' about the X axis.
                        sol.Rotate(-Math.PI / 2, Vector3D.AxisX)


                        MyEnts.Add(sol, Layer)
                    Next

                    For i = 1 To NumC2

                        Dim crvs = New List(Of icurve)

                        Dim x(10), y(10), z(10) As Double

                        x(1) = Barrel_OD.feet / 2 - Multi_Point_OD.feet / 2 * 0.707
                        y(1) = 0
                        ' Second-ring arms start two thirds of the way up the barrel, so the two
                        ' rings do not share a start height.
                        z(1) = ElevBot + (2 / 3) * Barrel_Len.feet + GlobalVars.RefElevs.Elev_Adj

                        x(2) = Barrel_OD.feet
                        y(2) = 0
                        z(2) = z(1) + (x(2) - x(1))


                        x(3) = Barrel_OD.feet
                        y(3) = 0
                        z(3) = TopElev + GlobalVars.RefElevs.Elev_Adj


                        Dim crv = New devDept.Eyeshot.Entities.Line(New Point3D(x(3), y(3), z(3)), New Point3D(x(2), y(2), z(2)))
                        crvs.Add(crv)

                        crv = New devDept.Eyeshot.Entities.Line(New Point3D(x(2), y(2), z(2)), New Point3D(x(1), y(1), z(1)))
                        crvs.Add(crv)

                        Dim cir As New devDept.Eyeshot.Entities.Circle(x(3), y(3), z(3), ArmRad)
                        Dim cmp As New CompositeCurve(crvs)

                        Dim reg As devDept.Eyeshot.Entities.Region = New Region(cir) ' create the region from the circle
                        Dim sol As devDept.Eyeshot.Entities.Solid = reg.SweepAsSolid(cmp, PublicConst.DwgTol, sweepMethodType.BSpline)

                        ' Offsets the second ring by half the first ring's spacing so the rings
                        ' interleave; with 2+2 arms the second ring lands at 90° and 270°. The
                        ' NumC check avoids dividing by zero when the first ring is empty.
                        sol.Rotate((i - 1) * (2 * Math.PI / NumC2) + If(NumC > 0, 2 * Math.PI / NumC / 2, 0), Vector3D.AxisZ, New Point3D(0, 0, 0))
                        sol.Rotate(-Math.PI / 2, Vector3D.AxisX)


                        MyEnts.Add(sol, Layer)
                    Next


            End Select

            ' The optional adjustment moves all the tip's entities together.
            If Adjust IsNot Nothing Then Adjust.TranslateOrigin(MyEnts)

            Return MyEnts


        Catch ex As Exception
            ' Any failure while drawing yields an empty list instead of an exception.
            Return New devDept.Eyeshot.EntityList
        End Try
    End Function
    Public Overrides Function List_Elev() As IEnumerable(Of Double)
        ' Only an active tip contributes an elevation, and that elevation is its bottom.
        Return If({"SINGLE", "MULTI"}.contains(Type), {ElevBot}, {})
    End Function
    Public Function OnFlare(Elev As Double) As Boolean
        ' The top is inclusive and the bottom exclusive, within the 0.01 tolerance passed. With
        ' ElevBot 90 and TopElev 100, 90 and 90.005 give False, while 95 and 100 give True.
        Return Not {"NONE"}.Contains(Type) AndAlso
               Elev.IsLessThanOrEqual(TopElev, 0.01) AndAlso
               Elev > ElevBot AndAlso
               Elev.IsNotEqual(ElevBot, 0.01)

    End Function
    Public Overrides ReadOnly Property ButtonText As String
        Get
            ' The button caption shows the normalized type code.
            Return Type
        End Get
    End Property
End Class
