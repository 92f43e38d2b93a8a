' Models a pipe or stack flange. Its dimensions come either from rule-based formulas for plate and
' angle flanges or from ANSI 150# tables, which are loaded once into a shared XML store. The
' chosen specification drives everything: it limits the nominal diameters and flange types
' offered, picks the GetDimensions branch that fills OD, bolt circle, thickness, bolt count and
' weight, and selects the checks Validate runs. Most setters store or snap their value and then
' call Validate. Validate is guarded by DisableValidation, so the property-change notifications it
' raises cannot recurse back into it. Callers set the cylinder size and entered nominal diameter
' before the specification, because both the specification setter and the nominal-diameter snap
' depend on them.
Imports System.Xml
Imports System.Linq
Imports System.Reflection
Imports System.Data
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Eyeshot
Imports Octree
Imports System.Media
Imports Microsoft.Win32
Imports Ookii.Dialogs.Wpf
Imports System.Text.RegularExpressions
Imports System.Windows

Partial Module Module_Flanges

#Region " Classes "
    ''' <summary>
    ''' UI entries below take Me as their owner and bind to properties by name. Their SetEnable and
    ''' SetVisibility lambdas receive the flange and decide state from its current specification.
    ''' </summary>
    <Serializable> Public Class ClsFlange : Inherits WPFNotificationsBase : Implements IUserInput
        ''' <summary>
        ''' The B16.47 series is offered only when the cylinder OD is 26 inches or more; below that,
        ''' B16.5 is the only table choice. A new list is built on every read.
        ''' </summary>
        Public ReadOnly Property SpecificationList As List(Of String)
            Get
                If (CylinderOD.Inches < 26) Then
                    Return New List(Of String) From {
                        "None",
                        "Plate Flange",
                        "Angle Flange",
                        "ANSI B16.5 150# Flange"
                    }
                Else
                    Return New List(Of String) From {
                        "None",
                        "Plate Flange",
                        "Angle Flange",
                        "ANSI B16.47 Series A 150# Flange",
                        "ANSI B16.47 Series B 150# Flange"
                    }
                End If
            End Get
        End Property
        Public Property Specification As String
            Get
                ' A stored specification that the current cylinder size no longer allows falls
                ' back to the first entry, None. For example, B16.47 Series A stored while the
                ' cylinder OD is 20 inches reads back as None.
                Return If(SpecificationList.IndexOf(_specification) >= 0, _specification, SpecificationList.Item(0))
            End Get
            Set(value As String)
                _specification = value

                ' Specifications other than plate and angle need a nominal size. If none is set
                ' yet, the entered diameter is snapped into the new specification's table. Both
                ' sides of And are evaluated.
                If Not value.In("Plate Flange", "Angle Flange") And NominalPipeDia <= 0 Then
                    NominalPipeDia = EnteredNominalDia
                End If

                RaisePropertyChanged("NominalPipeDiaDualList")   'Recalculate the Pipe Diameters
                RaisePropertyChanged("NominalPipeDiaDual")      'Recalculate the Pipe Diameter

                Validate()
            End Set
        End Property
        Private _specification As String
        ''' <summary>
        ''' Items come from SpecificationList, so the choices shrink when the cylinder OD is under
        ''' 26 inches.
        ''' </summary>
        Public Property SpecificationUI As New UIDropDown(Me, NameOf(Specification), "Specification", "Select the specification for the flange.  If you select the 'Plate Flange' specification then typical dimensions for a standard structural plate flange.", "SpecificationUI") With {.Description = "Specification for Flange", .BindItemSource = NameOf(SpecificationList)}
        Public ReadOnly Property IsANSIFlange As Boolean
            Get
                ' True for the three table-backed specifications; the weight lookup, the button
                ' text and the flange-type check branch on it.
                Return Specification.In("ANSI B16.5 150# Flange", "ANSI B16.47 Series A 150# Flange", "ANSI B16.47 Series B 150# Flange")
            End Get
        End Property
        Public ReadOnly Property ButtonText As String
            Get
                Return $"{Specification} {If(IsANSIFlange, Abbreviation(FlangeType), "")}"
            End Get
        End Property
        Public Property FlangeType As String
            Set(value As String)
                _FlangeType = value
                Validate()
            End Set
            Get
                Return _FlangeType
            End Get
        End Property
        Private _FlangeType As String
        Public ReadOnly Property FlangeTypeList As List(Of String)
            Get
                ' The B16.47 tables only offer Weld Neck, which is why FlangeTypeUI is enabled
                ' only for B16.5. Plate, angle and None get an empty list.
                Select Case Specification
                    Case "ANSI B16.5 150# Flange"
                        Return New List(Of String) From {"Slip-On", "Weld Neck", "Long Weld Neck"}
                    Case "ANSI B16.47 Series A 150# Flange", "ANSI B16.47 Series B 150# Flange"
                        Return New List(Of String) From {"Weld Neck"}
                    Case Else : Return New List(Of String)
                End Select
            End Get
        End Property
        Public Property FlangeTypeUI As New UIDropDown(Me, NameOf(FlangeType), "FlangeType", "Select the Type Of Flange", "FlangeTypeUI") With {.Description = "Flange Type", .BindItemSource = NameOf(FlangeTypeList), .SetEnable = Function(x As ClsFlange) x.Specification = "ANSI B16.5 150# Flange",
                                                                                    .SetVisibility = Function(x As ClsFlange) x.Specification.In("ANSI B16.5 150# Flange", "ANSI B16.47 Series A 150# Flange", "ANSI B16.47 Series B 150# Flange")}
        ''' <summary>
        ''' The diameter the caller asked for, kept unsnapped so it can be snapped again whenever
        ''' the specification, and with it the table, changes.
        ''' </summary>
        Public Property EnteredNominalDia As Double
        Private ReadOnly Property NominalPipeDiaList As List(Of Double)
            Get
                ' Nominal sizes come from the table registered under the specification name in the
                ' shared constructor.
                Return XMLData.DropDown_List(Of Double)(Specification)
            End Get
        End Property
        Public Property NominalPipeDia As Double
            Get
                Return _nominalPipeDia
            End Get
            Set(value As Double)
                ' The value is snapped to the nearest table size, so no size the table lacks is
                ' stored. When the table has no sizes the result is 0, and the cached dual label
                ' is left as it was.
                _nominalPipeDia = FindClosestNominalDia(value)
                If _nominalPipeDia > 0 Then
                    _nominalPipeDiaDual = GetDiaDual(_nominalPipeDia)
                End If
                Validate()
            End Set
        End Property
        Private _nominalPipeDia As Double
        ''' <summary>
        ''' A derived, read-only value. Nominal sizes above 12 inches, or essentially zero, are
        ''' taken as the actual OD; smaller ones are converted through the pipe data by their
        ''' dual-unit label. Validate compares this value with CylinderOD.
        ''' </summary>
        Public Property Dact As New Units.Length(Me, Html.Subscript("D", "act"), "Actual Pipe OD For Flange Basis", "Actual Outer Diameter Of Pipe On which Flange Is being based.  This should match the stack outer diameter.", PublicConst.Sign.UnSigned, "Dact") With {.SetEnable = Function(x As ClsFlange) False, .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("Plate Flange", "Angle Flange", "None"), .BaseOverrideGet = Function(x As ClsFlange) If(x.NominalPipeDia > 12 Or ValretroFunctions.IsMatch(x.NominalPipeDia, 0, 0.01), x.NominalPipeDia, ClsPipeData.GetActualOuterDiameter(GetDiaDual(x.NominalPipeDia)))}
        Public Property NominalPipeDiaEnabled As Boolean = True
        Public ReadOnly Property NominalPipeDiaDualList As List(Of String)
            Get
                ' Items are the table sizes formatted by GetDiaDual, so they line up one-to-one
                ' with NominalPipeDiaList. GetDimensionsANSI relies on that to map a chosen label
                ' back to its size.
                Return NominalPipeDiaList.Select(Function(x) GetDiaDual(x)).ToList
            End Get
        End Property
        Public Property NominalPipeDiaDual As String
            Get
                ' Reading this can have side effects. When nothing is cached but the table has
                ' sizes, the entered diameter is pushed through the NominalPipeDia setter, which
                ' fills the cache and runs Validate.
                If _nominalPipeDiaDual IsNot Nothing Then
                    Return _nominalPipeDiaDual
                ElseIf NominalPipeDiaDualList.HasItems Then
                    NominalPipeDia = EnteredNominalDia
                    Return _nominalPipeDiaDual
                Else
                    Return ""
                End If
            End Get
            Set(value As String)
                ' Setting a label bypasses the numeric setter. GetDimensions then resolves the
                ' label back to a size in the ANSI branch and refreshes the looked-up dimensions.
                _nominalPipeDiaDual = value
                GetDimensions()
                Validate()
            End Set
        End Property
        Private _nominalPipeDiaDual As String

        ''' <summary>
        ''' Enabled until SetValues locks it; hidden for the rule-based specifications and None.
        ''' </summary>
        Public Property NominalPipeDiaUI As New UIDropDown(Me, NameOf(NominalPipeDiaDual), "Nominal Diameter", "The nominal pipe diameter Of it its a stack the outer diameter Of the stack.  For pipes larger than 12 inch [304.8 mm] the Outer Diameter Is the same As the nominal diameter.", "NominalPipeDiaUI") With {.Description = "Nominal Pipe Diameter", .BindItemSource = NameOf(NominalPipeDiaDualList), .SetEnable = Function(x As ClsFlange) x.NominalPipeDiaEnabled, .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("Plate Flange", "Angle Flange", "None")}
        ''' <summary>
        ''' For table specifications this holds the bolt size read from the table; the plate and
        ''' angle branches copy Dbolt into it in GetDimensions.
        ''' </summary>
        Public Property BoltDia As New Units.Length(Me, "Db", "Bolt Diameter", "Diameter Of the flange bolt", PublicConst.Sign.UnSigned, "BoltDia") With {.SetEnable = Function(x As ClsFlange) False, .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("Plate Flange", "Angle Flange", "None"), .BaseOverrideGet = Function(x As ClsFlange) If(x.Specification.In("Angle Flange", "Angle Flange"), CDbl(x.Dbolt), x.BoltDia.NativeValue)}
        Public Property OD As New Units.Length(Me, "OD", "Flange Outer Diameter", "Outer Diameter Of Flange looked up based upon Specification And Nominal Pipe Diameter", PublicConst.Sign.UnSigned, "OD") With {.BaseOverride = "ODInches", .SetEnable = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange"), .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        Public Property ODInches As Double
        Public Property T As New Units.Length(Me, Html.Subscript("T", "f"), "Flange Thickness", "Flange Thickness looked up based upon Specification And Nominal Pipe Diameter", PublicConst.Sign.UnSigned, "T") With {.SetEnable = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange"), .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        Public Property BCD As New Units.Length(Me, "BCD", "Bolt Circle Diameter", "Flange Bolt Circle Diameter looked up based upon Specification And Nominal Pipe Diameter", PublicConst.Sign.UnSigned, "BCD") With {.SetEnable = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange"), .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        ''' <summary>
        ''' Displays WeightLb. It is hidden while the manual override is on, so WeightManual appears
        ''' in its place.
        ''' </summary>
        Public Property Weight As New Units.Weight(Me, "Wt", "Flange Weight", "The weight of the flange which is automatically calculated based upon the data the user enters.  Weights of ANSI flanges are taken from the standards publications.", PublicConst.Sign.Signed, "Weight") With {.SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None") AndAlso Not x.WeightOverride, .SetEnable = Function(x As ClsFlange) False, .BaseOverride = "WeightLb"}
        Public ReadOnly Property WeightLb As Double
            Get
                ' The override wins. Otherwise the weight is computed on every read, and for table
                ' specifications each read re-runs the table lookup to refresh _WeightLb.
                If WeightOverride Then
                    Return WeightManual.Lb.Value
                Else
                    Select Case Specification
                        Case "Angle Flange"
                            ' Ring area times thickness gives cubic inches; dividing by 1728 gives
                            ' cubic feet, which are multiplied by 490 per cubic foot. The second
                            ' term treats the vertical leg as a ring of radial width T around the
                            ' cylinder, with height AngleLeg minus T so the corner is not counted
                            ' twice.
                            Dim Wt1 As Double = Math.PI / 4 * (OD.Inches.Value ^ 2 - CylinderOD.Inches ^ 2) * T.Inches * (1 / 1728) * 490   'Angle Plate
                            Dim Wt2 As Double = Math.PI / 4 * ((CylinderOD.Inches + 2 * T.Inches) ^ 2 - CylinderOD.Inches ^ 2) * (AngleLeg.Inches.Value - T.Inches) * (1 / 1728) * 490   'Angle Vertical Leg Weight.  Think of it like a circle with missing center
                            Return Wt1 + Wt2
                        Case "None" : Return 0.0
                        Case "ANSI B16.5 150# Flange", "ANSI B16.47 Series A 150# Flange", "ANSI B16.47 Series B 150# Flange" : GetDimensionsANSI() : Return _WeightLb
                        ' Plate flanges take only the flat ring. Example: OD 31, cylinder 24 and T
                        ' 0.5 give pi/4 times 385, about 302.4 sq in. Times 0.5 that is 151.2 cu
                        ' in, about 42.9 lb.
                        Case Else : Return Math.PI / 4 * (OD.Inches.Value ^ 2 - CylinderOD.Inches ^ 2) * T.Inches * (1 / 1728) * 490
                    End Select
                End If
            End Get
        End Property
        Private _WeightLb As Double
        ''' <summary>
        ''' When set, WeightLb returns WeightManual, and Weight is hidden in favour of WeightManual.
        ''' </summary>
        Public Property WeightOverride As New Units.Boolean(Me, Html.Subscript("Wt", "over"), "Override Flange Weight", "Override the Weight of the Flange.  This is used to override the weight of the flange if you are using a custom flange that doesn't have a standard weight.", "WeightOverride") With {.SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        Public Property WeightManual As New Units.Weight(Me, Html.Subscript("Wt", "man"), "Flange Weight", "Manually enter the Weight of the Flange.  This is used to override the standard weight calculation of the flange if you are using a custom flange that doesn't have a standard weight.", PublicConst.Sign.Signed, "WeightManual") With {.SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None") AndAlso x.WeightOverride.Value}
        ''' <summary>
        ''' Editable only for plate and angle flanges; for table specifications it is filled from
        ''' the N column.
        ''' </summary>
        Public Property NumBolts As New Units.Integer(Me, Html.Subscript("N", "bolts"), "Number Of Bolts", "Flange Number Of Bolts looked up based upon Specification And Nominal Pipe Diameter", PublicConst.Sign.Signed, "NumBolts") With {.SetEnable = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange"), .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        Public ReadOnly Property StrucFlgStandardBtn As String
            Get
                Return "Standard Dims"
            End Get
        End Property
        Public Property StrucFlgStandardUI As New UIButton(Me, NameOf(StrucFlgStandardBtn), "Standard", "The plate flange are standard dimensions based upon the bolt diameter. These are standards that have been developed by Valretro, since there Is no industry standard For plate flanges.", "StrucFlgStandardUI") With {.ClickMethod = AddressOf StrucFlgStandardClick, .Description = "Get Standard Flange Dimensions", .SetVisibility = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange")}
        ''' <summary>
        ''' Recomputes the standard dimensions on demand. For plate and angle specifications this
        ''' replaces any edited OD, BCD, T, bolt count and weld size.
        ''' </summary>
        Sub StrucFlgStandardClick()
            GetDimensions()
            Validate()
        End Sub
        ''' <summary>
        ''' Not editable here; it is set by SetValues or the constructor. It drives the
        ''' specification list, the thickness steps and every rule-based dimension.
        ''' </summary>
        Public Property CylinderOD As New Units.Length(Me, Html.Subscript("D", "pipe"), "Cylinder Outer Diameter", "Outer Diameter Of Pipe Or Cylinder to which the flange is attached.", PublicConst.Sign.UnSigned, "CylinderOD") With {.SetEnable = Function(x As ClsFlange) False, .SetVisibility = Function(x As ClsFlange) x.Specification.NotIn("None")}
        Public Property CylinderThk As New Units.Length(Me, Html.Subscript("T", "s"), "Pipe/Cylinder Thickness", "Thickness Of Stack Wall which Is used To check fillet weld size.  This entry Is only used If the flange specified Is a structural plate flange.", PublicConst.Sign.UnSigned, "CylinderThk") With {.SetEnable = Function(x As ClsFlange) False, .SetVisibility = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange")}
        Public Property WeldSize As New Units.Length(Me, Html.Subscript("T", "w"), "Fillet Weld Size", "Fillet Weld Size For the structural plate flange To stack weld.  These sizes are checked against the criteria In AISC 15th edition J2.4(2b).The maximum size Of this weld When the thinner Of two parts Is 1/4 inch [6 mm] Or less would be the thickness Of the material.  If the thinner Of two parts joined Is > 1/4 inch [6 mm] Then the fillet weld can be no more 1/16 inch [2 mm] less than the thinner Of two parts joined.  This entry Is only used If the flange specified Is a structural plate flange.", PublicConst.Sign.UnSigned, "WeldSize") With {.SetVisibility = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange")}
        Public Property Dbolt As New Units.Length(Me, Html.Subscript("D", "bolt"), "Bolt Diameter", "Diameter Of Bolts which will be used To determine standard flange dimensions.  This entry Is only used If the flange specified Is a structural plate/angle flange.", PublicConst.Sign.UnSigned, "Dbolt") With {.SetVisibility = Function(x As ClsFlange) x.Specification.In("Plate Flange", "Angle Flange")}
        Public Property AngleLeg As New Units.Length(Me, Html.Subscript("L", "a"), "Angle Leg Width", "Enter the angle leg width which Is going To be parallel With the cylinder wall And welded To the cylinder wall.", PublicConst.Sign.UnSigned, "AngleLeg") With {.SetVisibility = Function(x As ClsFlange) x.Specification.In("Angle Flange")}
        Public Overrides Sub FileIO(prefix As String)
            prefix &= "FLANGE_"
            ' Specification comes first because the NominalPipeDia setter snaps its value against
            ' the table of whatever specification is current.
            ValretroFileIO.LineIO(prefix & "Specification", Specification, "None")
            ValretroFileIO.LineIO(prefix & "NominalPipeDia", NominalPipeDia, 0.0)
            ValretroFileIO.LineIO(prefix & "FlangeType", FlangeType, "Weld Neck")
            CylinderOD.Inches.LineIO(prefix & "CylinderOD", 0.0)
            CylinderThk.Inches.LineIO(prefix & "CylinderThk", 0.0)
            WeldSize.Inches.LineIO(prefix & "WeldSize", 0.0)
            Dbolt.Inches.LineIO(prefix & "Dbolt", 0.0)
            OD.Inches.LineIO(prefix & "OD", 0.0)
            BCD.Inches.LineIO(prefix & "BCD", 0.0)
            T.Inches.LineIO(prefix & "T", 0.0)
            NumBolts.All.LineIO(prefix & "NumBolts", 4)
            WeightOverride.All.LineIO(prefix & "WeightOverride", False)
            WeightManual.Lb.LineIO(prefix & "WeightManual", 0.0)
            ' Derived dimensions are recomputed from the loaded inputs. For plate and angle
            ' specifications this replaces the OD, BCD, T, bolt count and weld size just read with
            ' the standard values.
            GetDimensions()
        End Sub
        Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
            Get
                ' These same entries are what Help hands to the help builder.
                Return {SpecificationUI, NominalPipeDiaUI, StrucFlgStandardUI, FlangeTypeUI, CylinderOD, Dact, CylinderThk, WeldSize, Dbolt, AngleLeg, OD, BCD, T, BoltDia, NumBolts, WeightOverride, WeightManual, Weight}
            End Get
        End Property
        Public Sub SetValues(Dstack As Double, mPipeThk As Double, mWeldSize As Double, mBoltDia As Double, mFlangeOD As Double, mBoltCircleDia As Double, MFlangeThk As Double, mNumBolts As Double)
            ' Stack diameters up to 12.75 are read as actual pipe ODs and converted to nominal
            ' sizes. Larger ones are used directly, matching the rule that above 12 inches the
            ' nominal size equals the OD.
            Dim DstackN As Double = If(Dstack <= 12.75, New ClsPipeData().ConvertActualToNominalDia(Dstack), Dstack)
            ' Snaps against the table of the current specification, so the specification should
            ' already be set before this call.
            NominalPipeDia = DstackN
            CylinderOD.Inches.Value = Dstack
            CylinderThk.Inches.Value = mPipeThk

            Select Case Specification
                Case "Plate Flange", "Angle Flange"
                    Dbolt.Inches.Value = mBoltDia
                    OD.Inches.Value = mFlangeOD
                    BCD.Inches.Value = mBoltCircleDia
                    T.Inches.Value = MFlangeThk
                    NumBolts.Value = mNumBolts
                ' Table specifications ignore the passed flange sizes. The bolt diameter is set,
                ' but GetDimensions then replaces it with the table value, or with zero when no
                ' row matches.
                Case Else : BoltDia.Inches.Value = mBoltDia : GetDimensions()
            End Select
            ' The unsnapped diameter is remembered, and the nominal dropdown is locked because the
            ' size now comes from the caller's stack.
            _EnteredNominalDia = DstackN
            NominalPipeDiaEnabled = False
        End Sub
        ''' <summary>
        ''' Shared by all instances and filled once by the shared constructor. Each table is keyed
        ''' by its specification string, so those strings must match the specification names used
        ''' throughout the class exactly.
        ''' </summary>
        Private Shared XMLData As XMLReadMultipleFiles
        Private Shared LookupColumnName As String = "NominalPipeSize"
        Shared Sub New()
            XMLData = New XMLReadMultipleFiles()
            With XMLData
                .AddDatatables(My.Resources.ANSI_B16_5_150, "ANSI B16.5 150# Flange", LookupColumnName, 0)
                .AddDatatables(My.Resources.ANSI_B16_4_Series_A_150, "ANSI B16.47 Series A 150# Flange", LookupColumnName, 0)
                .AddDatatables(My.Resources.ANSI_B16_47_Series_B_150, "ANSI B16.47 Series B 150# Flange", LookupColumnName, 0)
            End With
        End Sub
        Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
            Get
                ' The intro text is built first, then wrapped by the standard help builder around
                ' the user input entries.
                Dim a As New ClsOutput_Collection
                With a
                    .AddLineMulti("This Is a lookup tool that will lookup the dimensions Of forged flanges based upon one Of these specifications:", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                    .AddBlank()
                    .AddLine("Structural Plate Flange Following Valretro's Standard Dimensions", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("ASME/ANSI B16.5 150# Flange", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("ASME/ANSI B16.47 Series A 150# Flange", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddLine("ASME/ANSI B16.47 Series B 150# Flange", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular)
                    .AddBlank()
                    .AddLineMulti("This tool could be used in the lookup of flanges for Nozzle entry or the selection of a stack body flange.  In the case of a stack body flange, the analysis always treats the flange (regardless of selection) as if it were a structural plate flange in the analysis.  The structural plate flange is of the style shown in this graphic:", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                    .AddBlank()
                    .AddImage("SF_Side", 250, Windows.HorizontalAlignment.Center)
                    .AddBlank()
                    .AddLineMulti("The flange dimensions will be used to populate the dimensions for the flange, but the dimensions are a one-time 'Snapshot', meaning that if the diameter of the stack change these dimensions will not be automatically updated.", Nothing, Windows.HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
                    .AddBlank()
                End With
                Return HelpBuilders.HelpBuilder.Standard(UserInput, "Standard Flange Dimensions", "Standard Flange Dimensions", "", "Standard Flange Dimensions", a.With, TOCLevel, HeaderTextHorizontalAlignment)
            End Get
        End Property
        Public Overrides Sub Validate()
            ' Reentry guard. The notifications raised at the end can reach setters that call
            ' Validate again; while the flag is set, those calls return at once.
            If DisableValidation Then Exit Sub
            DisableValidation = True
            ClearErrorsAll()

            ' When ValidationGlobal is set, errors are cleared and no checks run; the guard is
            ' released before leaving.
            If ValidationGlobal Then DisableValidation = False : Exit Sub

            Header = "Flange Lookup"
            Select Case Specification
                Case "None" 'OK
                Case "Plate Flange", "Angle Flange"
                    WeldSize.Inches.ValueMeets(">", 0.0, "", True, False, 0.01)
                    ' The fillet check needs both joined thicknesses, so it is skipped when either
                    ' is essentially zero.
                    If CylinderThk.IsNotZero(0.0001) AndAlso T.IsNotZero(0.0001) Then
                        Dim Weld As New FilletWeldDimensions(CylinderThk.Inches, T.Inches, True, True)
                        Dim msg As String = ""
                        If Not Weld.FilletWeldAcceptable(WeldSize.Inches, msg) Then WeldSize.AddError(msg)
                    End If
                    T.Inches.ValueMeets(">", 0.0, "", True, False, 0.01)
                    Dbolt.Inches.ValueMeets(">", 0.0, "", True, False, 0.01)

                    'Number of bolts divisible by 4
                    ValueMeets(NameOf(NumBolts), NumBolts, ">=", 4, PublicUnits.Unit.None.Places4, Header, "", True, False, 0.01)
                    ' Example: 14 bolts gives 3.5 against 3, so a warning is raised; 16 gives 4
                    ' against 4 and passes.
                    If Not ValretroFunctions.IsMatch(NumBolts / 4, Int(NumBolts / 4), 0.01) Then
                        AddWarning(NameOf(NumBolts), "Typically number of bolts are divisible by 4", "")
                    End If

                    Dim Dcheck As Double = 0.25, DcheckDisplay As String = PublicUnits.Unit.Length.In_mm.SendStrToForm(Dcheck, True, False)
                    ' Dtoe treats the bolt diameter plus 1/16 inch as the hole size. The 0.25 inch
                    ' margin is applied once inside the bolt circle and once outside it.
                    Dim Dtoe As Double = Dbolt.Inches + 1.0 / 16 'weld plus gap , note that we aren't looking up the wall thickness -we are calculating minimum 
                    ' Example: Dbolt 0.75 gives Dtoe 0.8125 and a margin term of (0.25 + 0.40625)
                    ' * 2 = 1.3125. With a 24 inch cylinder and a 0.25 weld, the minimum BCD is
                    ' 25.5625. A BCD of 27.5 then sets the minimum OD at 28.8125.
                    Dim BCDMin = Units.Length.From.Inches(((Dcheck + 0.5 * Dtoe) * 2) + CylinderOD.Inches + WeldSize.Inches)
                    If BCD < BCDMin Then BCD.AddError($"In order to maintain a distance of {DcheckDisplay} from toe of weld to edge of bolt hole then flange Bolt Circle Diameter must be >= {BCDMin}")
                    Dim DODMin = Units.Length.From.Inches(((Dcheck + 0.5 * Dtoe) * 2) + CType(BCD, Double))
                    If OD < DODMin Then OD.AddError($"In order to maintain a margin of {DcheckDisplay} outside of bolt holes the flange OD must be >= {DODMin}")

                Case Else
                    ' Table specifications: the tabulated flange only fits if its pipe OD is
                    ' within 1/16 inch of the cylinder OD.
                    If Not ValretroFunctions.IsMatch(CylinderOD.Inches, Dact.Inches, 1.0 / 16) Then
                        Dact.AddError("The Actual Outer Diameter does not match the Diameter of the Stack, and so the flange dimensions won't work.")
                    End If
            End Select

            If Specification = "Angle Flange" Then
                ' Example: OD 32.5 on a 24 inch cylinder gives a horizontal leg of 4.25, so
                ' AngleLeg must be at least 4.25.
                AngleLeg.Inches.ValueMeets(">=", (OD.Inches - CylinderOD.Inches) * 0.5, "The Angle Leg length should be at least as big as the horizontal leg that acts as the flange face.", True, False, 0.01)
            End If

            ' Table weights are read from a column chosen by flange type, so a type is required.
            If IsANSIFlange AndAlso ValretroFunctions.IsBlank(FlangeType) Then AddError(NameOf(FlangeType), "Must specify a flange type", Header)

            ' Notifications are raised while the guard is still set, so any setter they trigger
            ' does not revalidate.
            IEntryHelper.RaisePropertyChangedAll(Me)
            DisableValidation = False
        End Sub
        Public Sub New()
            ' Sets only the flange type and enables validation. Specification and sizes stay
            ' unset, so Specification reads as None.
            Defaults()
        End Sub
        Public Sub New(ByVal mSpecification As String, ByVal mNominalPipeDia As Double, ByVal mPipeThk As Double, ByVal mWeldSize As Double, ByVal mDiaBolt As Double)

            ' Cylinder and bolt inputs are set first so the formulas in GetDimensions have them.
            ' EnteredNominalDia is set before Specification because the specification setter falls
            ' back to it when no nominal size is set yet.
            CylinderThk.Inches.Value = mPipeThk
            WeldSize.Inches.Value = mWeldSize
            ' The cylinder OD is the actual OD for the nominal size, found through its dual-unit
            ' label.
            CylinderOD.Inches.Value = ClsPipeData.GetActualOuterDiameter(GetDiaDual(mNominalPipeDia))
            Dbolt.Inches.Value = mDiaBolt
            ' This snap runs before the specification is assigned.
            NominalPipeDia = mNominalPipeDia
            EnteredNominalDia = mNominalPipeDia
            Specification = mSpecification
            Defaults()
            GetDimensions()
        End Sub
        Private Sub Defaults()
            ' Weld Neck appears in every table specification's type list, so it is valid for any
            ' of them.
            FlangeType = "Weld Neck"
            DisableValidation = False
        End Sub
        '''This function provides the standard dimensions for the flanges
        Public Sub GetDimensions()
            ' None is routed to the plate formulas, so a None flange still gets plate dimensions
            ' computed.
            Select Case Specification
                Case "Plate Flange", "None"
                    GetDimensionsPlate()
                Case "Angle Flange"
                    GetDimensionsAngle()
                Case Else
                    GetDimensionsANSI()
            End Select
        End Sub
        Private Sub GetDimensionsNone()
            OD.SetZero()
            BoltDia.SetZero()
            _NumBolts.Value = 0
            BCD.SetZero()
            T.SetZero()
            Weight.SetZero()
        End Sub

        '''This function sets the dimensions of the structural plate flanges according to Valretro's standard
        '''* The flange thickness is set by pipe diameter.  
        '''* up to 36 inch = 1/2 in.  
        '''* 36 to 60 = 3/4 and 60 and above  = 1 inch.  
        '''The dimension constraints are based upon the bolt diameter.  
        ''' 
        Private Sub GetDimensionsPlate()

            ' A missing bolt size defaults to 0.75 inch and is copied to BoltDia, so both bolt
            ' fields agree.
            If Dbolt.Inches <= 0 Then Dbolt.Inches.Value = 0.75
            BoltDia.Inches.Value = Dbolt.Inches

            ' Welds over 1/4 inch push the bolt circle out by twice the excess. WeldSize here is
            ' the value from before this call, because it is reset at the end.
            Dim WeldH As Double = If(WeldSize.Inches > 0.25, (WeldSize.Inches - 0.25) * 2, 0)
            Dim h1 = 1 + Dbolt.Inches + WeldH
            Dim t1 = Dbolt.Inches + 1
            ' Example: cylinder 24, Dbolt 0.75 and weld 0.25 give h1 = t1 = 1.75, so BCD = 27.5
            ' and OD = 24 + 7 = 31.
            BCD.Inches.Value = CylinderOD.Inches + (h1 * 2)
            OD.Inches.Value = CylinderOD.Inches + (2 * t1 * 2)
            ' Allows about one bolt per 6 inches of bolt-circle circumference, since the /4*4
            ' cancels. A count below 4 is raised to 4; otherwise it is snapped to the nearest
            ' multiple of 4. Example: BCD 27.5 gives about 14.4, which becomes 16.
            NumBolts.Value = BCD.Inches * Math.PI / 6 / 4 * 4
            If _NumBolts < 4 Then
                _NumBolts.Value = 4
            ElseIf Int(_NumBolts / 4).IsNotEqual(_NumBolts / 4, 0.01) Then
                NumBolts.Value = Math.Round(_NumBolts / 4, 0) * 4
            End If

            Select Case CylinderOD.Inches
                Case Is <= 36 : T.Inches.Value = 0.5
                Case Is <= 60 : T.Inches.Value = 0.75
                Case Else : T.Inches.Value = 1
            End Select
            ' In metric mode, BCD, OD and T are rounded to whole units of the In_mm metric factor
            ' and stored back in inches.
            If GlobalVars.UnitsGlobal = "METRIC" Then
                BCD.Inches.Value = Math.Round(BCD.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
                OD.Inches.Value = Math.Round(OD.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
                T.Inches.Value = Math.Round(T.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
            End If
            ' The weld starts at the cylinder wall thickness, then is clamped between the fillet
            ' weld minimum and maximum for the two joined thicknesses.
            WeldSize.Inches.Value = CylinderThk.Inches
            Dim fw As New FilletWeldDimensions(CylinderThk.Inches, T.Inches, True, True)
            WeldSize.Inches.Value = WeldSize.Inches.Value.AtLeast(fw.MinimumSize).AtMost(fw.MaximumSize)

        End Sub

        ''' <summary>
        ''' Works like the plate version, but with smaller thickness steps, and the bolt circle and
        ''' OD are pushed out by T for the vertical leg against the cylinder.
        ''' </summary>
        Private Sub GetDimensionsAngle()
            If Dbolt.Inches <= 0 Then Dbolt.Inches.Value = 0.75
            BoltDia.Inches.Value = Dbolt.Inches

            ' Thickness is set first because h1 and t1 below include it.
            Select Case CylinderOD.Inches
                Case Is <= 36 : T.Inches.Value = 0.375
                Case Is <= 60 : T.Inches.Value = 0.5
                Case Else : T.Inches.Value = 0.75
            End Select

            Dim WeldH As Double = If(WeldSize.Inches > 0.25, (WeldSize.Inches - 0.25) * 2, 0)
            ' Example: cylinder 24, Dbolt 0.75 and weld 0.25 give T 0.375 and h1 = t1 = 2.125, so
            ' BCD is 28.25, OD is 32.5 and AngleLeg is 4.25.
            Dim h1 = 1 + Dbolt.Inches + WeldH + T.Inches
            Dim t1 = Dbolt.Inches + 1 + T.Inches
            BCD.Inches.Value = CylinderOD.Inches + (h1 * 2)
            OD.Inches.Value = CylinderOD.Inches + (2 * t1 * 2)
            _NumBolts.Value = BCD * Math.PI / 6 / 4 * 4
            If _NumBolts < 4 Then
                _NumBolts.Value = 4
            ElseIf Int(_NumBolts / 4).IsNotEqual(_NumBolts / 4, 0.01) Then
                _NumBolts.Value = Math.Round(_NumBolts / 4, 0) * 4
            End If
            ' Before any metric rounding, h1 + t1 is at least half of OD minus cylinder OD (which
            ' equals 2 * t1), so the Validate leg check passes.
            AngleLeg.Inches.Value = h1 + t1

            If GlobalVars.UnitsGlobal = "METRIC" Then
                BCD.Inches.Value = Math.Round(BCD.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
                OD.Inches.Value = Math.Round(OD.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
                T.Inches.Value = Math.Round(T.Inches * PublicUnits.Unit.Length.In_mm.Metric_Per_English, 0) / PublicUnits.Unit.Length.In_mm.Metric_Per_English
            End If
            ' Angle welds start 1/16 inch under the wall thickness and then take the same clamp.
            WeldSize.Inches.Value = CylinderThk.Inches - 1.0 / 16
            Dim fw As New FilletWeldDimensions(CylinderThk.Inches, T.Inches, True, True)
            WeldSize.Inches.Value = WeldSize.Inches.Value.AtLeast(fw.MinimumSize).AtMost(fw.MaximumSize)

        End Sub

        ''' The flange data is getting read in from XML files
        Private Sub GetDimensionsANSI()
            ' Maps the selected label back to its table size by position; an unknown or empty
            ' label falls back to the first size. _nominalPipeDia is written directly, skipping
            ' the setter's snap and Validate.
            Dim nomDiINX As Integer = NominalPipeDiaDualList.IndexOf(NominalPipeDiaDual)
            If nomDiINX < 0 Then nomDiINX = 0
            _nominalPipeDia = NominalPipeDiaList(nomDiINX)

            Dim row = XMLData.GetRow(Specification, LookupColumnName, NominalPipeDia)
            If row IsNot Nothing Then
                ' Columns Do, DBOLT, N, Dbc and Tf fill the OD, bolt diameter, bolt count, bolt
                ' circle and thickness.
                OD.Inches.Value = Val(row("Do"))
                BoltDia.Inches.Value = Val(row("DBOLT"))
                _NumBolts.Value = Val(row("N"))
                BCD.Inches.Value = Val(row("Dbc"))
                T.Inches.Value = Val(row("Tf"))
                ' The weight column name is WT_ followed by the type's abbreviation; with no type
                ' set, the previous weight is kept.
                If FlangeType IsNot Nothing Then _WeightLb = Val(row($"WT_{Abbreviation(FlangeType)}"))
            Else
                ' When no row matches, every looked-up value is zeroed so values from a previous
                ' size do not remain.
                OD.SetZero()
                BoltDia.SetZero()
                _NumBolts.Value = 0
                BCD.SetZero()
                T.SetZero()
                _WeightLb = 0
            End If
        End Sub

        ''' <summary>
        ''' Each candidate's size is re-read from its table row and compared with Dia; the first
        ''' smallest difference wins. Example: sizes 24, 26 and 28 with Dia 25 give differences 1, 1
        ''' and 3, so 24 is returned. A table with no sizes returns 0.
        ''' </summary>
        Private Function FindClosestNominalDia(Dia As Double) As Double
            If NominalPipeDiaList.HasItems Then
                Dim Diffs As New List(Of Double)

                For iRow As Integer = 0 To NominalPipeDiaList.Count - 1
                    Dim row = XMLData.GetRow(Specification, LookupColumnName, NominalPipeDiaList(iRow))
                    Dim NomDia = Val(row("NominalPipeSize"))
                    Diffs.Add(Math.Abs(NomDia - Dia))
                Next

                Dim imax As Integer = Diffs.IndexOf(Diffs.Min)
                Return NominalPipeDiaList(imax)
            Else
                Return 0
            End If
        End Function
        Private Function GetDiaDual(ByVal NominalDia As Double) As String
            Dim metString As String = ClsPipeData.GetMetricPipeDesignation(NominalDia)
            ' Without a metric designation the label is just the size and "inch", for example "6
            ' inch"; otherwise the designation follows in brackets.
            Dim BlankNot As String = If(ValretroFunctions.IsBlank(metString), "", $" [{metString}]")
            Return $"{NominalDia} inch{BlankNot}"
        End Function

    End Class


#End Region

End Module
