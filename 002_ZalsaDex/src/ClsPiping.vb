' Models a run of identical pipes attached to the stack between a bottom and top elevation,
' turning diameter, schedule, wall, insulation and quantity into a uniform weight per foot and a
' wind area per foot. A standard diameter takes its OD and wall from the ClsPipeData tables, while
' 'Custom' uses the values the user enters. The explicit property setters call Validate, which
' checks the inputs, re-announces the derived columns and validates the parent. The weight is
' spread over the elevation span in WeightValue. The wind area is shaped per elevation, pushed
' onto riser elements by UpdateWindArea and tabulated by OutputWindArea.
Imports System.Windows
Imports System.Windows.Media

<System.Serializable()> Public Class ClsPiping
    Inherits StackAttachRangeDouble
    Implements IUserInput, ValretroFileIO.IFileIO

    Public Overrides ReadOnly Property StackAttachLoadType As String
        Get
            ' Reports the load as uniform along the span, matching the per-foot weight built in
            ' WtUniformValue.
            Return "Uniform"
        End Get
    End Property

    Public Overrides Property DescriptionUI As UIString = New UIString(Me, NameOf(Description), "Description", "Enter a description of the piping (i.e. Utility, Steam, etc.._  Try to keep description fairly short because a long description makes grid wider on this window and on the output report.", NameOf(DescriptionUI)) With {.Justify = HorizontalAlignment.Left}

    ''' <summary>
    ''' Defaults to one pipe. Qty multiplies both the weight per foot and the wind area, so zero
    ''' wipes out both, and Validate flags any Qty not above 0.
    ''' </summary>
    Private _qty As Double = 1
    Public Property Qty As Double
        Get
            Return _qty
        End Get
        Set(value As Double)
            _qty = value
            Validate()
        End Set
    End Property


    Public Property QtyUI As UIEntry = New UIEntry(Me, NameOf(Qty), PublicConst.UITypes.Integer, Unit.None.Places0, "Quantity", "The Quantity of pipes that are this exact same configuration.  For example, If you had 3 utility lines that were all the same diameter, insulation, etc..Then enter a value Of 3.", NameOf(QtyUI))

    Public Property Nom_Dia As String

    Public Property Nom_Dia2 As String
        Get
            ' Reading fills a blank Nom_Dia with the first dropdown entry, so the getter changes
            ' state on first use.
            If String.IsNullOrWhiteSpace(Nom_Dia) Then Nom_Dia = Nom_Dia2_DropDown(0).ToString
            Return Nom_Dia
        End Get
        Set(value As String)
            ' An unchanged value exits early, so re-selecting the same diameter keeps the chosen
            ' schedule.
            If Nom_Dia = value Then Exit Property
            Nom_Dia = value
            ' Nom_Dia must be assigned first because Schedule_DropDown is built from it. The
            ' schedule resets to the first one listed for the new diameter, or to 'Custom' when
            ' the diameter is custom.
            Schedule = Schedule_DropDown(0).ToString
            Validate()
        End Set
    End Property

    Public ReadOnly Property Nom_Dia2_DropDown As List(Of String)
        Get
            Return ClsPipeData.List_NomDiaDual
        End Get
    End Property

    Public Property Nom_Dia2UI As UIDropDown = New UIDropDown(Me, NameOf(Nom_Dia2), "Nominal" & Environment.NewLine & "Diameter", "Select the nominal pipe diameter.  The nominal diameters are always listed In inches.  Selecting the nominal will result In the software Using the correct actual diameter.  For example, If you Select a nominal diameter Of 6 inches [152.4 mm] Then the actual diameter that will be used In the calculations will be 6.625 In [168.3 mm].  For a custom pipe size that Is Not shown On this list, please Select 'Custom' and then manually enter the Actual Diameter and Thickness on this row.", NameOf(Nom_Dia2UI)) With {.BindItemSource = NameOf(Nom_Dia2_DropDown), .HeaderColor = Brushes.Bisque, .Justify = HorizontalAlignment.Center}

    Private _Schedule As String = "Std"
    Public Property Schedule As String
        Get
            Return _Schedule

        End Get
        Set(value As String)
            _Schedule = value
            Validate()
        End Set
    End Property

    Public ReadOnly Property Schedule_DropDown As List(Of Object)
        Get
            ' A missing or custom diameter (compared case-insensitively) yields just 'Custom',
            ' which is how Validate can detect custom pipe by looking at Schedule.
            If Nom_Dia IsNot Nothing AndAlso Nom_Dia.ToLower() <> "custom" Then
                Return ClsPipeData.Schedule_List(Nom_Dia)

            Else
                Return New List(Of Object) From {"Custom"}
            End If
        End Get
    End Property

    Public Property ScheduleUI As UIDropDown = New UIDropDown(Me, NameOf(Schedule), "Schedule", "Select the schedule of the pipe from the dropdown list.  The list will show only the schedules that are available for the nominal diameter selected.  Once the nominal diameter and schedule are selected, the corresponding pipe thickness will be shown in the appropriate field.  If the nominal diameter is chosen to be 'Custom', then this field is not required. ", NameOf(ScheduleUI)) With {.BindItemSource = NameOf(Schedule_DropDown), .HeaderColor = Brushes.Bisque}

    ''' <summary>
    ''' Holds the user-entered OD: Actual_Outer_Dia returns it for a custom diameter, and as a
    ''' fallback when the table gives zero.
    ''' </summary>
    Private Property Actual_Outer_Dia2 As Double

    Public Property Actual_Outer_Dia As Double
        Get
            If Nom_Dia IsNot Nothing AndAlso Nom_Dia.ToLower() <> "custom" Then
                Dim result = ClsPipeData.GetActualOuterDiameter(Nom_Dia)
                ' A table OD within 0.0001 of zero is taken as no table entry, so the stored value
                ' is used instead; otherwise the table value wins and any stored value is ignored.
                If result.IsZero(0.0001) Then
                    Return Actual_Outer_Dia2
                Else
                    Return result
                End If
            Else
                Return Actual_Outer_Dia2
            End If
        End Get
        Set(value As Double)
            ' The value is stored even for a standard diameter, where the getter keeps returning
            ' the table OD, so it only shows once the diameter is Custom or the table has no
            ' entry.
            Actual_Outer_Dia2 = value
            Validate()
        End Set
    End Property
    ''' <summary>
    ''' SetEnable allows editing the OD only for a Custom diameter, matching the getter's choice of
    ''' source; ThkUI below uses the same rule.
    ''' </summary>
    Public Property Actual_Outer_DiaUI As UIEntry = New UIEntry(Me, NameOf(Actual_Outer_Dia), PublicConst.UITypes.Double, Unit.Length.In_mm, "Actual" & Environment.NewLine & "OD", "The actual outer diameter of the pipe, based upon the nominal diameter selected.  This field is automatically determined unless the user has specified 'Custom' for nominal diameter, in which case the user will need to manually enter the actual outer diameter.", NameOf(Actual_Outer_DiaUI)) With {.SetEnable = Function(x As ClsPiping) x.Nom_Dia2.ToLower() = "custom", .HeaderColor = Brushes.Bisque}

    Private _Thk As Double
    Public Property Thk As Double
        Get
            ' A standard diameter reads the wall from the table by diameter and schedule, so
            ' changing Schedule changes Thk; _Thk is read only for a custom or missing diameter.
            If Nom_Dia IsNot Nothing AndAlso Nom_Dia.ToLower() <> "custom" Then
                Return ClsPipeData.Thickness(Nom_Dia, Schedule)
            Else
                Return _Thk
            End If
        End Get
        Set(value As Double)
            _Thk = value
            Validate()
        End Set
    End Property
    Public Property ThkUI As UIEntry = New UIEntry(Me, NameOf(Thk), PublicConst.UITypes.Double, Unit.Length.In_mm, "Pipe" & Environment.NewLine & "Thickness", "The wall thickness of the pipe based upon the Nominal Diameter and Schedule selected.  This field is automatically determined, unless the user specifies 'Custom' for nominal diameter, in which case the thickness will then need to be manually entered into this field.", NameOf(ThkUI)) With {.SetEnable = Function(x As ClsPiping) x.Nom_Dia2.ToLower() = "custom", .HeaderColor = Brushes.Bisque}

    Private _Insul_Thk As Double
    Public Property Insul_Thk As Double
        Get
            Return _Insul_Thk
        End Get
        Set(value As Double)
            _Insul_Thk = value
            Validate()
        End Set
    End Property
    Public Property Insul_ThkUI As UIEntry = New UIEntry(Me, NameOf(Insul_Thk), PublicConst.UITypes.Double, Unit.Length.In_mm, "Insulation" & Environment.NewLine & "Thickness", "Enter the thickness of the insulation on the pipe.  This has a major role in determining the wind area of the pipe, and also some impact to the weight.  For example, if you have a 6.625 inch [168 mm] OD pipe, and then you use 2 inch [51 mm] insulation thickness, this results in an overall diameter for wind being 6.625 +2(2) = 10.625 in [270 mm].  That is a 60% increase in wind area just by considering the insulation.  If there is no insulation, enter zero.", NameOf(Insul_ThkUI))

    Private _Insul_Dens As Double
    Public Property Insul_Dens As Double
        Get
            Return _Insul_Dens
        End Get
        Set(value As Double)
            _Insul_Dens = value
            Validate()
        End Set
    End Property
    Public Property Insul_DensUI As UIEntry = New UIEntry(Me, NameOf(Insul_Dens), PublicConst.UITypes.Double, Unit.Density.Pcf_kcm_1place, "Insulation" & Environment.NewLine & "Density", "Enter the density for the insulation, which will be used For weight calculations.  Include any jacket weight In this density.  For Calcium silicate And typical jacket, a common value Is 11 lb/ft^3 [176 Kg/m^3]", NameOf(Insul_DensUI))

    Public Property Override_Shape_Fac As New Units.Boolean(Me, "Override" & Environment.NewLine & "Shape" & Environment.NewLine & "Factor", "", "By checking this Option you are indicating that you are going To override the shape factor being used For the piping. If you uncheck this box Then you are indicating that you want the software To automatically calculate the shape factor based upon the wind design code that has been selected. This Is only recommended If the user Is competent And hs a sound technical basis For overriding the standard values.  If the piping Is inside the stack And Is Not exposed To wind, then check this box And then enter a value of zero for the shape factor to remove all wind loading  on the pipe.", NameOf(Override_Shape_Fac)) With {.HeaderColor = Brushes.Bisque}
    ''' <summary>
    ''' Numeric shape factor that Validate checks and FileIO saves; Shape_Fac is its text form in
    ''' the grid.
    ''' </summary>
    Public Property Shape_Fac2 As Double = 1.2
    Private _Shape_Fac As String
    Public Property Shape_Fac As String
        Get
            If Override_Shape_Fac Then
                Dim parsed As Double
                Double.TryParse(_Shape_Fac, parsed)
                ' While overriding, the text is re-synced to Shape_Fac2 whenever it parses to a
                ' value more than 0.01 away, so typed text such as '1.20' survives but stale or
                ' unparsable text is replaced by the number.
                If Not IsMatch(parsed, Shape_Fac2, 0.01) Then
                    _Shape_Fac = Shape_Fac2.ToString
                End If
                Return _Shape_Fac
            Else
                ' Without the override the column shows 'Auto', and CurrentShapeFactor asks the
                ' wind code instead.
                Return "Auto"
            End If
        End Get
        Set(value As String)
            ' A lone '.' becomes '0.', so a user starting a decimal still parses to 0.
            If value = "." Then value = "0."
            _Shape_Fac = value
            ' Double.TryParse sets Shape_Fac2 to 0 when the text does not parse, so unparsable
            ' entry becomes a factor of 0, which fails the > 0 check in Validate.
            Double.TryParse(value, Shape_Fac2)
            Validate()
        End Set
    End Property
    Public Property Shape_FacUI As UIEntry = New UIEntry(Me, NameOf(Shape_Fac), PublicConst.UITypes.StringDU, Unit.None.Places4, "Shape" & Environment.NewLine & "Factor", "This field Is only used if the Override Shape Fac Is checked.  When this Is checked then whatever value you enter here will override the shape factor calculated by the software using the wind code selected by the user.  This Is only recommended if the user Is competent And hs a sound technical basis for overriding the standard values.", NameOf(Shape_FacUI)) With {.SetEnable = Function(x As ClsPiping) x.Override_Shape_Fac, .HeaderColor = Brushes.Bisque}

    Public Overrides Property WtUniform As New Units.UniformForce(Me, "Uniform" & Environment.NewLine & "Weight", "", "The total weight per unit length for the pipe And insulation.  This takes into account the pipe, insulation And quantity specified.  This field Is automatically calculated.", PublicConst.Sign.Signed, NameOf(WtUniform)) With {.SetEnable = Function(x As ClsPiping) False, .BaseOverride = NameOf(WtUniformValue)}
    Public Overrides Property WtUniformValue As Double
        Get
            ' Weight per foot of steel plus insulation, in inches and pounds: ring area in square
            ' inches, times density in lb per cubic inch, times 12 inches per foot.
            Dim od_in = Actual_Outer_Dia
            Dim id_in = od_in - 2 * Thk
            Dim odi_in = od_in + 2 * Insul_Thk
            ' 490 lb/ft^3 steel divided by 1728 in^3 per ft^3 gives about 0.2836 lb/in^3;
            ' Insul_Dens is divided by 1728 the same way to get lb/in^3.
            Dim lbperin3 = 490 / 1728
            Dim lbperft3 = Insul_Dens / 1728
            Dim wtPipe_lbperft = Math.PI / 4 * (od_in ^ 2 - id_in ^ 2) * lbperin3 * 12
            Dim wtInsulation_lbperft = Math.PI / 4 * (odi_in ^ 2 - od_in ^ 2) * lbperft3 * 12
            ' For example, 6.625 in OD, 0.28 in wall and 2 in insulation at 11 lb/ft^3 give a
            ' steel ring of 5.581 in^2, or 18.99 lb/ft, and an insulation ring of 54.19 in^2, or
            ' 4.14 lb/ft: 23.13 lb/ft per pipe, times Qty. The result is cached on every read, so
            ' anything set through the setter is replaced at the next read.
            _WtUniformValue = (wtPipe_lbperft + wtInsulation_lbperft) * Qty
            Return _WtUniformValue
        End Get
        Set(value As Double)
            _WtUniformValue = value
        End Set
    End Property

    Public Overrides Property WeightValue As Double
        Get
            ' Total weight is the uniform load times the elevation span, so 23.13 lb/ft over a
            ' span of 50 gives about 1157. The value stored by the setter is not used by this
            ' getter.
            Return WtUniform.PoundPerFoot * (TopElev - ElevBot)
        End Get
        Set(value As Double)
            _WeightValue = value
        End Set
    End Property


    Public ReadOnly Property Wind_Area As Double
        Get
            ' Outside diameter including insulation, times Qty, over 12 to turn inches into area
            ' per foot of height: one 6.625 in pipe with 2 in insulation gives 10.625 / 12 = 0.885
            ' ft^2/ft. A NaN from bad input is reported as 0.
            Dim result = (Actual_Outer_Dia + 2 * Insul_Thk) * Qty / 12
            If Double.IsNaN(result) Then result = 0
            Return result
        End Get
    End Property

    Public Property Wind_AreaUI As UIEntry = New UIEntry(Me, NameOf(Wind_Area), PublicConst.UITypes.Double, Unit.WindArea, "Wind Area", "The uniform wind area For the piping.  The units are Area per length.  The best way To illustrate Is With an example, lets assume there Is one pipe that Is 6.625 In [168.3 mm] Actual Outer Diameter, this Is the same As 0.552 ft [0.168 m] outer diameter.  The area would be reported As 0.552 ft^2 / ft [0.168 m^2/m], which means we have 0.55 ft^2 Of piping For every linear foot, Or 0.168 m^2 Of piping For every linear meter.  The shape factor Is Not considered In this calculation, because other parameters may be needed To determine the shape factor that are Not known until the analysis Is performed.  The shape factor Is considered When the analysis Is performed.", NameOf(Wind_AreaUI))

    Public Overrides Sub Validate()
        ' DisableValidation guards against nested calls while the checks and change notices below
        ' run, and is cleared only at the end.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ' Errors are cleared and rebuilt on each pass, so a message remains only while its check
        ' below keeps failing.
        ClearErrorsAll()
        ClearCollectionErrorsAll()
        MyBase.Validate()
        If String.IsNullOrWhiteSpace(_Description) Then AddError(NameOf(Description), "A Description Is required", Header)
        ' Top and bottom elevations are checked as a pair, with messages reported under the
        ' ElevTop and ElevBot names.
        ValidationElevationRange("ElevTop", TopElev, NameOf(ElevBot), ElevBot, Header)

        ValueMeets(NameOf(Qty), Qty, ">", 0, Unit.None.Places0, Header, "", True, True, 0.01)
        ' Insulation thickness and density are checked against each other: one above zero expects
        ' the other above zero, and a description containing 'steam' in any case expects both.
        If Insul_Thk > 0 Then
            ValueMeets(NameOf(Insul_Dens), Insul_Dens, ">", 0, Unit.Density.Pcf_kcm_1place, Header, "", True, False, 0.01)
        End If
        If Insul_Dens > 0 Then
            ValueMeets(NameOf(Insul_Thk), Insul_Thk, ">", 0, Unit.Length.In_mm, Header, "Since Insulation Density Is entered, the insulation thickness should typically be > 0", True, True, 0.01)
        End If
        If Description.ToLower.Contains("steam") Then
            ValueMeets(NameOf(Insul_Thk), Insul_Thk, ">", 0, Unit.Length.In_mm, Header, "This appears to be a steam pipe, and typically steam pipes are insulated.", True, True, 0.01)
            ValueMeets(NameOf(Insul_Dens), Insul_Dens, ">", 0, Unit.Density.Pcf_kcm_1place, Header, "This appears to be a steam pipe, and typically steam pipes are insulated.", True, True, 0.01)
        End If
        ' The override is checked through the numeric Shape_Fac2, first above 0 and then against
        ' the 0.7 to 1.4 band, with all messages attached to the Shape_Fac column.
        If Override_Shape_Fac Then
            ValueMeets(NameOf(Shape_Fac), Shape_Fac2, ">", 0, Unit.None.Places3, Header, "", True, True, 0.01)
            ValueMeets(NameOf(Shape_Fac), Shape_Fac2, ">=", 0.7, Unit.None.Places3, Header, "", False, True, 0.01)
            ValueMeets(NameOf(Shape_Fac), Shape_Fac2, "<=", 1.4, Unit.None.Places3, Header, "", False, True, 0.01)
        End If

        ' Schedule reads 'Custom' once a custom diameter is chosen, because the Nom_Dia2 setter
        ' resets it to the first item of Schedule_DropDown. Only then are the entered OD and wall
        ' checked, requiring OD > 0, wall > 0 and OD > 2 × wall so the bore stays positive.
        If Schedule.ToLower() = "custom" Then
            ValueMeets(NameOf(Actual_Outer_Dia), Actual_Outer_Dia, ">", 0, Unit.Length.In_mm, Header, "", True, False, 0.01)
            ValueMeets(NameOf(Actual_Outer_Dia), Actual_Outer_Dia, ">", Thk * 2, Unit.Length.In_mm, Header, "", False, False, 0.01)
            ValueMeets(NameOf(Thk), Thk, ">", 0, Unit.Length.In_mm, Header, "", True, False, 0.01)
            ValueMeets(NameOf(Thk), Thk, "<", Actual_Outer_Dia / 2, Unit.Length.In_mm, Header, "", False, False, 0.01)
        End If

        ' Derived columns depend on several inputs, so all are re-announced after any change, and
        ' the parent is re-validated before the guard is released.
        RaisePropertyChanged(NameOf(Wind_Area))
        RaisePropertyChanged(NameOf(Schedule_DropDown))
        RaisePropertyChanged(NameOf(Actual_Outer_Dia))
        RaisePropertyChanged(NameOf(Thk))
        RaisePropertyChanged(NameOf(ButtonText))
        RaisePropertyChanged(NameOf(Override_Shape_Fac))
        RaisePropertyChanged(NameOf(Shape_Fac))
        RaisePropertyChanged(NameOf(Schedule))
        RaisePropertyChanged(NameOf(Insul_Thk))
        IEntryHelper.RaisePropertyChangedAll(Me)

        ValidateParent()
        DisableValidation = False
    End Sub

    Public Overrides ReadOnly Property UIEntries As IEnumerable(Of IEntry)
        Get
            ' Entries in this order make up the piping input; the same array is handed to the help
            ' builder in Help.
            Return New IEntry() {DescriptionUI,
                                 TopElevUI,
                                 BotElevUI,
                                 QtyUI,
                                 Nom_Dia2UI,
                                 ScheduleUI,
                                 Actual_Outer_DiaUI,
                                 ThkUI,
                                 Insul_ThkUI,
                                 Insul_DensUI,
                                 Override_Shape_Fac,
                                 Shape_FacUI,
                                 WtUniform,
                                 Wind_AreaUI}
        End Get
    End Property

    Public Overrides ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection
        Get
            ' Builds the intro text, a video slot and knowledge base links, then passes them with
            ' UIEntries to HelpBuilder.Standard under the 'Piping' title.
            With New ClsOutput_Collection
                .AddLineMulti("The piping window Is typically used To specify piping attached To the outside Of the stack, but it could also be used For piping On the inside Of the stack.  The piping will Not add any structural stiffness To the stack, but it will be considered an attachment which could add weight And wind area To the stack.  This window Is commonly used For flare stacks, to account for utility piping, steam piping Or air piping.  It can also be used To account For internal risers, but the shape factor would be entered as zero since it will Not be exposed to wind.  The inputs required to specify the piping are as follows: ", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddVideo("")
                .AddBlank()
                .AddLineMulti("Here are some articles in the knowledge base related to piping that could be useful:", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                .AddBlank()
                .AddURL("", "https://support.example/a/solutions/articles/43000464462", "How does ValretroStack treat Piping?", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddURL("", "https://support.example/a/solutions/articles/43000280932", "How do I model a Dual Wall Stack in ValretroStack?", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                .AddBlank()
                Return HelpBuilders.HelpBuilder.Standard(UIEntries, "Piping", "Piping", "", "", .With(), TOCLevel, HeaderTextHorizontalAlignment)
            End With
        End Get
    End Property

    Public Sub New()
        ' Header labels every validation message and report title for this item.
        Header = "Piping"
        DisableValidation = False
    End Sub
    Public Overrides Sub FileIO(prefix As String)
        ' Each value is read or written under prefix plus key, with the given default. Most lines
        ' pass backing fields rather than properties, and Actual_Outer_Dia is passed as the
        ' property, so for a standard diameter the OD written is the table value. The shape factor
        ' is kept as the number Shape_Fac2, not its text.
        LineIO(prefix & "DESC", Description, "Utility")
        LineIO(prefix & "NOM_DIA", Nom_Dia2, "Custom")
        LineIO(prefix & "ACTUAL_OUTER_DIA", Actual_Outer_Dia, 0)
        LineIO(prefix & "THK", _Thk, 0)
        LineIO(prefix & "QTY", _qty, 0)
        LineIO(prefix & "INSUL_THK", _Insul_Thk, 0)
        LineIO(prefix & "INSUL_DENS", _Insul_Dens, 11)
        LineIO(prefix & "TOP_ELEV", _ElevTop, 0)
        LineIO(prefix & "BOT_ELEV", _ElevBot, 0)
        LineIO(prefix & "SCHEDULE", _Schedule, "STD")
        Override_Shape_Fac.All.LineIO(prefix & "OVERRIDE_SHAPE_FAC", False)
        LineIO(prefix & "SHAPE_FAC", _Shape_Fac2, 1.2)
    End Sub

    Protected Function OutputWeight(TOCLevel As Integer, RiserType As String) As ClsOutput_Collection
        ' Weight report for this item: description, elevations, sizes, quantity and uniform
        ' weight, then the centre of gravity column at Elevation and the total weight in pounds.
        Dim OutputTable As Reports.Add.ClsTableData = New Reports.Add.ClsTableData(Me, TOCLevel, RiserType & Header & " [" & LoadType & "]", Nothing, "", True, True, True)
        OutputTable.Cols.Add(DescriptionUI, "Total")
        OutputTable.Cols.Add(New IEntry() {TopElevUI,
                             BotElevUI,
                             Actual_Outer_DiaUI,
                             QtyUI,
                             ThkUI,
                             Insul_ThkUI,
                             WtUniform}, Nothing, False)
        OutputTable.Cols.Add(COGUI, Elevation)
        OutputTable.Cols.Add(Weight, Weight.Lb.Value)
        Return OutputTable.Output(Nothing, True)
    End Function

    Private Function OD() As Double
        ' Outside diameter with insulation, converted from inches to feet for the wind code and
        ' the area sums.
        Return (Actual_Outer_Dia + 2 * Insul_Thk) / 12
    End Function

    Private Function CurrentShapeFactor(elev As Double) As Double
        ' At or below the enclosure elevation the pipe is treated as shielded and gets 0.
        ' Otherwise the user override applies, or the current wind code's cylinder factor for this
        ' OD and elevation.
        If ElevLessOrMatch(elev, GlobalVars.RefElevs.Encl_Elev) Then
            Return 0
        ElseIf Override_Shape_Fac Then
            ' The Shape_Fac getter keeps its text in step with Shape_Fac2, so this yields the
            ' overridden number.
            Return Shape_Fac.ConvertToDouble()
        Else
            Return GlobalValretroStack.StackSys.Codes.CurrentWind.ShapeFactorCylinder(OD(), Length.Feet, elev)
        End If
    End Function

    Private Function PipeAreaUnShaped() As Double
        ' Area per foot of height in ft^2/ft; it is the same formula as Wind_Area, without its NaN
        ' guard.
        Return OD() * Qty
    End Function

    Private Function PipeAreaShaped(elev As Double) As Double
        Return CurrentShapeFactor(elev) * PipeAreaUnShaped()
    End Function
    Public Overrides Sub UpdateWindArea()
        ' Adds this pipe's shaped area per foot to each riser element lying wholly inside its
        ' elevation range, evaluated at that element's Elevation. It adds rather than assigns, so
        ' several pipes on one element sum, and running it again without the totals being reset
        ' would count this pipe twice.
        Riser.RisElems.
            Where(Function(x) ElevLessOrMatch(x.TopElev, Me.TopElev) AndAlso ElevMoreOrMatch(x.ElevBot, Me.ElevBot)).
            ForEach(Sub(x) x.WindAreas.Piping += PipeAreaShaped(x.Elevation))
    End Sub
    Public Overrides Function OutputWindArea(TOCLevel As Integer) As ClsOutput_Collection
        Dim TopElevs As New List(Of Double)
        Dim BotElevs As New List(Of Double)
        Dim ODs As New List(Of Double)
        Dim InsulThks As New List(Of Double)
        Dim Areas As New List(Of Double)
        Dim ShapeFactors As New List(Of Double)
        Dim AreasShaped As New List(Of Double)
        Dim AreasTotal As New List(Of Double)
        Dim Qtys As New List(Of Integer)
        For Each RisElem In RiserElems()
            ' Consecutive riser elements with the same shaped area (within 0.01) merge into one
            ' row. A new row starts at the first element or when the area changes; otherwise the
            ' current row's bottom is set to this element's bottom and its total grows. For
            ' example, three 10 ft elements at 0.885 ft^2/ft with factor 1.2 give one row of 1.062
            ' ft^2/ft and 31.86 ft^2.
            If (RisElem Is RiserElems.First) OrElse (Not IsMatch(AreasShaped.Last, PipeAreaShaped(RisElem.Elevation), 0.01)) Then
                TopElevs.Add(RisElem.TopElev)
                BotElevs.Add(RisElem.ElevBot)
                ' CInt turns Qty into an integer for the quantity column, so a fractional Qty
                ' shows rounded.
                Qtys.Add(CInt(Qty))
                ODs.Add(Actual_Outer_Dia)
                Areas.Add(PipeAreaUnShaped)
                ShapeFactors.Add(CurrentShapeFactor(RisElem.Elevation))
                AreasShaped.Add(PipeAreaShaped(RisElem.Elevation))
                ' A row total is the shaped area per foot times the element length in feet, giving
                ' ft^2.
                AreasTotal.Add(PipeAreaShaped(RisElem.Elevation) * RisElem.Length.Feet)
                InsulThks.Add(Insul_Thk)
            Else
                BotElevs(BotElevs.Count - 1) = RisElem.ElevBot
                AreasTotal(AreasTotal.Count - 1) += PipeAreaShaped(RisElem.Elevation) * RisElem.Length.Feet
            End If
        Next
        ' Titles the table with the riser type, the item's index number and its description, so
        ' several piping entries can be told apart in the report.
        Dim OutputTable As Reports.Add.ClsTableData = New Reports.Add.ClsTableData(Me, TOCLevel, Riser.RiserType & "Wind Area: " & Header & " " & Me.IndexNumber() & " (" & Description & ")", Nothing, "", False, True, True)
        OutputTable.Cols.AddDouble("Top", "Elevation", Unit.Elevation.Places3, TopElevs)
        OutputTable.Cols.AddDouble("Bottom", "Elevation", Unit.Elevation.Places3, BotElevs)
        OutputTable.Cols.AddInteger(Qtys, "Quantity", "")
        OutputTable.Cols.AddDouble("Pipe", "OD", Unit.Length.In_mm, ODs)
        OutputTable.Cols.AddDouble("Insulation", "Thickness", Unit.Length.In_mm, InsulThks)
        OutputTable.Cols.AddDouble("Wind", "Area", Unit.WindArea, Areas)
        OutputTable.Cols.AddDouble("Shape", "Factor", Unit.None.Places3, ShapeFactors)
        OutputTable.Cols.AddDouble("Wind Area", "Factored", Unit.WindArea, AreasShaped)
        OutputTable.Cols.AddDouble("Wind Area", "Total", Unit.Area.Ft_m_2place, AreasTotal)
        OutputTable.Notes.AddLine("Wind Area = (Pipe OD + 2 * Insulation Thickness) * Quantity.")
        OutputTable.Notes.AddLine(If(Override_Shape_Fac, "Shape factor is based upon value entered by user.", "Shape factor is automatically calculated based upon wind code selected."))
        OutputTable.AddShieldedNote(Double.MaxValue)
        Return OutputTable.Output(Nothing, True)
    End Function
End Class
