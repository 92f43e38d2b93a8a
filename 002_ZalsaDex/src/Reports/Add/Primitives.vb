' Builds three report items, and each one writes itself to several outputs: a rich text box, HTML,
' a MigraDoc PDF, plain batch text and an Excel workbook. The two-column item places the base
' entry beside a second EntryLite built from the same arguments. Its HTML cells and PDF columns
' share one width pattern (41/18/182/18/90), repeated for each half. The long-string item takes
' its single entry from a user-input form and writes one five-cell HTML row. ReportImage takes its
' image either from the Image property or by name, encodes it as PNG base64, and scales the height
' so the aspect ratio is kept in both HTML and PDF. The shared HTMLStyle functions return CSS for
' the table class names that the HTML lines emit.
Imports ClosedXML.Excel
Imports System.Drawing.Imaging
Imports System.IO
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Shapes

Namespace Reports.Add
    ''' <summary>
    ''' Parameter - Description - Value - Unit
    ''' With a two-column layout
    ''' </summary>
    <Serializable> Public Class ParameterDescriptionValue2Col
        Inherits ParameterDescriptionValue

        ''' <summary>
        ''' Regular Constructor
        ''' </summary>
        Public Sub New(Param1 As String, Desc1 As String, Val1 As Object, Unit1 As ClsUnit,
                       Param2 As String, Desc2 As String, Val2 As Object, Unit2 As ClsUnit,
                       Optional Override_Units_Output As String = Nothing)
            ' The first entry goes to the base class and the second is built from the same unit
            ' system and override, so both halves use the same unit output.
            MyBase.New(Param1, Desc1, Val1, Unit1, "ENGLISH", Override_Units_Output, "")
            EntryLite2 = New EntryLite(Param2, Desc2, Val2, Unit2, "ENGLISH", Override_Units_Output, "")
            ' The second unit is kept here because RTBLineAdd passes UnitType1 for the first entry
            ' and UnitType2 for the second.
            UnitType2 = Unit2
        End Sub
        Property EntryLite2 As EntryLite
        Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                ' A dictionary assigned through the setter is returned as it is once it has items.
                ' Otherwise a new one is built on every get, so edits to that computed dictionary
                ' are lost.
                If _CheckOuts.HasItems Then Return _CheckOuts
                Dim dict As New Dictionary(Of String, Object)
                ' An entry with a blank header adds no key. If BuildKey gives the same key for
                ' both headers, Dictionary.Add throws ArgumentException.
                If Not IsBlank(EntryLite.Header) Then
                    dict.Add(BuildKey(EntryLite.Header), EntryLite.ReportValue)
                End If
                If Not IsBlank(EntryLite2.Header) Then
                    dict.Add(BuildKey(EntryLite2.Header), EntryLite2.ReportValue)
                End If
                Return dict
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property
        Property UnitType2 As ClsUnit


        Shared Function HTMLStyle() As String
            Dim strSB As New System.Text.StringBuilder
            ' The widths match the PDF columns, 41/18/182/18/90 for each half. Column 6 gets a
            ' left border and padding, which draws a divider between the two halves.
            strSB.Append("
            /* Double column w/ Desc, Val and Units*/
            table.ParamDescVal2Col {
                display: block;
                margin: 0px;
                padding: 0px;
                width: 700px;
                border-collapse: collapse;
                border-inline-width: 0px;
                border: 0px solid white;
            }

            table.ParamDescVal2Col td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.ParamDescVal2Col td:nth-child(1), table.ParamDescVal2Col td:nth-child(6) {width: 41px;}
            table.ParamDescVal2Col td:nth-child(2), table.ParamDescVal2Col td:nth-child(7) {width: 18px; text-align: center;}
            table.ParamDescVal2Col td:nth-child(3), table.ParamDescVal2Col td:nth-child(8) {width: 182px;}
            table.ParamDescVal2Col td:nth-child(4), table.ParamDescVal2Col td:nth-child(9) {width: 18px; text-align: center;}
            table.ParamDescVal2Col td:nth-child(5), table.ParamDescVal2Col td:nth-child(10) {width: 90px;}

            table.ParamDescVal2Col td:nth-child(6) {
                border-left: solid 0.5px rgba(0,0,0,0.5);
                Padding-left: 4px;}
")
            Return strSB.ToString
        End Function
        Overrides Sub RTBLineAdd(RTB As System.Windows.Controls.RichTextBox)
            ' RTB_Param_Desc_Units is called once per entry, the first entry and then the second,
            ' each with its own unit type.
            ValretroRTB.RTB_Param_Desc_Units(RTB, EntryLite.Header, EntryLite.Description, EntryLite.ReportValue, UnitType1, EntryLite.UnitSystemOutput)
            ValretroRTB.RTB_Param_Desc_Units(RTB, EntryLite2.Header, EntryLite2.Description, EntryLite2.ReportValue, UnitType2, EntryLite2.UnitSystemOutput)
        End Sub
        Overrides Sub HTMLLineAdd(ByRef htmlSB As System.Text.StringBuilder)
            Dim MainDynamicColor = EntryLite.DynamicTextColor
            Dim DynamicColor2 = EntryLite2.DynamicTextColor
            Dim defaultStyle = Html.HTMLInlineStyle(System.Windows.HorizontalAlignment.Left, MainDynamicColor, 12, PublicConst.HTMLFonts.Normal.Style)
            Dim style2 = Html.HTMLInlineStyle(System.Windows.HorizontalAlignment.Left, DynamicColor2, 12, PublicConst.HTMLFonts.Normal.Style)
            Dim line As String = "<table class=""ParamDescVal2Col""><tr>"
            ' The first half's cells are the header, "=", the base Description, a marker and the
            ' prefix plus display unit. The marker is "=" unless ReportValue is Nothing or blank,
            ' in which case it is a single space.
            line &= Html.TDs(New String() {EntryLite.Header, "=", Description, If(EntryLite.ReportValue Is Nothing OrElse IsBlank(EntryLite.ReportValue.ToString), " ", "="), String.Format("{0}{1}", EntryLite.ValuePrefix, EntryLite.DisplayUnit)}, defaultStyle)
            ' An empty right half shows no "=" after its header; this needs both the description
            ' and the display unit to be blank.
            Dim separator As String = If(IsBlank(EntryLite2.Description) And IsBlank(EntryLite2.DisplayUnit), "", "=")
            line &= Html.TDs(New String() {EntryLite2.Header, separator, EntryLite2.Description, If(EntryLite2.ReportValue Is Nothing OrElse IsBlank(EntryLite2.ReportValue.ToString), " ", "="), String.Format("{0}{1}", EntryLite2.ValuePrefix, EntryLite2.DisplayUnit)}, style2)
            line &= "</tr></table>" & Environment.NewLine
            htmlSB.Append(line)
        End Sub
        Overrides Sub PDFLineAdd(document As Document)
            Dim Table1 As New Tables.Table
            ' Add the left side Key and Value Pair
            AddColumn(Table1, 41, ParagraphAlignment.Left, 0)
            AddColumn(Table1, 18, ParagraphAlignment.Center, 0)
            AddColumn(Table1, 182, ParagraphAlignment.Left, 0)
            AddColumn(Table1, 18, ParagraphAlignment.Center, 0)
            AddColumn(Table1, 90, ParagraphAlignment.Left, 0.5)
            ' Add the right side Key and Value Pair
            AddColumn(Table1, 41, ParagraphAlignment.Left, 0)
            AddColumn(Table1, 18, ParagraphAlignment.Center, 0)
            AddColumn(Table1, 182, ParagraphAlignment.Left, 0)
            AddColumn(Table1, 18, ParagraphAlignment.Center, 0)
            AddColumn(Table1, 90, ParagraphAlignment.Left, 0)

            ' One row holds both halves. Cells 0 to 4 are the first entry and cells 5 to 9 are the
            ' second.
            Dim Row1 As Tables.Row = Table1.AddRow
            Dim MainDynamicColor = EntryLite.DynamicTextColor
            Dim DynamicColor2 = EntryLite2.DynamicTextColor

            ' A half is filled only when its header is not blank. Otherwise its five cells stay
            ' empty, but the ten columns keep the other half in place.
            If Not IsBlank(EntryLite.Header) Then
                AddCell(Row1, 0, EntryLite.Header, MainDynamicColor)
                AddCell(Row1, 1, "=", MainDynamicColor)
                AddCell(Row1, 2, EntryLite.Description, MainDynamicColor)
                AddCell(Row1, 3, If(EntryLite.ReportValue Is Nothing OrElse IsBlank(EntryLite.ReportValue.ToString), " ", "="), MainDynamicColor)
                AddCell(Row1, 4, String.Format("{0}{1}", EntryLite.ValuePrefix, EntryLite.DisplayUnit), MainDynamicColor)
            End If
            If Not IsBlank(EntryLite2.Header) Then
                AddCell(Row1, 5, EntryLite2.Header, DynamicColor2)
                AddCell(Row1, 6, "=", DynamicColor2)
                AddCell(Row1, 7, EntryLite2.Description, DynamicColor2)
                AddCell(Row1, 8, If(EntryLite2.ReportValue Is Nothing OrElse IsBlank(EntryLite2.ReportValue.ToString), " ", "="), DynamicColor2)
                AddCell(Row1, 9, String.Format("{0}{1}", EntryLite2.ValuePrefix, EntryLite2.DisplayUnit), DynamicColor2)
            End If
            ' The table is appended to the document's last section, so the document needs at least
            ' one section before this call.
            document.LastSection.Add(Table1)
        End Sub
        Overrides Sub BatchLineAdd(textSB As System.Text.StringBuilder)
            ' Writes one text line per entry in the form Header=Description | marker |
            ' prefix+unit. For example, with a blank ReportValue the marker between the bars is a
            ' single space.
            textSB.Append(String.Format("{0}={1} | {2} | {3}{4}{5}", EntryLite.Header, EntryLite.Description, If(EntryLite.ReportValue Is Nothing OrElse IsBlank(EntryLite.ReportValue.ToString), " ", "="), EntryLite.ValuePrefix, EntryLite.DisplayUnit, Environment.NewLine))
            textSB.Append(String.Format("{0}={1} | {2} | {3}{4}{5}", EntryLite2.Header, EntryLite2.Description, If(EntryLite2.ReportValue Is Nothing OrElse IsBlank(EntryLite2.ReportValue.ToString), " ", "="), EntryLite2.ValuePrefix, EntryLite2.DisplayUnit, Environment.NewLine))
        End Sub
        ''' <summary>
        ''' This item writes nothing to Excel.
        ''' </summary>
        Overrides Sub ExcelLineAdd(workBook As XLWorkbook)
        End Sub
    End Class

    ''' <summary>
    ''' Parameter - Description - Value - Unit
    ''' In a long String format
    ''' </summary>
    <Serializable> Public Class ParameterDescriptionValueLongString
        Inherits ParameterDescriptionValue

        ''' <summary>
        ''' Constructor with Long String
        ''' </summary>
        ''' <param name="UIClass"> Class Instance from the Form containing the IEntry </param>
        ''' <param name="UI"> An Entry Interface which will NOT be modified</param>
        Public Sub New(UIClass As IUserInput, UI As IEntry)
            ' Header, description and unit type come from the entry. The value is read through
            ' GetPropertyValue on the form instance, with no unit override.
            MyBase.New(UI.Header, UI.Description, UI.GetPropertyValue(UIClass), UI.UnitType, "ENGLISH", Nothing, "")
        End Sub



        ''' <summary>
        ''' The cell widths 71+18+303+18+290 add up to 700, the table width.
        ''' </summary>
        Shared Function HTMLStyle() As String
            Return "
            /* Single column */
            table.ParamDescLongStringValue {
                border-collapse: collapse;
                min-height: 16.972px;
                display: block;
                margin: 0px;
                padding: 0px;
                width: 700px;
                border-collapse: collapse;
                border-inline-width: 0px;
                border: 0px solid white;
            }

            table.ParamDescLongStringValue td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.ParamDescLongStringValue td:nth-child(1) {width: 71px;}
            table.ParamDescLongStringValue td:nth-child(2), table.ParamDescLongStringValue td:nth-child(4) {width: 18px; text-align: center;}
            table.ParamDescLongStringValue td:nth-child(3) {width: 303px;}
            table.ParamDescLongStringValue td:nth-child(5) {width: 290px;}
        "
        End Function
        Overrides Sub HTMLLineAdd(ByRef htmlSB As System.Text.StringBuilder)
            ' Header and Description are passed to Html.FixLtGt before they are placed into cells.
            Html.FixLtGt(EntryLite.Header)
            Html.FixLtGt(EntryLite.Description)

            Dim dynColor = EntryLite.DynamicTextColor
            ' Unlike the two-column item's fixed left alignment and size 12, this style uses the
            ' item's own Alignment, TextSize and TextStyle, with the entry's dynamic colour, and
            ' is applied to the whole table.
            Dim inlineStyle = Html.HTMLInlineStyle(Alignment, dynColor, TextSize, TextStyle)
            Dim line As String
            line = String.Format("<table class=""ParamDescLongStringValue"" {0}><tr>", inlineStyle)
            line &= String.Format("<td>{0}</td>", EntryLite.Header)
            line &= String.Format("<td>{0}</td>", "=")
            line &= String.Format("<td>{0}</td>", EntryLite.Description)
            ' The same marker rule applies: "=" when ReportValue has text, and a space when it is
            ' Nothing or blank.
            line &= String.Format("<td>{0}</td>", If(EntryLite.ReportValue Is Nothing OrElse IsBlank(EntryLite.ReportValue.ToString), " ", "="))
            line &= String.Format("<td>{0}{1}</td>", EntryLite.ValuePrefix, EntryLite.DisplayUnit)
            line &= String.Format("</tr></table>{0}", Environment.NewLine)
            htmlSB.Append(line)
        End Sub
    End Class

    ''' <summary>
    ''' A report item that shows one image, sized by ImageWidth and placed by Alignment.
    ''' </summary>
    <Serializable> Public Class ReportImage
        Inherits ReportItem
        Property ImageName As String
        Property Image As System.Drawing.Image

        Property ImageWidth As Integer

        ReadOnly Property FinalImage As System.Drawing.Image
            Get
                ' An explicitly set Image takes priority. GetImageFromName runs only when Image is
                ' Nothing, and it runs again on every access.
                Return If(Me.Image, GetImageFromName(ImageName))
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string for a Nothing image or for any exception thrown while encoding.
        ''' </summary>
        Function GetBase64ImageFromImage(resourceImage As System.Drawing.Image) As String
            Try
                If resourceImage Is Nothing Then Return ""
                ' This conversion throws for an image that is not a Bitmap, and the Catch below
                ' then returns an empty string.
                Dim resourceBitmap As System.Drawing.Bitmap = resourceImage
                If resourceBitmap Is Nothing Then
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then ValretroBox.Show($"Missing Image Resource: {resourceImage}", "", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.None, System.Windows.MessageBoxResult.None, "Yes", "No", "Cancel")
                    ValretroLog.ValretroLogAppend($"Missing Image Resource: {resourceImage}", False)
                    Return ""
                End If

                Dim base64String As String = String.Empty
                Using stream As New MemoryStream()
                    ' The image is always saved as PNG, which matches the data:image/png prefix in
                    ' GetImageHTML.
                    resourceBitmap.Save(stream, ImageFormat.Png)
                    Dim imageBytes As Byte() = stream.ToArray()
                    base64String = Convert.ToBase64String(imageBytes)
                End Using

                Return base64String
            Catch ex As Exception
                Return ""
            End Try
        End Function
        ReadOnly Property Image64 As String
            Get
                ' The "base64:" prefix is the MigraDoc form for passing image data to AddImage.
                ' When encoding fails, the result is just "base64:", which is 7 characters.
                Return String.Format("base64:{0}", GetBase64ImageFromImage(FinalImage))
            End Get
        End Property

        Function GetImageHTML() As String
            If FinalImage Is Nothing Then
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
                ValretroLog.ValretroLogAppend($"Error Finding Image: {ImageName}", False)
                Return ""
            End If
            Dim ratio As Double
            Dim finalHeight As String

            ' Height scales by the same factor as width. For example, ImageWidth 300 with a
            ' 600x400 image gives ratio 0.5 and height 200.
            ratio = ImageWidth / FinalImage.Width
            finalHeight = Math.Round(FinalImage.Height * ratio, 0).ToString

            ' Define centerStart and centerEnd
            Dim centerStart As String, centerEnd As String

            ' Left and Right are wrapped in their own tags. Every other alignment, including
            ' Stretch, is centred.
            Select Case Alignment
                Case System.Windows.HorizontalAlignment.Left
                    centerStart = "<left> "
                    centerEnd = "</left> "
                Case System.Windows.HorizontalAlignment.Right
                    centerStart = "<right> "
                    centerEnd = "</right> "
                Case Else
                    centerStart = "<center> "
                    centerEnd = "</center> "
            End Select

            ' The image is encoded again here, separately from Image64.
            Dim img64 As String = GetBase64ImageFromImage(FinalImage)
            ' Generate the HTML string
            Dim imgHTML As String = String.Format("{0}<img src=""data:image/png;base64,{1}"" width=""{2}"" height=""{3}"" /> {4}", centerStart, img64, ImageWidth, finalHeight, centerEnd)

            Return imgHTML
        End Function

        Overrides Sub RTBLineAdd(RTB As System.Windows.Controls.RichTextBox)
        End Sub
        Overrides Sub HTMLLineAdd(ByRef htmlSB As System.Text.StringBuilder)
            ' The image markup is passed in as the line text, together with the item's alignment,
            ' colour, style and size.
            Html.SB_Norm_Line(Alignment, GetImageHTML, htmlSB, TextColor, TextStyle, TextSize)
        End Sub

        Overrides Sub PDFLineAdd(document As Document)
            ' A length of 10 or less means only the 7-character prefix is present, so nothing is
            ' added when encoding failed or no image was found.
            If Not Image64.Length > 10 Then Exit Sub
            Dim ThisImage = document.LastSection.AddImage(Image64)
            Select Case Alignment
                Case System.Windows.HorizontalAlignment.Left
                    ThisImage.Left = ShapePosition.Left
                Case System.Windows.HorizontalAlignment.Right
                    ThisImage.Left = ShapePosition.Right
                Case Else
                    ThisImage.Left = ShapePosition.Center
            End Select
            ' The PDF uses 90% of ImageWidth. For example, 300 becomes 270, and a 600x400 image
            ' then gets ratio 0.45 and height 180.
            ThisImage.Width = ImageWidth * 0.9
            Dim ratio = ImageWidth * 0.9 / FinalImage.Width
            Dim finalHeight = Math.Round(FinalImage.Height * ratio, 0).ToString
            ThisImage.Height = finalHeight
        End Sub
        ''' <summary>
        ''' Images produce no batch text and no Excel output.
        ''' </summary>
        Overrides Sub BatchLineAdd(textSB As System.Text.StringBuilder)
        End Sub
        Overrides Sub ExcelLineAdd(workBook As XLWorkbook)
        End Sub
    End Class

End Namespace
