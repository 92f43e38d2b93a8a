' Models one building overhang as none, a plain overhang or a soffit, with a location code, width
' and optional note, and exposes UI entry wrappers for editing and help. The type and width
' setters call Validate, which checks width and location rules against the parent collection's
' configuration and the global roof type, then raises change notifications. HtAtWall and HtAtEdge
' shift heights by width times the slope's tangent. CreatePanels turns the overhang into load
' panels: a top panel and, when asked, an underside panel.
Imports System.Windows
Imports devDept.Geometry
Imports ZalsaDex
Imports ZalsaDex.ValretroFunctions
Imports ZalsaDex.ValretroFileIO
Imports ZalsaDex.Parents
Imports ZalsaDex.PublicEnums
Imports ZalsaDex.PublicUnits.Unit.Length
Imports ZalsaDex.HelpBuilders
<Serializable()>
Public Class ClsOverhang
    Inherits WPFNotificationsBase
    Implements ValretroFileIO.IFileIO
    Implements IUserInput

    ''' <summary>
    ''' Type and width are not assigned here, so they keep their field defaults ("None" and 0), and
    ''' neither property setter runs Validate.
    ''' </summary>
    Public Sub New(_Parent As Object, _configuration As String, _location As String, _IsSoffitVisible As Boolean, Optional _specialNote As String = "")
        Parent = _Parent
        Configuration = _configuration
        Location = _location
        IsSoffitVisible = _IsSoffitVisible
        SpecialNote = _specialNote
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' OverhangType and Width are assigned through their properties, so each assignment goes
    ''' through Validate.
    ''' </summary>
    Public Sub New()
        OverhangType = "None"
        Width = 3
        Location = "OH_ALL"
        DisableValidation = False
    End Sub

    ''' <summary>
    ''' Indicates which configuration is is associated with. Options are Standard, Expanded, and Custom.
    ''' </summary>
    Public Property Configuration As String

    Private ReadOnly Property ConfigurationSelected As String
        Get
            ' Returns Nothing when no ClsOverhang_Collection parent is found.
            Return GetParent(Of ClsOverhang_Collection)(Me)?.Configuration
        End Get
    End Property

    Private _location As String
    ''' <summary>
    ''' 4 letter code Assigned to each building face plus attachement to entire building. Values: OH_ALL,OH_-X, OH_+X, OH_-Y, OH_+Y
    ''' </summary>
    Public Property Location As String
        Get
            Return _location
        End Get
        Set(value As String)
            ' Upper-casing lets the face codes checked in Validate match whatever case is
            ' supplied; a Nothing value would throw here.
            _location = value.ToUpper
        End Set
    End Property

    ''' <summary>
    ''' SetEnable always returns False, so the location is shown but cannot be edited.
    ''' </summary>
    Private _LocationUI As New UIString(Me, NameOf(Location), "Location", "Location of the overhang on the building.", NameOf(LocationUI)) With {
        .Description = "Location of Overhang",
        .SetEnable = Function(x As ClsOverhang) False}
    Public Property LocationUI As UIString
        Get
            Return _LocationUI
        End Get
        Set(value As UIString)
            _LocationUI = value
        End Set
    End Property

    Private _OverhangType As String = "None"
    ''' <summary>
    ''' Type of Overhang. Possible values: NONE, Overhang or Soffit. A soffit type overhang can have different gust factors and therefore is created as a separate object.
    ''' </summary>
    Public Property OverhangType As String
        Get
            ' Under the Custom configuration, a stored Soffit reads as Overhang while soffits are
            ' hidden. The field keeps Soffit, so it comes back if IsSoffitVisible turns on again.
            ' This also changes what Width, WidthSoffit, IsSoffit, GCPI and CreatePanels see.
            If Configuration = "Custom" AndAlso _OverhangType = "Soffit" AndAlso IsSoffitVisible = False Then Return "Overhang"
            Return _OverhangType
        End Get
        Set(value As String)
            _OverhangType = value
            Validate()
        End Set
    End Property

    Public ReadOnly Property OverhangTypeList As List(Of String)
        Get
            Dim lst As New List(Of String) From {"None", "Overhang"}
            ' Soffit is offered only when IsSoffitVisible is set, matching the downgrade in the
            ' OverhangType getter.
            If IsSoffitVisible Then lst.Add("Soffit")
            Return lst
        End Get
    End Property
    Private _OverhangTypeUI As New UIDropDown(Me, NameOf(OverhangType), "Type", "Overhang Type, for certain roof types only certain types may be available. If the Soffit is not in the dropdown list, then it is an indication that the soffit style overhang is not applicable to that particular roof to wall intersection.", NameOf(OverhangTypeUI)) With {
        .Description = "Overhang Type",
        .BindItemSource = NameOf(OverhangTypeList)}
    Public Property OverhangTypeUI As UIDropDown
        Get
            Return _OverhangTypeUI
        End Get
        Set(value As UIDropDown)
            _OverhangTypeUI = value
        End Set
    End Property
    Public Function IsNone() As Boolean
        Return OverhangType = "None"
    End Function

    Public Function IsNotNone() As Boolean
        Return Not IsNone()
    End Function

    Public Function IsSoffit() As Boolean
        Return OverhangType.In("Soffit")
    End Function

    Private _Width As Double
    ''' <summary>
    ''' Width of overhang extends in the horizontal direction from where the base wall meets the roof. (Ft or m)
    ''' </summary>
    Public Property Width As Double
        Get
            ' A None overhang reads as width 0, but _Width is kept and still written by FileIO.
            If IsNone() Then Return 0.0
            Return _Width
        End Get
        Set(value As Double)
            _Width = value
            Validate()
        End Set
    End Property
    Private _WidthUI As New UIEntry(Me, NameOf(Width), PublicConst.UITypes.Number, Ft_m_3places, "Width", "Width of the overhang in feet.", NameOf(WidthUI)) With {
        .SetEnable = Function(x As ClsOverhang) x.IsNotNone()}
    Public Property WidthUI As UIEntry
        Get
            Return _WidthUI
        End Get
        Set(value As UIEntry)
            _WidthUI = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the width of the soffit if it is visible else it gets 0.0. It is a separate object because of gust factors so it needs to be an individual piece
    ''' </summary>
    Public ReadOnly Property WidthSoffit As Double
        Get
            ' Example: a Soffit of width 3 gives 3, while an Overhang of width 3 gives 0.0.
            If OverhangType <> "Soffit" Then Return 0.0
            Return Width
        End Get
    End Property

    Private _SpecialNote As String = ""
    Public Property SpecialNote As String
        Get
            ' A blank note displays as "None". SpecialNoteButtonText and SetEnable test the raw
            ' field, so this placeholder never counts as a real note.
            If IsBlank(_SpecialNote) Then Return "None"
            Return _SpecialNote
        End Get
        Set
            _SpecialNote = Value
        End Set
    End Property

    Public ReadOnly Property SpecialNoteButtonText As String
        Get
            If Not IsBlank(_SpecialNote) Then Return "Click to View"
            Return "None"
        End Get
    End Property

    Private _SpecialNoteUI As New UIButton(Me, NameOf(SpecialNoteButtonText), "Special Note", "Special notes that gives an explanation to help the user this entry.", NameOf(SpecialNoteUI)) With {
        .Description = "Special Notes",
        .SetEnable = Function(x As ClsOverhang) IsNotBlank(x._SpecialNote),
        .ClickMethod = AddressOf SpecialNoteClick}
    Public Property SpecialNoteUI As UIButton
        Get
            Return _SpecialNoteUI
        End Get
        Set(value As UIButton)
            _SpecialNoteUI = value
        End Set
    End Property

    Public Sub SpecialNoteClick()
        ValretroBox.Show(SpecialNote, $"Special Note for Location: {Location}")
    End Sub

    Public Overrides Property IsRowVisible As Boolean
        Get
            ' A row shows only when its Configuration equals the one selected on the parent
            ' collection; assignments to this property are ignored.
            Return Configuration = ConfigurationSelected
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private _IsSoffitVisible As Boolean

    Public Property IsSoffitVisible As Boolean
        Get
            Return _IsSoffitVisible
        End Get
        Set(value As Boolean)
            _IsSoffitVisible = value
        End Set
    End Property

    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' Help builds its output from these entries.
            Return {LocationUI, OverhangTypeUI, WidthUI, SpecialNoteUI}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IHelp.Help
        Get
            Return HelpBuilder.Standard(UserInput, "Overhangs", "Specify Overhangs for Building", "", "", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property

    Public Function HtAtWall(EHt As Double, Slope_Deg As Double) As Double
        ' Only a soffit raises the wall height. Example: EHt 10, Width 2 and a Tan result of 0.5
        ' give 11.
        If OverhangType.In("Soffit") = False Then Return EHt
        Return EHt + Width * Tan(Slope_Deg)
    End Function

    Public Function HtAtEdge(EHt As Double, Slope_Deg As Double) As Double
        ' A soffit keeps the edge at EHt. Any other type lowers it: EHt 10, Width 2 and a Tan
        ' result of 0.5 give 9. A None overhang has Width 0, so it returns EHt unchanged.
        If OverhangType = "Soffit" Then
            Return EHt
        Else
            Return EHt - Width * Tan(Slope_Deg)
        End If
    End Function

    Public Function GCPI()
        ' The result is untyped: 0 for None and Overhang, Nothing for Soffit or any other text.
        Select Case OverhangType
            Case "None" : Return 0
            Case "Overhang" : Return 0
            Case "Soffit" : Return Nothing
            Case Else : Return Nothing
        End Select
    End Function

    Public Overrides Sub FileIO(prefix As String)
        ' The raw fields are written, so a hidden soffit type and a width masked by None are both
        ' preserved; the third argument is passed as each entry's default.
        LineIO($"{prefix}Location", _Location, "OH_ALL")
        LineIO($"{prefix}Type", _OverhangType, "None")
        LineIO($"{prefix}Width", _Width, 3.0)
    End Sub

    Public Overrides Sub Validate()
        ' The flag is set for the whole run, so property changes made during validation return at
        ' once instead of re-entering.
        If DisableValidation = True Then Exit Sub
        DisableValidation = True
        ClearErrorsAll()
        Header = "Overhang"

        ' A zero width is reported only when the type is not None.
        If IsNotNone() AndAlso Width.IsZero() Then ValueMeets(NameOf(Width), Width, ">", 0.0, Ft_m_3places, Header)

        'Custom Overhangs should only be available on Custom Roofs
        Dim CustomOverhang As Boolean? = MainMenuGlobal.ASCE?.Building?.CurrentRoofType?.IsCustomRoof()
        Dim IsCustomRoof As Boolean? = Not CustomOverhang
        ' An error is raised only for a single-face location when the roof is known not to be
        ' custom and the parent configuration is Custom.
        Dim LocationIsCustom As Boolean? = If(CustomOverhang, False, ConfigurationSelected = "Custom") 'If roof is custom then location cannot be custom, Otherwise we need to know if the Configuration is custom
        If LocationIsCustom AndAlso IsCustomRoof Then
            If Location.In("OH_-X", "OH_+X", "OH_-Y", "OH_+Y") Then
                AddError(NameOf(Location), "In order to select Custom Overhangs the roof must be designated as a Custom Roof (Ultimate Feature).", Header)
            End If
        End If

        ' Validation is re-enabled before notifying, so handlers fired by these notifications can
        ' validate again.
        DisableValidation = False
        RaisePropertyChanged(NameOf(IsRowVisible))
        WidthUI.RaisePropertyChanged()
        RaisePropertyChanged(NameOf(SpecialNote))
    End Sub

    Public Function Description() As String
        ' Example: Location "OH_-X", type Overhang and width 3 give "-X: Overhang " followed by
        ' the width formatted to two places.
        Return $"{Location.Replace("OH_", "")}: {OverhangType} {Ft_m_2places.SendStrToForm(Width)}"
    End Function

    Public Function CreatePanels(p1 As Point3D, p2 As Point3D, p3 As Point3D, p4 As Point3D,
                                 descrip As String, zone As String, notes As Boolean, PanelName As String) As ClsPanel_Collection
        ' A None overhang produces no panels.
        If IsNone() Then Return New ClsPanel_Collection
        Dim pnls As New ClsPanel_Collection
        ' IncludeGCpi is set only for a soffit, so an internal pressure coefficient applies only
        ' to soffit panels.
        Dim pnl As New ClsPanel(Location, "Trapezoid", p1, p2, p3, p4, descrip, zone) With {.MWFRSComponent = "Overhang", .IncludeGCpi = IsSoffit(), .Location = PanelName}
        pnls.Add(pnl)

        If notes Then
            ' When notes is set, a flipped copy of the top panel becomes the underside panel.
            Dim pnl2 = pnl.Clone
            pnl2.Flip_About_Y()

            If IsSoffit() Then

                ' The soffit is flattened to the lowest corner height and relabelled from OH to
                ' Soffit.
                Dim lowestZ = pnl2.Points.OrderBy(Function(pt) pt.Z).First.Z
                pnl2.PtLwrLeft.Z = lowestZ
                pnl2.PtLwrRight.Z = lowestZ
                pnl2.PtUprLeft.Z = lowestZ
                pnl2.PtUprRight.Z = lowestZ

                pnl2.MWFRSComponent = "Soffit"
                pnl2.Location = pnl2.Location.Replace("OH", "Soffit")
            Else
                pnl2.MWFRSComponent = "Overhang Bottom"
                ' The plain underside is moved down by 0.0001 so it does not coincide with the top
                ' panel.
                pnl2.Move(0, 0, -0.0001)
            End If
            pnls.Add(pnl2)
        End If

        Return pnls
    End Function

End Class
