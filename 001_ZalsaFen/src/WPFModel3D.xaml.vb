' Shows a dialog that draws the wind-pressure 3D model for one chosen wind direction and pressure
' case, lists the base reactions for that case in a grid, and prints either the current case or
' every case as fixed pages. LaunchForm copies the model, structure and MWFRS type from the shared
' standard before the window opens. On load, Update_Form decides which direction and pressure
' radio buttons are visible and how they are labeled. Each radio button's Checked handler sets
' WindDirection or PressType and calls Regenerate, which redraws the model through MWFRS_3DModel
' and rebuilds the reactions grid. Printing reads that same state, so the batch print switches
' cases by checking the radio buttons in turn.
Imports devDept.Eyeshot.Entities
Imports ZalsaDex
Imports MathNet.Numerics
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports devDept.Graphics

''' <summary>
''' The state below is filled by LaunchForm and the radio handlers, and is read by the model build,
''' the reactions grid and the printed pages, so all three always show the same case.
''' </summary>
Public Class WPFModel3D


    ''' <summary>
    ''' Replaced with a new collection on every UpdateForceDG call; it is both the grid's
    ''' ItemsSource and the source of the printed reaction rows, with values already converted to
    ''' display units.
    ''' </summary>
    Private Property ListReactions As ClsReactions_Collection
    Private Property Model3d As ClsModel3D
    Private Property Building As ClsBuilding
    ''' <summary>
    ''' Chapter label taken from the standard; it picks the fallback labels and direction keys when
    ''' the model has no wind elements.
    ''' </summary>
    Private Property MwfrsType As String

    ''' <summary>
    ''' Key passed to the model build and to the reaction lookup; it is either a radio button's
    ''' label or a fixed key chosen in the direction handlers.
    ''' </summary>
    Private Property WindDirection As String
    ''' <summary>
    ''' Starts as "+GCPi" to match RdPos, which is checked on load; RdType_Checked switches it among
    ''' "+GCPi", "-GCPi" and "Min Pressure".
    ''' </summary>
    Private Property PressType As String = "+GCPi"

    ''' <summary>
    ''' The wiring must be in place before the window loads, because the load sequence checks radio
    ''' buttons whose handlers regenerate the model.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The settings panel raises these events from its print buttons; Window_Closed removes the
        ' same handlers.
        AddHandler EyeShotMWFRSSettings.ExecutePrintCurrentMethod, AddressOf PrintDocument
        AddHandler EyeShotMWFRSSettings.ExecutePrintAllMethod, AddressOf PrintAllDocument
        EyeshotToolBar.Eyeshot3d = Eyeshot3D
        ' Regenerating the viewer calls back into MWFRS_3DModel through this delegate, so the
        ' model always reflects the current WindDirection and PressType.
        Eyeshot3D.ModelBuild = AddressOf MWFRS_3DModel
        Eyeshot3D.EyeShotColorDefault = AddressOf App.EyeShotColorDefault
        ' Sets the viewer so that Z points up, and sets the arrow and text size to 1.
        Eyeshot3D.SetViewToUpAxisZ()
        Eyeshot3D.VectorSize = 1
        Eyeshot3D.TextSize = 1
        EyeShotMWFRSSettings.Eyeshot3D = Eyeshot3D
        EyeShotMWFRSSettings.EyeshotPanelLayers = EyeshotPanelLayers
        EyeshotPanelLayers.Eyeshot3d = Eyeshot3D
        Eyeshot3D.UpdateLayerCollection = AddressOf EyeshotPanelLayers.UpdateBindings
        ' Columns are defined once here; each Regenerate only swaps the ItemsSource.
        SetupDgReactions()
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' This detaches the print handlers added in New.
        RemoveHandler EyeShotMWFRSSettings.ExecutePrintCurrentMethod, AddressOf PrintDocument
        RemoveHandler EyeShotMWFRSSettings.ExecutePrintAllMethod, AddressOf PrintAllDocument
    End Sub

    ''' <summary>
    ''' Must be used in place of a bare ShowDialog: the load handler reads Model3d, Building and
    ''' MwfrsType, and those are set only here.
    ''' </summary>
    Public Sub LaunchForm()
        Me.Model3d = MainMenuGlobal.ASCE.Standard.Model3D
        Me.Building = MainMenuGlobal.ASCE.Standard.Structure
        Me.MwfrsType = MainMenuGlobal.ASCE.Standard.MWFRSType
        ' Modal, so this call returns only after the window closes.
        Me.ShowDialog()

    End Sub

    Private Sub WPFModel3D_Load(sender As Object, e As EventArgs) Handles Me.Loaded
        ' The design workspace is created before any model or zoom call uses it.
        DirectCast(Eyeshot3D.VPDesign, devDept.Eyeshot.Control.WorkspaceBase).CreateControl()

        ' Runs before any radio button is checked, so the buttons already have their labels and
        ' visibility when their handlers fire.
        Update_Form()

        ' Checking one of these buttons fires RdWindNormal_CheckedChanged. That handler writes
        ' UseTornadoLoads back from RdWindTornado, which by then agrees with the stored flag, and
        ' then regenerates the MWFRS output.
        RdWindNormal.IsChecked = Not MainMenuGlobal.ASCE.Standard.UseTornadoLoads
        RdWindTornado.IsChecked = MainMenuGlobal.ASCE.Standard.UseTornadoLoads
        ' The tornado option can only be chosen when the standard reports that tornado loads are
        ' required; the tooltip set next explains this when the option is disabled.
        RdWindTornado.IsEnabled = MainMenuGlobal.ASCE.Standard.AreTornadoLoadsRequired(Nothing)
        RdWindTornado.ToolTip = "Normal Wind Type"
        RdWindTornado.ToolTip = If(RdWindTornado.IsEnabled, "Tornado Wind Type", "Tornado Wind Type is Not Applicable.")


        ' Checking these fires their handlers, which set the initial WindDirection and PressType
        ' and regenerate the model; this comes before ShowModelUpdates is turned on.
        RdNormtoRidge.IsChecked = True
        RdPos.IsChecked = True

        Eyeshot3D.ShowModelUpdates = True
        ' Runs again once model updates are shown, so the first visible drawing and grid match the
        ' default case.
        Regenerate()

        EyeshotPanelLayers.UpdateBindings()
        ' Fits the view to the model, which is complete by this point.
        DirectCast(Eyeshot3D.VPDesign, devDept.Eyeshot.Control.Workspace).ZoomFit()

    End Sub

    ''' <summary>
    ''' The property names passed here (Description, Fx through Mz) must match the reaction objects'
    ''' properties, and the headers carry the current force and moment unit labels.
    ''' </summary>
    Private Sub SetupDgReactions()
        WPFHelpers.SetupDGItem(DgReactions, "Description", "Description", 250, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "Fx " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, "Fx", 100, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "Fy " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, "Fy", 100, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "Fz " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, "Fz", 100, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "Mx " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, "Mx", 110, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "My " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, "My", 110, Nothing, BindingMode.TwoWay)
        WPFHelpers.SetupDGItem(DgReactions, "Mz " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, "Mz", 110, Nothing, BindingMode.TwoWay)
    End Sub

    ''' <summary>
    ''' Every button is collapsed first, so any button not shown below takes no layout space. When
    ''' the model has wind elements, their direction and pressure lists supply the labels in order.
    ''' Otherwise the labels come from the structure type, building type, roof type and chapter.
    ''' </summary>
    Private Sub Update_Form()
        WPFHelpers.Collapse({RdNormtoRidge, RdParToRidge, RdNormToEave, RdParToRidge1, RdPos, RdNeg, RdMin})

        ' Lists are read by index: a model with five directions shows only the first four, and a
        ' model with two pressure types leaves RdMin collapsed.
        If Not Model3d.WindElems Is Nothing Then
            Dim WindDirections = Model3d.WindElems.WindDirectionsAll
            Dim PressureTypes = Model3d.WindElems.PressureTypes
            If WindDirections.Count >= 1 Then WPFHelpers.ShowContent(RdNormtoRidge,
                                                                     WindDirections.ElementAtOrDefault(0), Visibility.Visible)
            If WindDirections.Count >= 2 Then WPFHelpers.ShowContent(RdNormToEave,
                                                                     WindDirections.ElementAtOrDefault(1), Visibility.Visible)
            If WindDirections.Count >= 3 Then WPFHelpers.ShowContent(RdParToRidge,
                                                                     WindDirections.ElementAtOrDefault(2), Visibility.Visible)
            If WindDirections.Count >= 4 Then WPFHelpers.ShowContent(RdParToRidge1,
                                                                     WindDirections.ElementAtOrDefault(3), Visibility.Visible)
            If PressureTypes.Count >= 1 Then WPFHelpers.ShowContent(
                    RdPos, PressureTypes.ElementAtOrDefault(0), Visibility.Visible)
            If PressureTypes.Count >= 2 Then WPFHelpers.ShowContent(
                    RdNeg, PressureTypes.ElementAtOrDefault(1), Visibility.Visible)
            If PressureTypes.Count >= 3 Then WPFHelpers.ShowContent(
                    RdMin, PressureTypes.ElementAtOrDefault(2), Visibility.Visible)
        Else


            ' The direction labels are picked first (L Shaped, then the Ch 28 group, then open Ch
            ' 27 buildings, then by roof type), and the pressure labels are then picked by chapter
            ' alone.
            If MainMenuGlobal.ASCE.Settings.StrucType = "Building" Then
                If Model3d.Building.BuildingType = "L Shaped" Then
                    WPFHelpers.ShowContent(RdNormtoRidge, "Wind Dir +X", Visibility.Visible)
                    WPFHelpers.ShowContent(RdParToRidge, "Wind Dir -Y", Visibility.Visible)
                    WPFHelpers.ShowContent(RdNormToEave, "Wind Dir -X", Visibility.Visible)
                    WPFHelpers.ShowContent(RdParToRidge1, "Wind Dir +Y", Visibility.Visible)
                ElseIf MwfrsType.In({"Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical Low-Rise"}) Then
                    WPFHelpers.ShowContent(RdNormtoRidge, "Transverse", Visibility.Visible)
                    WPFHelpers.ShowContent(RdParToRidge, "Longitudinal", Visibility.Visible)
                    WPFHelpers.ShowContent(RdNormToEave, "Transverse Torsional", Visibility.Visible)
                    WPFHelpers.ShowContent(RdParToRidge1, "Longitudinal Torsional", Visibility.Visible)
                ElseIf MwfrsType.In({"Ch 27", "Ch 27 Pt 1"}) And Building.BuildingType = "Open" Then
                    WPFHelpers.ShowContent(RdNormtoRidge, "Wind Dir 0 Deg", Visibility.Visible)
                    WPFHelpers.ShowContent(RdParToRidge, "Wind Dir 90 Deg", Visibility.Visible)
                    If Building.RoofType.ToLower = "Open Monoslope".ToLower Then
                        WPFHelpers.ShowContent(RdNormToEave, "Wind Dir 180 Deg", Visibility.Visible)
                    End If
                Else
                    ' Only the Monoslope and Sawtooth roofs use three direction buttons; the other
                    ' roof types show two.
                    Select Case Model3d.Building.RoofType
                        Case "Monoslope", "Sawtooth"
                            WPFHelpers.ShowContent(RdParToRidge, "Wind Parallel to Ridge", Visibility.Visible)
                            WPFHelpers.ShowContent(RdNormtoRidge, "Wind Normal to Ridge (High Side)", Visibility.Visible)
                            WPFHelpers.ShowContent(RdNormToEave, "Wind Normal to Eave (Low Side)", Visibility.Visible)

                        Case "Flat", "Stepped"
                            WPFHelpers.ShowContent(RdNormtoRidge, "Wind Normal to Length", Visibility.Visible)
                            WPFHelpers.ShowContent(RdParToRidge, "Wind Parallel to Length", Visibility.Visible)

                        Case "Domed"
                            WPFHelpers.ShowContent(RdNormtoRidge, "Load Case A", Visibility.Visible)
                            WPFHelpers.ShowContent(RdParToRidge, "Load Case B", Visibility.Visible)
                        Case Else
                            WPFHelpers.ShowContent(RdNormtoRidge, "Wind Normal to Ridge", Visibility.Visible)
                            WPFHelpers.ShowContent(RdParToRidge, "Wind Parallel to Ridge", Visibility.Visible)
                    End Select
                End If

                ' The RdNeg button for Ch 27 Pt 2 has no RdMin entry, so only two pressure buttons
                ' appear for that chapter.
                Select Case MwfrsType
                    Case "Ch 27", "Ch 27 Pt 1"
                        If Building.BuildingType = "Open" Then
                            WPFHelpers.ShowContent(RdPos, "Load Case A", Visibility.Visible)
                            WPFHelpers.ShowContent(RdNeg, "Load Case B", Visibility.Visible)
                            WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                        Else
                            WPFHelpers.ShowContent(RdPos, "Positive Internal Pressure (+GCPi)", Visibility.Visible)
                            WPFHelpers.ShowContent(RdNeg, "Negative Internal Pressure (-GCPi)", Visibility.Visible)
                            WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                        End If
                    Case "Ch 27 Pt 2"
                        WPFHelpers.ShowContent(RdPos, "Load Case 1", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNeg, "Load Case 2", Visibility.Visible)
                    Case "Ch 28", "Ch 28 Pt 1", "Analytical Low-Rise"
                        WPFHelpers.ShowContent(RdPos, "Positive Internal Pressure (+GCPi)", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNeg, "Negative Internal Pressure (-GCPi)", Visibility.Visible)
                        WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                    Case "Ch 28 Pt 2"
                        WPFHelpers.ShowContent(RdPos, "Load Case 1", Visibility.Visible)
                        ' Visibility here comes from IsPressure2, so the button can be Hidden and
                        ' still keep its place in the layout.
                        WPFHelpers.ShowContent(RdNeg, "Load Case 2", IsPressure2)
                        WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                    Case "FBC"
                        WPFHelpers.ShowContent(RdPos, "+ Internal Pressure", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNeg, "- Internal Pressure", IsPressure2)
                        WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                    Case Else
                        WPFHelpers.ShowContent(RdPos, "Positive Internal Pressure (+GCpi)", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNeg, "Negative Internal Pressure (-GCpi)", Visibility.Visible)
                        WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                End Select

            Else
                ' Structures that are not buildings get a fixed set of labels: solar panels get
                ' one direction and three pressure cases, and every other type gets four
                ' directions and no pressure buttons.
                Select Case MainMenuGlobal.ASCE.Settings.StrucType
                    Case "Solar Panels on Roof", "Solar Panels on Ground"
                        WPFHelpers.ShowContent(RdNormtoRidge, "Wind", Visibility.Visible)
                        WPFHelpers.ShowContent(RdPos, "Downward Pressure", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNeg, "Uplift Pressure", Visibility.Visible)
                        WPFHelpers.ShowContent(RdMin, "Minimum Pressures", Visibility.Visible)
                    Case Else
                        WPFHelpers.ShowContent(RdNormtoRidge, "Wind Normal to Ridge", Visibility.Visible)
                        WPFHelpers.ShowContent(RdNormToEave, "Wind Normal to Eave", Visibility.Visible)
                        WPFHelpers.ShowContent(RdParToRidge, "Wind Parallel to Ridge", Visibility.Visible)
                        WPFHelpers.ShowContent(RdParToRidge1, "Wind Normal to Eave1", Visibility.Visible)
                End Select
            End If


        End If

    End Sub

    ''' <summary>
    ''' Visible only when at least one wind element for the current WindDirection has a nonzero
    ''' "-GCPi" pressure. When WindElems is Nothing, the null-conditional call yields Nothing, which
    ''' If treats as False, so the result is Hidden.
    ''' </summary>
    Private Function IsPressure2() As Visibility
        If Model3d.WindElems?.Any(Function(trap) trap.WindDirection = WindDirection AndAlso
                                                 trap.WindPressTypes.GetPressure("-GCPi").IsNotZero) Then
            Return Visibility.Visible
        Else
            Return Visibility.Hidden
        End If
    End Function

    ''' <summary>
    ''' The preview window calls PrintCurrentDocument to build its content, and is owned by the
    ''' window that hosts this control.
    ''' </summary>
    Private Sub PrintDocument(sender As Object, e As EventArgs)
        PrintPreview.OpenFixedDelegate(AddressOf PrintCurrentDocument, Windows.Window.GetWindow(Me))
    End Sub
    ''' <summary>
    ''' One page per visible direction and pressure, each checked in turn so its handler rebuilds
    ''' the model and reactions; the buttons checked before are checked again afterwards.
    ''' </summary>
    Private Sub PrintAllDocument(sender As Object, e As EventArgs)
        PrintPreview.OpenFixedDelegate(AddressOf PrintAllDocuments, Windows.Window.GetWindow(Me))
    End Sub
    ''' <summary>
    ''' Checking a button that is not yet checked fires its Checked handler, and that handler is
    ''' what rebuilds the model and ListReactions before each page is captured. For example, two
    ''' visible directions and three visible pressures give six pages.
    ''' </summary>
    Private Function PrintAllDocuments() As FixedDocument
        ' Records the user's selection so it can be restored afterwards; checking these buttons
        ' again fires their handlers, which brings the model back to the case shown before
        ' printing.
        Dim Checked = {RdNormtoRidge, RdParToRidge, RdNormToEave, RdParToRidge1, RdPos, RdNeg, RdMin}.Where(Function(x) x.IsChecked).ToList
        Dim Pages As New List(Of FixedPage)
        ' Only visible buttons are used, so collapsed or Hidden cases (such as a Hidden RdNeg)
        ' produce no page.
        For Each RdDir In {RdNormtoRidge, RdParToRidge, RdNormToEave, RdParToRidge1}.Where(Function(x) x.Visibility = Visibility.Visible)
            RdDir.IsChecked = True
            For Each RdPress In {RdPos, RdNeg, RdMin}.Where(Function(x) x.Visibility = Visibility.Visible)
                RdPress.IsChecked = True
                Pages.Add(PrintCurrentPage())
            Next
        Next
        Checked.ForEach(Sub(x) x.IsChecked = True)
        Return PrintPreview.BuildFixedDocument(Pages)
    End Function
    Private Function PrintCurrentDocument() As FixedDocument
        Return PrintPreview.BuildFixedDocument({PrintCurrentPage()})
    End Function
    ''' <summary>
    ''' The page is laid out top to bottom: a title, a subheader, six model views in three rows of
    ''' two, the reactions table, and then the pressure layers. Left and Top are the running cursor
    ''' for each block.
    ''' </summary>
    Private Function PrintCurrentPage() As FixedPage
        Dim FixPage As FixedPage

        FixPage = PrintPreview.GetFixedPage()


        Dim MaxWidth = PrintPreview.SelectedPaperSize.PrintableSize.Width
        Dim MaxHeight = PrintPreview.SelectedPaperSize.PrintableSize.Height
        ' Two pictures sit side by side with a 20 unit gap; for example, a printable width of 720
        ' gives pictures 350 wide.
        Dim PicWidth = (MaxWidth - 20) / 2

        ' Height kept free for the layer listing at the bottom: the number of layers whose names
        ' contain neither "arrow" nor "dimension", divided by 3, rounded up, times 20. Seven such
        ' layers give Ceiling(7/3) * 20 = 60.
        Dim PageCount = Math.Ceiling((DirectCast(Eyeshot3D.VPDesign, devDept.Eyeshot.Control.Workspace).Layers.Where(Function(x1) Not x1.Name.ToLower.Contains("arrow") AndAlso Not x1.Name.ToLower.Contains("dimension")).Count / 3)) * 20
        ' The cap takes effect at 31 or more counted layers, so the pictures never shrink by more
        ' than 200 in total.
        If PageCount > 200 Then PageCount = 200

        ' The remaining height, after a fixed 340 for the headings and table and the layer
        ' reserve, is split across three rows. A height of 1000 with a reserve of 60 gives (1000 -
        ' 340 - 60) / 3 = 200 per picture.
        Dim PicHeight = (MaxHeight - 340 - PageCount) / 3


        Dim Left = PaperSize.LeftMargin
        Dim Top As Double = PaperSize.TopMargin

        '####################################################################
        '################### Print Image Title ##############################
        PaperSettings.AddText(FixPage, "Wind Pressures - Main Wind Force Resisting System (MWFRS)", Left, Top,
                              MaxWidth, 24, HorizontalAlignment.Center, Media.Brushes.Blue,
                              FontWeights.Normal, Nothing, Nothing, False, True)
        '####################################################################
        '################### Print Image Sub Text ###########################
        Top += 10
        PaperSettings.AddText(FixPage, GetSubHeader, Left, Top, MaxWidth, 18, HorizontalAlignment.Center,
                              Media.Brushes.Black, FontWeights.Thin, Nothing, Nothing, False, True)
        '####################################################################
        '################### Print Image ####################################
        Top += 20
        ' The original viewport is kept and a clone with the same display mode takes its place
        ' while the six views are drawn. This way the view changes made for each picture land on
        ' the copy, and the user's on-screen view is put back and refreshed afterwards.
        Dim Vp As devDept.Eyeshot.Control.Viewport = Eyeshot3D.VPDesign.Viewports(0)
        Eyeshot3D.VPDesign.Viewports(0) = DirectCast(Eyeshot3D.VPDesign.Viewports(0).Clone(), devDept.Eyeshot.Control.Viewport)
        Eyeshot3D.VPDesign.Viewports(0).DisplayMode = Vp.DisplayMode

        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "ISO View", devDept.Eyeshot.viewType.Isometric, True)

        Left += PicWidth + 20

        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "Top View", devDept.Eyeshot.viewType.Top, True)

        Left = PaperSize.LeftMargin
        Top += PicHeight + 20
        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "Left View", devDept.Eyeshot.viewType.Left, True)

        Left += PicWidth + 20
        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "Right View", devDept.Eyeshot.viewType.Right, True)

        Left = PaperSize.LeftMargin
        Top += PicHeight + 20

        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "Front View", devDept.Eyeshot.viewType.Front, True)

        Left += PicWidth + 20
        ZalsaDex.Print.AddEyeShotBox(FixPage, Eyeshot3D.VPDesign, PicWidth, PicHeight, Left, Top,
                     "Rear View", devDept.Eyeshot.viewType.Rear, True)

        Eyeshot3D.VPDesign.Viewports(0) = Vp
        DirectCast(Eyeshot3D.VPDesign, devDept.Eyeshot.Control.Workspace).Refresh()


        '#######################################################################################################################
        '###################       Print Reaction Table                                   #####################################
        Left = PaperSize.LeftMargin
        Top += PicHeight + 40
        PaperSettings.AddText(FixPage, "Reactions at Building Base", Left, Top, MaxWidth, 24, HorizontalAlignment.Center,
                              Media.Brushes.Blue, FontWeights.Normal, Nothing, Nothing, False, True)
        Top += 10
        ' The width is split into nine units: Description takes three and each of the six force
        ' and moment columns takes one.
        Dim rw = PrintPreview.SelectedPaperSize.PrintableSize.Width / 9
        PaperSettings.AddText(FixPage, "Description", Left, Top, rw * 3, 12, HorizontalAlignment.Left, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "Fx " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "Fy " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "Fz " & PublicUnits.Unit.Force.Kip_KN.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "Mx " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "My " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, False)
        PaperSettings.AddText(FixPage, "Mz " & PublicUnits.Unit.Moment.Kft_KNm.UnitParenthesis, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing,
                              FontWeights.Bold, Nothing, TextDecorations.Underline, True, True)

        ' The last AddText in each row passes True as its final flag; Left is reset to the margin
        ' before each row, and Top moves down 5 between rows.
        Left = PaperSize.LeftMargin
        Top += 5

        ' These values were already converted to display units by UpdateForceDG, so they print
        ' exactly as the grid shows them.
        For Each Rct In ListReactions
            PaperSettings.AddText(FixPage, Rct.Description, Left, Top, rw * 3, 12, HorizontalAlignment.Left, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.Fx, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.Fy, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.Fz, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.Mx, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.My, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, False)
            PaperSettings.AddText(FixPage, Rct.Mz, Left, Top, rw, 12, HorizontalAlignment.Right, Nothing, Nothing, Nothing, Nothing, True, True)
            Left = PaperSize.LeftMargin
            Top += 5
        Next


        '####################################################################
        '################### Print Image Locate #############################
        Top += 30

        PaperSettings.AddText(FixPage, "Pressures", Left, Top, MaxWidth, 24, HorizontalAlignment.Center, Media.Brushes.Blue,
                              FontWeights.Normal, Nothing, Nothing, False, True)
        Top += 10

        ' The pressure layer listing is drawn by the viewer control, starting from the current
        ' cursor.
        Eyeshot3D.PrintLayers(FixPage, Left, Top)


        Return FixPage
    End Function

    ''' <summary>
    ''' Builds the page subheader from the labels of the checked buttons. For direction,
    ''' RdParToRidge1's label is used when none of the first three is checked; for pressure, RdMin's
    ''' label is used when neither RdPos nor RdNeg is checked. For example: "Transverse AND Positive
    ''' Internal Pressure (+GCPi)".
    ''' </summary>
    Private Function GetSubHeader() As String

        Dim WindDir As String = If(RdNormtoRidge.IsChecked, CStr(RdNormtoRidge.Content), If(RdParToRidge.IsChecked, CStr(RdParToRidge.Content), If(RdNormToEave.IsChecked, CStr(RdNormToEave.Content), CStr(RdParToRidge1.Content))))
        ' This local PressType hides the class property of the same name inside this function.
        Dim PressType As String = If(RdPos.IsChecked, CStr(RdPos.Content), If(RdNeg.IsChecked, CStr(RdNeg.Content), CStr(RdMin.Content)))

        Return $"{WindDir} AND {PressType}"

    End Function
    ''' <summary>
    ''' Handles Checked for both wind-type buttons. It stores the choice on the shared standard and
    ''' recomputes the MWFRS output before the model is redrawn, so the drawing and reactions use
    ''' the new loads.
    ''' </summary>
    Private Sub RdWindNormal_CheckedChanged(sender As Object, e As EventArgs) Handles RdWindNormal.Checked, RdWindTornado.Checked
        MainMenuGlobal.ASCE.Standard.UseTornadoLoads = RdWindTornado.IsChecked.Value
        DirectCast(MainMenuGlobal.ASCE.Standard, ASCE7StandardsBase).Generate_Output_MWFRS()
        Regenerate()
    End Sub

    ''' <summary>
    ''' When the model has wind elements, the button's label (taken from WindDirectionsAll in
    ''' Update_Form) is itself the direction key. Otherwise a fixed key is chosen: L Shaped first,
    ''' then Open, then by chapter.
    ''' </summary>
    Private Sub RdNormtoRidge_CheckedChanged(sender As Object, e As EventArgs) Handles RdNormtoRidge.Checked
        If Model3d.WindElems.HasItems Then
            WindDirection = RdNormtoRidge.Content.ToString
            Regenerate()
            Return
        End If

        ' The fallback keys are the ones passed to the model build and to Find_Reactions; they do
        ' not have to match the text shown on the button.
        If Building.BuildingType = "L Shaped" Then
            WindDirection = "Wind Dir +X"
        ElseIf Building.BuildingType = "Open" Then
            WindDirection = "Wind Dir 0 Deg"
        Else
            WindDirection = If(MwfrsType.In({"Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical Low-Rise", "Simplified"}),
                               "Transverse", "Normal to Ridge"
                                   )
        End If
        Regenerate()

    End Sub

    ''' <summary>
    ''' Follows the same pattern as RdNormtoRidge_CheckedChanged: the label is the key when wind
    ''' elements exist, and otherwise the fallback is "Wind Dir -Y", "Wind Dir 90 Deg", or
    ''' Longitudinal / "Parallel to Ridge" by chapter.
    ''' </summary>
    Private Sub RdParToRidge_CheckedChanged(sender As Object, e As EventArgs) Handles RdParToRidge.Checked
        If Model3d.WindElems.HasItems Then
            WindDirection = RdParToRidge.Content.ToString
            Regenerate()
            Return
        End If
        If Building.BuildingType = "L Shaped" Then
            WindDirection = "Wind Dir -Y"
        ElseIf Building.BuildingType = "Open" Then
            WindDirection = "Wind Dir 90 Deg"
        Else
            WindDirection = If(
                MwfrsType.In({"Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical Low-Rise", "Simplified"}),
                "Longitudinal", "Parallel to Ridge"
                    )
        End If
        Regenerate()
    End Sub

    ''' <summary>
    ''' Same pattern; in the fallback, Simplified is not in the chapter list here, so for Simplified
    ''' the key is "Normal to Eave" rather than "Transverse Torsional".
    ''' </summary>
    Private Sub RdNormToEave_CheckedChanged(sender As Object, e As EventArgs) Handles RdNormToEave.Checked
        If Model3d.WindElems.HasItems Then
            WindDirection = RdNormToEave.Content.ToString
            Regenerate()
            Return
        End If
        If Building.BuildingType = "L Shaped" Then
            WindDirection = "Wind Dir -X"
        ElseIf Building.BuildingType = "Open" Then
            WindDirection = "Wind Dir 180 Deg"
        Else
            WindDirection = If(
                MwfrsType.In({"Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical Low-Rise"}),
                "Transverse Torsional", "Normal to Eave"
            )

        End If
        Regenerate()
    End Sub

    ''' <summary>
    ''' Same pattern, but the fallback has no Open branch: any building that is not L Shaped gets a
    ''' key chosen by chapter.
    ''' </summary>
    Private Sub RdParToRidge1_CheckedChanged(sender As Object, e As EventArgs) Handles RdParToRidge1.Checked
        If Model3d.WindElems.HasItems Then
            WindDirection = RdParToRidge1.Content.ToString
            Regenerate()
            Return
        End If
        If Building.BuildingType = "L Shaped" Then
            WindDirection = "Wind Dir +Y"
        Else
            WindDirection = If(
                MwfrsType.In({"Ch 28", "Ch 28 Pt 1", "Ch 28 Pt 2", "Analytical Low-Rise"}),
                "Longitudinal Torsional", "Parallel to Ridge -X"
            )
        End If
        Regenerate()
    End Sub


    ''' <summary>
    ''' A single handler for the three pressure buttons; the key follows whichever one is checked,
    ''' and "Min Pressure" also makes UpdateForceDG leave out the walls-only reactions.
    ''' </summary>
    Private Sub RdType_Checked(sender As Object, e As EventArgs) Handles RdPos.Checked, RdMin.Checked, RdNeg.Checked
        If RdPos.IsChecked Then PressType = "+GCPi"
        If RdNeg.IsChecked Then PressType = "-GCPi"
        If RdMin.IsChecked Then PressType = "Min Pressure"
        Regenerate()
    End Sub

    ''' <summary>
    ''' The order matters: the graphics refresh rebuilds the model (through the ModelBuild delegate
    ''' set in New) before the reactions grid and layer panel read the new state.
    ''' </summary>
    Private Sub Regenerate()
        Eyeshot3D.GraphicsRefreshInstant()
        UpdateForceDG()
        EyeshotPanelLayers.UpdateBindings()
    End Sub

    ''' <summary>
    ''' Its signature matches the viewer's ModelBuild delegate. It hands the current direction key,
    ''' pressure key and chapter to the model, which draws into the given viewer, and then refreshes
    ''' the layer panel bindings.
    ''' </summary>
    Private Sub MWFRS_3DModel(Eyeshot3D As UCEyeshot3D, Optional UpdateTextArrowSliders As Boolean = True)
        ValretroLog.ValretroLogAppend("Start Model3d.MWFRS_3DModel Method.", False)
        Model3d.MWFRS_3DModel(WindDirection, PressType, MwfrsType, Eyeshot3D)

        EyeshotPanelLayers.UpdateBindings()
        ValretroLog.ValretroLogAppend("End Model3d.MWFRS_3DModel Method.", False)

    End Sub

    ''' <summary>
    ''' Looks up two reaction sets for the current case, "Walls and Roof" and "Walls Only", and
    ''' rebuilds ListReactions from whichever are found. A set that is not found (Nothing) is
    ''' skipped, so the grid can end up empty.
    ''' </summary>
    Private Sub UpdateForceDG()
        Dim ReacOs = Model3d.ReacSummary.Find_Reactions(WindDirection, PressType,
                                                        "Walls and Roof")
        Dim ReacOnlyWalls = Model3d.ReacSummary.Find_Reactions(WindDirection, PressType,
                                                               "Walls Only")
        ListReactions = New ClsReactions_Collection
        If ReacOs IsNot Nothing Then
            ' For open buildings the combined row is relabeled "Open Bldg Roof"; for other
            ' buildings its description is kept as it is.
            ReacOs.Description = CStr(If(Model3d.Building.BuildingType = "Open", "Open Bldg Roof",
                                         ReacOs.Description))
            ListReactions.Add(ReacOs)
        End If

        ' The walls-only row is added only for buildings that are not open and only when the
        ' pressure case is not "Min Pressure".
        If Model3d.Building.BuildingType <> "Open" AndAlso
           ReacOnlyWalls IsNot Nothing AndAlso Not PressType = "Min Pressure" Then ListReactions.Add(ReacOnlyWalls)

        ' Each value is converted to the current display units in place, on the objects in the
        ' list, before binding; the printed table reads the same converted values.
        For Each rc In ListReactions
            rc.Fx = PublicUnits.Unit.Force.Kip_KN.SendStrToForm(rc.Fx, False, False)
            rc.Fy = PublicUnits.Unit.Force.Kip_KN.SendStrToForm(rc.Fy, False, False)
            rc.Fz = PublicUnits.Unit.Force.Kip_KN.SendStrToForm(rc.Fz, False, False)
            rc.Mx = PublicUnits.Unit.Moment.Kft_KNm.SendStrToForm(rc.Mx, False, False)
            rc.My = PublicUnits.Unit.Moment.Kft_KNm.SendStrToForm(rc.My, False, False)
            rc.Mz = PublicUnits.Unit.Moment.Kft_KNm.SendStrToForm(rc.Mz, False, False)
        Next

        ' A new collection is assigned each time, so the grid rebinds to the rows for the current
        ' case.
        DgReactions.ItemsSource = ListReactions


    End Sub


End Class
