' Edits the report page settings: header and footer images, top and bottom margins, and header
' alignment. Each image button opens a Replace/Remove/Cancel prompt, copies a chosen picture to a
' fixed PNG in the application folder and stores that path in MasterReportSettings.ReportInfo. The
' button caption is derived from whether the stored image path exists, so each click handler
' raises a change for its caption afterwards. The margin entries hold no value of their own; they
' read and write the master report settings directly. UserInput and Help expose these entries to
' the shared input form and help output.
Imports System.Drawing
Imports System.IO
Imports System.Windows

<Serializable>
Public Class ClsReportSettings : Inherits WPFNotificationsBase : Implements IUserInput
    Sub New()

        ' Each button's caption is bound by name to the matching ButtonReport…Text property, and
        ' its click is routed to the handler below.
        ReportHeaderUI = New UIButton(Me, NameOf(ButtonReportHeaderText), "ReportHeader", $"Click to Select, Replace, or Remove a Report Header. {vbCrLf}Images will scale to the width of the printable page. {vbCrLf}Recommended Minimum Resolution is 700px Wide.", NameOf(ReportHeaderUI)) With {.Description = "Report Header (Image)", .ClickMethod = AddressOf ReportHeaderClick, .Col0Color = Media.Brushes.Aqua}
        ReportFooterUI = New UIButton(Me, NameOf(ButtonReportFooterText), "ReportFooter", $"Click to Select, Replace, or Remove a Report Footer. {vbCrLf}Images will scale to the width of the printable page. {vbCrLf}Recommended Minimum Resolution is 700px Wide.", NameOf(ReportFooterUI)) With {.Description = "Report Footer (Image)", .ClickMethod = AddressOf ReportFooterClick, .Col0Color = Media.Brushes.Aqua}

        ' Get and set go straight to the master report margin, so every settings instance shares
        ' one value; input is clamped to 0–1, e.g. 1.5 is stored as 1 and -0.2 as 0.
        MarginTop = New Units.Length(Me, "Top Margin", "Top Margin", "", PublicConst.Sign.UnSigned, NameOf(MarginTop)) With {.SetToolTip = Function(x As ClsReportSettings) $"Enter a Margin Value between {Unit.Length.In_mm_Flex.SendStrToForm(0.0, True, False)} and {Unit.Length.In_mm_Flex.SendStrToForm(1.0, True, False)}.", .BaseOverrideGet = Function(x As ClsReportSettings) MasterReportSettings.ReportInfo.ReportMarginTop, .BaseOverrideSet = Sub(x As ClsReportSettings, Value As Double) MasterReportSettings.ReportInfo.ReportMarginTop.Value = Value.AtLeast(0).AtMost(1)}
        MarginBottom = New Units.Length(Me, "Bottom Margin", "Bottom Margin", "", PublicConst.Sign.UnSigned, NameOf(MarginBottom)) With {.SetToolTip = Function(x As ClsReportSettings) $"Enter a Margin Value between {Unit.Length.In_mm_Flex.SendStrToForm(0.0, True, False)} and {Unit.Length.In_mm_Flex.SendStrToForm(1.0, True, False)}.", .BaseOverrideGet = Function(x As ClsReportSettings) MasterReportSettings.ReportInfo.ReportMarginBottom, .BaseOverrideSet = Sub(x As ClsReportSettings, Value As Double) MasterReportSettings.ReportInfo.ReportMarginBottom.Value = Value.AtLeast(0).AtMost(1)}

        HeaderAlignmentUI = New UIDropDown(Me, NameOf(HeaderAlignment), NameOf(HeaderAlignment), "Select the Alignment of the Headers.", NameOf(HeaderAlignmentUI)) With {.Description = "Headers Alignment", .BindItemSource = NameOf(HeaderAlignmentList)}

    End Sub

    Public ReadOnly Property ButtonReportHeaderText As String
        Get
            ' The caption flips to "Edit Header" only when the stored path points at a file that
            ' exists on disk.
            Return If(MasterReportSettings.ReportInfo.ReportHeaderImage.Value.FileExists(), "Edit Header", "Upload Header")
        End Get
    End Property
    Public Property ReportHeaderUI As UIButton
    Private Sub ReportHeaderClick()
        Dim HeaderImagePath = Path.Combine(AppInfo.AppPath, "HeaderImage.PNG")
        ' With no existing image there is nothing to replace or remove, so the prompt is skipped
        ' and the result is taken as Yes, going straight to the file picker; the custom box labels
        ' Yes/No/Cancel as Replace/Remove/Cancel, with Cancel as the default.
        Dim Result As MessageBoxResult = If(MasterReportSettings.ReportInfo.ReportHeaderImage.Value.FileExists(), ValretroBox.Show("Would you like to Replace or remove the existing Header Image?", "Edit Header", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.Cancel, "Replace", "Remove", "Cancel"), MessageBoxResult.Yes)

        Select Case Result
            Case MessageBoxResult.Yes
                Dim dlg As New Microsoft.Win32.OpenFileDialog With {.Title = "Report Header Image File.", .Filter = "Image Files|*.BMP;*.JPG;*.GIF;*.PNG"}
                If dlg.ShowDialog Then
                    ' The chosen BMP, JPG, GIF or PNG is decoded and re-encoded as PNG at the
                    ' fixed path, so the stored header is always that one file whatever the source
                    ' format.
                    Dim bm As New Bitmap(dlg.FileName)
                    ' Any earlier copy at the fixed path is deleted before the new image is
                    ' written.
                    If HeaderImagePath.FileExists Then File.Delete(HeaderImagePath)
                    bm.Save(HeaderImagePath, System.Drawing.Imaging.ImageFormat.Png)
                    MasterReportSettings.ReportInfo.ReportHeaderImage.Value = HeaderImagePath
                End If
                dlg = Nothing
            Case MessageBoxResult.No
                ' Remove deletes the fixed-path file but leaves the stored path as it is; when the
                ' stored path is that file, FileExists then fails and the caption returns to
                ' "Upload Header".
                If HeaderImagePath.FileExists Then File.Delete(HeaderImagePath)
            Case MessageBoxResult.Cancel
                'Do Nothing
        End Select

        ' Raised after every outcome, including Cancel, so the bound button caption is re-read.
        RaisePropertyChanged(NameOf(ButtonReportHeaderText))
    End Sub

    Public ReadOnly Property ButtonReportFooterText As String
        Get
            Return If(MasterReportSettings.ReportInfo.ReportFooterImage.Value.FileExists(), "Edit Footer", "Upload Footer")
        End Get
    End Property
    Public Property ReportFooterUI As UIButton
    Private Sub ReportFooterClick()
        Dim FooterImagePath = Path.Combine(AppInfo.AppPath, "FooterImage.PNG")
        ' Same flow as the header: no existing footer means the picker opens directly as if
        ' Replace were chosen.
        Dim Result As MessageBoxResult = If(MasterReportSettings.ReportInfo.ReportFooterImage.Value.FileExists(), ValretroBox.Show("Would you like to replace or remove the existing Footer Image?", "Edit Footer", MessageBoxButton.YesNoCancel, MessageBoxImage.None, MessageBoxResult.Cancel, "Replace", "Remove", "Cancel"), MessageBoxResult.Yes)

        Select Case Result
            Case MessageBoxResult.Yes
                Dim dlg As New Microsoft.Win32.OpenFileDialog With {.Title = "Report Footer Image File.", .Filter = "Image Files|*.BMP;*.JPG;*.GIF;*.PNG"}
                If dlg.ShowDialog Then
                    Dim bm As New Bitmap(dlg.FileName)
                    If FooterImagePath.FileExists Then File.Delete(FooterImagePath)
                    ' The stored footer path is updated only after the new PNG has been saved.
                    bm.Save(FooterImagePath, System.Drawing.Imaging.ImageFormat.Png)
                    MasterReportSettings.ReportInfo.ReportFooterImage.Value = FooterImagePath
                End If
                dlg = Nothing
            Case MessageBoxResult.No
                If FooterImagePath.FileExists Then File.Delete(FooterImagePath)
            Case MessageBoxResult.Cancel
                'Do Nothing
        End Select

        ' Refreshes the footer button caption after the file may have been added or deleted.
        RaisePropertyChanged(NameOf(ButtonReportFooterText))
    End Sub


    Public Property MarginTop As Units.Length

    Public Property MarginBottom As Units.Length

    ''' <summary>
    ''' Holds one of the HeaderAlignmentList entries; it starts as "Center".
    ''' </summary>
    Public Property HeaderAlignment As String = "Center"

    ''' <summary>
    ''' A new list is built on each read; the dropdown binds to it by name as its item source.
    ''' </summary>
    Public ReadOnly Property HeaderAlignmentList As List(Of String)
        Get
            Return {"Left", "Center", "Right"}.ToList
        End Get
    End Property
    Public Property HeaderAlignmentUI As UIDropDown


    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            ' These four entries are the ones handed to the input form, in this order.
            Return {ReportHeaderUI, ReportFooterUI, MarginTop, MarginBottom}
        End Get
    End Property

    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As Windows.HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Dim coll As New ClsOutput_Collection
            coll.AddHdr(0, "Image Settings", "Image Settings", "", "NEUTRAL", HorizontalAlignment.Center, Nothing, 12, General.HTMLFontStyle.Bold)
            coll.AddBlank()
            coll.AddLineMulti("• Images will scale to the width of the printable page.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            coll.AddLineMulti("• Recommended Minimum Resolution is 700px Wide.", Nothing, HorizontalAlignment.Left, 12, General.HTMLFontStyle.Regular, 105)
            coll.AddBlank()

            ' The generic help for this object's inputs follows the image notes written above.
            coll.Add(HelpBuilders.HelpBuilder.Standard(Me, "Report Settings", "Report Settings", "", "", Nothing, 0, HorizontalAlignment.Center))
            coll.AddBlank()

            Return coll.[With]()
        End Get
    End Property


End Class
