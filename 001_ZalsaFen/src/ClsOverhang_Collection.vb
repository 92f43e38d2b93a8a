' Holds one overhang row per roof edge location, seeds those rows by roof type, and decides which
' row applies to a requested edge under the chosen configuration (All Same, Symmetrical, Custom or
' None). Location1 is the central lookup: it takes the visible row for a location, otherwise falls
' back from a side to its axis row to the all-sides row, and it turns a soffit into a plain
' overhang where the requested edge does not show a soffit. The named accessors, width maxima,
' Description, Windward and Leeward all resolve their rows through Location1. Setting
' Configuration runs Validate, which uses DisableValidation as a re-entry guard while it checks
' every row. FileIO reads into a temporary collection and copies width and type onto rows that
' already exist, so the constructor's seeding decides which locations a read can fill.
Option Strict On
Option Explicit On
Imports System.Runtime.CompilerServices
Imports MathNet.Numerics.Statistics
Imports ZalsaDex
Imports ZalsaDex.Flags
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.HelpBuilders
<Serializable>
Public Class ClsOverhang_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsOverhang)
    Implements IUserInput, IUserInputs

#Region " New "
    ''' <summary>
    ''' Shared note for the rows whose soffit flag is False.
    ''' </summary>
    Private ReadOnly NoSoffitNote As String = "It is not possible to have a soffit type at this roof to wall intersection."
    ''' <summary>
    ''' Builds only the configuration dropdown and adds no rows, so Location1 on such an instance
    ''' returns a blank ClsOverhang; FileIO uses one as a scratch holder for rows read from file.
    ''' </summary>
    Public Sub New()
        ConfigurationUI = New UIDropDown(Me, NameOf(Configuration), NameOf(Configuration), "Configuration of the building overhangs. All: All overhangs are the same on each side (where possible), Symmetrical: The overhangs on the +X and -X are the same, and the overhangs on the +Y and -Y are the same. Custom: The overhang are different on all sides.", NameOf(ConfigurationUI)) With {
            .Description = "Overhang Configuration",
            .BindItemSource = NameOf(ConfigurationList)}
        DisableValidation = False
    End Sub
    Public Sub New(RoofType As String)
        ConfigurationUI = New UIDropDown(Me, NameOf(Configuration), NameOf(Configuration), "Configuration of the building overhangs. All: All overhangs are the same on each side (where possible), Symmetrical: The overhangs on the +X and -X are the same, and the overhangs on the +Y and -Y are the same. Custom: The overhang are different on all sides.", NameOf(ConfigurationUI)) With {
            .Description = "Overhang Configuration",
            .BindItemSource = NameOf(ConfigurationList)}
        ' Clear runs before seeding, so the list for each roof type starts empty.
        Clear()
        ' Any roof type not listed falls back to the gabled layout.
        Select Case RoofType
            Case "L-Shaped" : NewLShaped()
            Case "Gabled" : NewGabled()
            Case "Monoslope" : NewMonoslope()
            Case "Flat" : NewFlat()
            Case "Hipped" : NewHipped()
            Case Else : NewGabled()
        End Select
        ShowUC = True
        DisableValidation = False
    End Sub
    Private Sub NewLShaped()
        ' This layout has no Symmetrical rows, so ConfigurationList never offers Symmetrical for
        ' it.
        Add(New ClsOverhang(Me, "All Same", "OH_ALL", True, "When Hipped Ends apply, the OverhangLocations.Walls apply to that also."))
        Add(New ClsOverhang(Me, "Custom", "OH_END1_+Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_END1_-X", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_END1_-Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_END2_-X", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_END2_-Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_END2_+X", True, ""))
        DisableValidation = False
    End Sub
    Private Sub NewGabled()
        ' Gabled: the ±X rows do not allow a soffit, while the ±Y rows do.
        Add(New ClsOverhang(Me, "All Same", "OH_ALL", True, "When soffit selected it only applies to ±Y Soffits, and ±X soffits are treated as Overhangs."))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_-X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_+X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_-Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_+Y", True, ""))
        DisableValidation = False
    End Sub
    Private Sub NewMonoslope()
        Add(New ClsOverhang(Me, "All Same", "OH_ALL", True, "When soffit selected its applied to +Y low side of roof, all others are treated as Overhangs."))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_-X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_+X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_-Y", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_+Y", True, NoSoffitNote))
        DisableValidation = False
    End Sub
    Private Sub NewFlat()
        ' Flat: no row allows a soffit.
        Add(New ClsOverhang(Me, "All Same", "OH_ALL", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_Y", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_-X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_+X", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_-Y", False, NoSoffitNote))
        Add(New ClsOverhang(Me, "Custom", "OH_+Y", False, NoSoffitNote))
        DisableValidation = False
    End Sub
    Private Sub NewHipped()
        ' Hipped: every row allows a soffit.
        Add(New ClsOverhang(Me, "All Same", "OH_ALL", True, ""))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_X", True, ""))
        Add(New ClsOverhang(Me, "Symmetrical", "OH_Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_-X", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_+X", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_-Y", True, ""))
        Add(New ClsOverhang(Me, "Custom", "OH_+Y", True, ""))
        DisableValidation = False
    End Sub
#End Region

#Region " Configuration - DB Key "
    Public ReadOnly Property IsStd As Boolean
        Get
            Return Configuration = "All Same"
        End Get
    End Property
    Private Function AllSame() As Boolean
        Return Configuration.[In]("All Same")
    End Function
    Private Function Symmetrical() As Boolean
        Return Configuration.[In]("Symmetrical")
    End Function
    Private Function Custom() As Boolean
        Return Configuration.[In]("Custom")
    End Function
    Public ReadOnly Property ConfigurationList As List(Of String)
        Get
            ' "None" is always offered first; every other entry is added only if some row carries
            ' that configuration.
            Dim _List As New List(Of String) From {"None"}
            AddValidConfigurations("All Same", _List)
            AddValidConfigurations("Symmetrical", _List)
            ' The null-conditional chain gives Nothing if the building or roof type is missing,
            ' and Custom is then left out.
            If MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.IsCustomOverhangVisible AndAlso MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.IsCustomRoof Then AddValidConfigurations("Custom", _List)
            Return _List
        End Get
    End Property
    Private Sub AddValidConfigurations(_configuration As String, _configurationList As List(Of String))
        ' Several rows can share one configuration (a gabled roof has four Custom rows), so the
        ' Contains check below adds each name only once.
        Dim Overhangs = Where(Function(overhang) overhang.Configuration = _configuration).Select(Function(overhang) overhang.Configuration)
        For Each oh In Overhangs
            If _configurationList.Contains(oh) Then Continue For
            ' Custom is added only when Wind.CustomRoof is also set, so it needs both this flag
            ' and the roof flags checked in ConfigurationList.
            If oh.NotIn("Custom") OrElse (oh.[In]("Custom") AndAlso Wind.CustomRoof) Then _configurationList.Add(oh)
        Next
    End Sub
    Private _Configuration As String = "All Same"
    Public Property Configuration As String
        Get
            Return _Configuration
        End Get
        Set(value As String)
            ' Every assignment runs Validate, including the one FileIO makes while reading.
            _Configuration = value
            Validate()
        End Set
    End Property
    Private _ConfigurationUI As UIDropDown
    Public Property ConfigurationUI As UIDropDown
        Get
            Return _ConfigurationUI
        End Get
        Set(value As UIDropDown)
            _ConfigurationUI = value
        End Set
    End Property
    Private Sub ConfigurationUpdateMonoslope()

    End Sub
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {ConfigurationUI}
        End Get
    End Property
    Public Shadows ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IHelp.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Overhangs", "Specify Overhangs for Building", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' A configuration other than None still counts as none when no visible row has a type other
    ''' than "None".
    ''' </summary>
    Public Function IsNone() As Boolean
        Select Case Configuration
            Case "None" : Return True
            Case Else
                For Each Overhang In Me
                    If Overhang.IsRowVisible AndAlso Overhang.OverhangType <> "None" Then Return False
                Next
                Return True
        End Select
    End Function
    Public Function IsNotNone() As Boolean
        Return Not IsNone()
    End Function
    ''' <summary>
    ''' X and Y go through Location1, so a hidden axis row reports the type of the row it falls back
    ''' to.
    ''' </summary>
    Public Function Description() As String
        Select Case Configuration
            Case "All Same" : Return $"All {All.OverhangType}"
            Case "Symmetrical" : Return $"Symmetrical{Environment.NewLine}{X.OverhangType}/{Y.OverhangType}"
            Case "Custom" : Return "Custom"
            Case Else : Return "None"
        End Select
    End Function
    ''' <summary>
    ''' Example: Symmetrical is chosen and "OH_-X" is requested. If that row is hidden, X() looks up
    ''' "OH_X"; if that row is also hidden, All() looks up "OH_ALL", which in turn falls to the
    ''' first visible row. The chain always ends, because "OH_ALL" takes the Case Else branch.
    ''' </summary>
    Public Function Location1(Location As String) As ClsOverhang
        ' An empty collection gives a new blank overhang rather than Nothing.
        If Not HasItems() Then Return New ClsOverhang
        Dim overhang = GetVisibleOverhang(Location)
        If overhang Is Nothing Then
            Select Case Location
                ' Asymmetrical
                Case "OH_-X", "OH_+X" : overhang = X()
                Case "OH_-Y", "OH_+Y" : overhang = Y()
                ' Symmetrical
                Case "OH_X", "OH_Y", "OH_END1_-X", "OH_END1_-Y", "OH_END1_+Y", "OH_END2_-Y", "OH_END2_-X", "OH_END2_+X" : overhang = All()
                ' Locations without a seeded row, such as "OH_WALLS", also land here.
                Case Else : overhang = FirstVisible()
            End Select
        End If
        ' The soffit test reads the row for the requested location, not the fallback row. When
        ' that location has no row, the test does not pass and a soffit is returned unchanged.
        If overhang?.OverhangType = "Soffit" AndAlso Not GetOverhang(Location)?.IsSoffitVisible Then
            ' The type change is made on the result of Clone, with Parent set to this collection,
            ' so the stored row is not assigned "Overhang" here.
            Dim SoffitAsOverhang = overhang.Clone
            SoffitAsOverhang.OverhangType = "Overhang"
            SoffitAsOverhang.Parent = Me
            Return SoffitAsOverhang
        End If
        Return If(overhang, New ClsOverhang)
    End Function
    Public Function GetOverhang(Location As String) As ClsOverhang
        Return FirstOrDefault(Function(x) x.Location = Location)
    End Function
    Private Function GetVisibleOverhang(Location As String) As ClsOverhang
        Return FirstOrDefault(Function(x) x.Location = Location AndAlso x.IsRowVisible)
    End Function
    Private Function FirstVisible() As ClsOverhang
        Return FirstOrDefault(Function(Overhang) Overhang.IsRowVisible)
    End Function
    Public Function All() As ClsOverhang
        Return Location1("OH_ALL")
    End Function
    Public Function Y() As ClsOverhang
        Return Location1("OH_Y")
    End Function
    Public Function X() As ClsOverhang
        Return Location1("OH_X")
    End Function
    Public Function NegX() As ClsOverhang
        Return Location1("OH_-X")
    End Function
    Public Function PosX() As ClsOverhang
        Return Location1("OH_+X")
    End Function
    Public Function NegY() As ClsOverhang
        Return Location1("OH_-Y")
    End Function
    Public Function PosY() As ClsOverhang
        Return Location1("OH_+Y")
    End Function
    Public Function Walls() As ClsOverhang
        Return Location1("OH_WALLS")
    End Function
    Public Function End1_PosY() As ClsOverhang
        Return Location1("OH_END1_+Y")
    End Function
    Public Function End1_NegX() As ClsOverhang
        Return Location1("OH_END1_-X")
    End Function
    Public Function End1_NegY() As ClsOverhang
        Return Location1("OH_END1_-Y")
    End Function
    Public Function End2_NegX() As ClsOverhang
        Return Location1("OH_END2_-X")
    End Function
    Public Function End2_NegY() As ClsOverhang
        Return Location1("OH_END2_-Y")
    End Function
    Public Function End2_PosX() As ClsOverhang
        Return Location1("OH_END2_+X")
    End Function
    ''' <summary>
    ''' Both widths come through Location1, so a hidden side contributes the width of its fallback
    ''' row.
    ''' </summary>
    Public Function MaxX_Width() As Double
        Return {NegX.Width, PosX.Width}.Max()
    End Function
    Public Function MaxY_Width() As Double
        Return {NegY.Width, PosY.Width}.Max()
    End Function
    Public Function MaxWidth() As Double
        Return {MaxX_Width(), MaxY_Width()}.Max()
    End Function
    Public Sub FileIO(prefix As String)
        ' Keys take the form prefix & "Overhangs.Configuration", prefix & "Overhangs.Count", and
        ' so on.
        prefix &= "Overhangs."
        LineIO(prefix & NameOf(Configuration), Configuration, "All Same")
        ' On read, rows are loaded into a scratch collection, and only width and type are copied
        ' onto rows whose Location matches. Rows in the file with no matching location are
        ' skipped, and seeded rows missing from the file keep their defaults.
        If ReadOrWrite = "READ" Then
            Dim File = New ClsOverhang_Collection
            FileIOCollection(File, prefix, "Count", ".", 0)
            File.Configuration = Configuration
            For Each Overhang In File
                Dim MySetup = GetOverhang(Overhang.Location)
                If MySetup Is Nothing Then Continue For
                MySetup.Width = Overhang.Width
                MySetup.OverhangType = Overhang.OverhangType
            Next
        Else
            FileIOCollection(Me, prefix, "Count", ".", 0)
        End If
    End Sub
    ''' <summary>
    ''' The edge facing into the wind is the one opposite the wind vector; for example, a (0,1,0)
    ''' vector selects -Y. On monoslope and flat roofs a soffit on that edge is treated as a plain
    ''' overhang.
    ''' </summary>
    Public Function Windward(WindDirection As String, RoofType As String) As ClsOverhang
        Dim WindVector = Functions_ZalsaFen.WindVector(WindDirection)
        If WindVector = New devDept.Geometry.Vector3D(0R, 1R, 0R) Then
            Dim Overhang = NegY()
            ' The type is assigned on the object that NegY returned.
            If RoofType.InAny("Monoslope", "Flat") AndAlso Overhang.OverhangType = "Soffit" Then Overhang.OverhangType = "Overhang"
            Return Overhang
        ElseIf WindVector = New devDept.Geometry.Vector3D(0R, -1R, 0R) Then
            Return PosY()
        ElseIf WindVector = New devDept.Geometry.Vector3D(1R, 0R, 0R) Then
            Dim Overhang = NegX()
            ' Gabled roofs are included here because the ±X rows of a gabled roof cannot take a
            ' soffit.
            If RoofType.InAny("Monoslope", "Flat", "Gabled") AndAlso Overhang.OverhangType = "Soffit" Then Overhang.OverhangType = "Overhang"
            Return Overhang
        ElseIf WindVector = New devDept.Geometry.Vector3D(-1R, 0R, 0R) Then
            Return PosX()
        End If
        ' An unmatched direction breaks into the debugger only for the master user; everyone else
        ' gets a blank overhang.
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        Return New ClsOverhang
    End Function
    ''' <summary>
    ''' Mirror of Windward: the edge on the downwind side of the wind vector, so (0,1,0) selects +Y.
    ''' </summary>
    Public Function Leeward(WindDirection As String, RoofType As String) As ClsOverhang
        Dim WindVector = Functions_ZalsaFen.WindVector(WindDirection)
        If WindVector = New devDept.Geometry.Vector3D(0R, 1R, 0R) Then
            Return PosY()
        ElseIf WindVector = New devDept.Geometry.Vector3D(0R, -1R, 0R) Then
            Dim Overhang = NegY()
            If RoofType.In("Monoslope", "Flat") AndAlso Overhang.OverhangType = "Soffit" Then Overhang.OverhangType = "Overhang"
            Return Overhang
        ElseIf WindVector = New devDept.Geometry.Vector3D(1R, 0R, 0R) Then
            ' +X typically
            Return PosX()
        ElseIf WindVector = New devDept.Geometry.Vector3D(-1R, 0R, 0R) Then
            ' -X typically
            Return NegX()
        End If
        If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        Return New ClsOverhang
    End Function
    Public Function Generate_Output() As ClsOutput_Collection
        ' Returns Nothing, not an empty report, when there are no rows or no visible row has a
        ' real type.
        If Count.IsZero OrElse NotAny(Function(x) x.IsRowVisible AndAlso x.OverhangType.NotIn("None")) Then Return Nothing
        Dim Output As New ClsOutput_Collection
        Output.AddHdr(0, "Overhangs", "Overhang Inputs:", "", "NEUTRAL", Windows.HorizontalAlignment.Left, Nothing, 12, General.HTMLFontStyle.Bold)
        Select Case IsStd
            Case True
                ' Item(0) is the "OH_ALL" row in every seeded layout.
                Dim Overhang = Item(0)
                Output.Add("Std", "Overhangs on all sides are the same", IsStd.ToString, "ENGLISH", PublicUnits.Unit.String)
                Output.Add("OHType", "Type of Roof Wall Intersections", Overhang.OverhangType, "ENGLISH", PublicUnits.Unit.String)
                ' The single width is reported in ft/m, while the table below reports widths in
                ' in/mm.
                If Overhang.OverhangType <> "None" Then Output.Add("OH", "Overhang of Roof Beyond Wall", Overhang.Width, "ENGLISH", PublicUnits.Unit.Length.Ft_m_3places)
            Case Else
                Dim OverhangType As List(Of String) = New List(Of String)
                Dim Location As List(Of String) = New List(Of String)
                Dim Width As List(Of Double) = New List(Of Double)
                ' Only visible rows are listed, and the three lists stay aligned by index to form
                ' the table columns.
                For Each Overhang In Where(Function(_Overhang) _Overhang.IsRowVisible)
                    Location.Add(Overhang.Location)
                    OverhangType.Add(Overhang.OverhangType)
                    Width.Add(Overhang.Width)
                Next
                Dim Table = New Reports.Add.ClsTableData(Me, 0, "", "Overhang Parameters", "", False, False, True)
                Table.Cols.AddStrings(Location, "Overhang Location", "", Windows.HorizontalAlignment.Left)
                Table.Cols.AddStrings(OverhangType, "Overhang Type", "", Windows.HorizontalAlignment.Left)
                Table.Cols.AddDouble("Overhang Width", "", PublicUnits.Unit.Length.In_mm, Width)
                Output.Add(Table.Output(Nothing, True))
        End Select
        Output.AddBlank()
        Return Output
    End Function
#Region " Soffit "
    Public Function Is_Overhang_Or_Soffit() As Boolean
        Return Is_Soffit() OrElse Is_Overhang()
    End Function
    Public Function Is_Soffit() As Boolean
        Return IsOHType("Soffit")
    End Function
    Public Function Is_Overhang() As Boolean
        Return IsOHType("Overhang")
    End Function
    Private Function IsOHType(OHType As String) As Boolean
        If Not HasItems() Then Return False
        ' A row counts only when it is visible and its width is greater than zero.
        Return Any(Function(Overhang) Overhang.IsRowVisible AndAlso Overhang.OverhangType.In(OHType) AndAlso Overhang.Width > 0)
    End Function
    Public Function MaxOHSize() As Double
        ' Unlike MaxWidth, this includes hidden rows and skips only rows typed "None".
        Return Where(Function(x) x.OverhangType <> "None").Select(Function(x) x.Width).Maximum
    End Function
    Public Overrides Sub Validate()
        ' The flag stops Validate from running again while it is already in progress.
        If DisableValidation Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()

        ' Custom needs the current roof to be marked as a custom roof. When the roof type chain is
        ' Nothing, the condition does not pass and no error is added.
        If Not MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.IsCustomRoof AndAlso Configuration = "Custom" Then AddError(NameOf(Configuration), "In order to select Custom Overhangs the roof must be designated as a Custom Roof (Ultimate Feature).", "")

        For Each Overhang In Me
            Overhang.Validate()
        Next
        ' Reset so that the next Configuration assignment validates again.
        DisableValidation = False
    End Sub
#End Region
End Class
