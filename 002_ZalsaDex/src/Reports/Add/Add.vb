Imports System.ComponentModel
Imports ClosedXML.Excel
Imports MigraDoc.DocumentObjectModel
Imports MigraDoc.DocumentObjectModel.Tables
Imports MigraDoc.Rendering
Imports Ookii.Dialogs.Wpf
Imports System.Net.Mail
Imports System.IO.Compression
Imports devDept.Eyeshot.Translators
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Text
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports ZalsaDex.Utilities.WPFandUI
Imports Parameter2 = ZalsaDex.Ref.Classes.Entry(Of String)
Imports Drawing = MigraDoc.DocumentObjectModel.Shapes.Drawing

Namespace Reports.Add
    ''' <summary> Report line with Parameter, Value 1 & Value 2 AND a Value 3 columns. </summary>
    <Serializable>
    Public Class ParaDescVal3 : Inherits DescVal2Col
        ''' <summary>
        ''' Third value. Its header and description label the whole row in every output.
        ''' </summary>
        Property EntryLite3 As EntryLite
        Sub New(param As String, Desc As String, Val1 As Double, Val2 As Double, Val3 As Double, UnitType As ClsUnit, Units_Input As String, Optional Override_Units_Output As String = Nothing)

            ' Both base entries get the same parameter, description and unit type, so all three
            ' values share one label and one unit type. The third entry is built separately below.
            MyBase.New(param, param, Desc, Desc, Val1, Val2, UnitType, UnitType, Override_Units_Output)

            'Gather units
            EntryLite3 = New EntryLite(param, Desc, Val3, UnitType, Units_Input, Override_Units_Output, "")

        End Sub

#Region "Check Outs"

        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                ' Once the setter has assigned a dictionary with items, that one is returned.
                ' Otherwise one is built here, and it is not kept, so each read builds a new one.
                If _CheckOuts.HasItems Then Return _CheckOuts

                Dim dict = New Dictionary(Of String, Object)
                ' A blank header gives an empty check-out dictionary.
                If Not EntryLite3.Header.IsBlank Then
                    ' The suffixes keep the three values under one header apart, since
                    ' Dictionary.Add throws on a repeated key. For header "Fy" the keys are built
                    ' from "Fy_1", "Fy_2" and "Fy_3". The values are the display strings, not raw
                    ' report values.
                    dict.Add(BuildKey($"{EntryLite3.Header}_1"), EntryLite.DisplayUnit)
                    dict.Add(BuildKey($"{EntryLite3.Header}_2"), EntryLite2.DisplayUnit)
                    dict.Add(BuildKey($"{EntryLite3.Header}_3"), EntryLite3.DisplayUnit)
                End If

                Return dict
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property
#End Region

#Region "  HTML  "
        ''' <summary> This method generates the CSS stylesheet for the HTML version of the calculation tables. Note that each 
        '''           item instance also has inline styling but this stylesheet is used for all instances of HTML tables.  </summary>
        Public Shared Function HTMLStyle() As String
            Return "
            /* Double column w/ Desc, Val and Units*/

            table.Desc3Cols{
                display: block;
                margin: 0px;
                padding: 0px;
                width: 700px;
                border-collapse: collapse;
                border-inline-width: 0px;
                border: 0px solid white;
            }

            table.Desc3Cols td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.Desc3Cols td:nth-child(1) {width: 50px;}
            table.Desc3Cols td:nth-child(2) {width: 350px; white-space: pre;}
            table.Desc3Cols td:nth-child(3), table.Desc3Cols td:nth-child(4), table.Desc3Cols td:nth-child(5) {width: 100px; text-align: right;}
"
        End Function
#End Region

        ''' <summary> Adds values to a <see cref="System.Windows.Controls.RichTextBox"/> so they don't have to be 
        '''           re-formatted in code behind. These functions reduce code clutter. </summary> 
        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            ' Values are narrowed to Single before formatting, which keeps about seven significant
            ' digits.
            RTB_Line_Cols3(RTB, Description, Convert.ToSingle(EntryLite.ReportValue), Convert.ToSingle(EntryLite2.ReportValue), Convert.ToSingle(EntryLite3.ReportValue), UnitType1)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for HTML report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            'Scrub inputs
            FixLtGt(Description)
            With EntryLite3
                FixLtGt(.Header)
                FixLtGt(.Description)
            End With

            'Break out Style to allow trimming within code
            Dim style As String = HTMLInlineStyle(HorizontalAlignment.Left, PublicConst.HTMLFonts.Normal.Color, 12.0F, PublicConst.HTMLFonts.Normal.Style)

            ' Five cells in this order match the nth-child widths in HTMLStyle: 50 + 350 + 100 +
            ' 100 + 100 = 700 px, the table width.
            Dim strSB = New StringBuilder
            strSB.Append($"<table class=""Desc3Cols"" {style}><tr>")                               'Header
            strSB.Append($"<td>{EntryLite3.Header}:</td>")                                       'Value Description Header
            strSB.Append($"<td>{EntryLite3.Description}</td>")                                   'Value Description 
            strSB.Append($"<td>{EntryLite.DisplayUnit}</td>")                                   'Value 1 Units
            strSB.Append($"<td>{EntryLite2.DisplayUnit}</td>")                                   'Value 2 Units
            strSB.Append($"<td>{EntryLite3.DisplayUnit}</td>")                                   'Value 3 Units
            strSB.Append($"</tr></table>{Environment.NewLine}")
            htmlSB.Append(strSB.ToString)

        End Sub

        ''' <summary> This adds values to a <see cref="Document"/> for PDF report so they are not re-formatted in code behind.
        '''           This function reduces code clutter .  </summary> 
        Public Overrides Sub PDFLineAdd(document As Document)
            'Create Table Object and columns
            Dim table As New Tables.Table
            ' Same widths as the HTML stylesheet so PDF and HTML columns line up. The AddCell
            ' indexes 0 to 4 below depend on this column order.
            AddColumn(table, 50, ParagraphAlignment.Left, 0)
            AddColumn(table, 350, ParagraphAlignment.Left, 0)
            AddColumn(table, 100, ParagraphAlignment.Right, 0)
            AddColumn(table, 100, ParagraphAlignment.Right, 0)
            AddColumn(table, 100, ParagraphAlignment.Right, 0)
            'Add Value 1
            Dim row As Tables.Row = table.AddRow
            AddCell(row, 0, $"{EntryLite3.Header}:", Nothing)
            AddCell(row, 1, EntryLite3.Description, Nothing)
            AddCell(row, 2, EntryLite.DisplayUnit, Nothing)
            AddCell(row, 3, EntryLite2.DisplayUnit, Nothing)
            AddCell(row, 4, EntryLite3.DisplayUnit, Nothing)

            'Add to the document
            document.LastSection.Add(table)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for a text report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
            ' Text layout is "Header:Description| v1 | v2 | v3", one line per item.
            textSB.Append($"{EntryLite3.Header}:{EntryLite3.Description}| {EntryLite.DisplayUnit} | {EntryLite2.DisplayUnit} | {EntryLite3.DisplayUnit}{Environment.NewLine}")
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)

        End Sub


    End Class

    ''' <summary> Report lines with Parameter, Description and Value columns for each entry. </summary>
    <Serializable>
    Public Class Parameter1Column : Inherits ReportItem
        Property EntryLites As IEnumerable(Of EntryLite)
        ''' <summary>
        ''' EntryLites stays Nothing here. It must be set before CheckOuts or any renderer runs,
        ''' because For Each over Nothing throws.
        ''' </summary>
        Sub New()
        End Sub
        Sub New(Entries As IEnumerable(Of IEntry))
            EntryLites = EntryStruct.EntryLites(Entries, False)
        End Sub
#Region "Check Outs"
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                If _CheckOuts.HasItems Then Return _CheckOuts

                Dim l = New Dictionary(Of String, Object)
                ' Every entry with a non-blank header adds a key. Two entries whose keys come out
                ' equal make Add throw.
                For Each e In EntryLites
                    If e.Header.IsBlank Then Continue For
                    Dim chkOutKey = $"{e.Header}"
                    l.Add(BuildKey(chkOutKey), e.ReportValue)
                Next
                Return l
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property
#End Region


        ''' <summary> This method generates the CSS stylesheet for the HTML version of the calculation tables. Note that each 
        '''           item instance also has inline styling but this stylesheet is used for all instances of HTML tables.  </summary>
        Public Shared Function HTMLStyle() As String
            Return "
            /* Single column */
            table.ParamDescUnit {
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

            table.ParamDescUnit td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.ParamDescUnit td:nth-child(1) {width: 71px;}
            table.ParamDescUnit td:nth-child(2), table.ParamDescUnit td:nth-child(4) {width: 18px; text-align: center;}
            table.ParamDescUnit td:nth-child(3) {width: 483px;}
            table.ParamDescUnit td:nth-child(5) {width: 110px;}
        "
        End Function

        ''' <summary> Adds values to a <see cref="System.Windows.Controls.RichTextBox"/> so they don't have to be 
        '''           re-formatted in code behind. These functions reduce code clutter. </summary> 
        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            For Each el In EntryLites
                RTB_EntryLite_Col1(RTB, el)
            Next
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for HTML report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)

            For Each p In EntryLites
                With p
                    'Scrub inputs
                    FixLtGt(.Header)
                    FixLtGt(.Description)

                    ' The style is built per entry so each line can carry its own text color.
                    Dim style As String = HTMLInlineStyle(Alignment, p.DynamicTextColor, TextSize, TextStyle)
                    Dim s As String = $"<table class=""ParamDescUnit"" {style}><tr>"

                    ' A blank header still emits five empty cells, which keeps the column
                    ' structure of the table.
                    If .Header.IsBlank Then
                        s &= TDsBlank(5, "")
                    Else
                        ' Cell order matches the stylesheet widths: 71 + 18 + 483 + 18 + 110 = 700
                        ' px.
                        s &= TDs({ .Header, "=", .Description, "=", .ReportUnit}, "")
                    End If

                    s &= $"</tr></table>{Environment.NewLine}"
                    htmlSB.Append(s)

                End With
            Next

        End Sub

        ''' <summary> This adds values to a <see cref="Document"/> for PDF report so they are not re-formatted in code behind.
        '''           This function reduces code clutter .  </summary> 
        Public Overrides Sub PDFLineAdd(document As Document)
            'Create Table Object 
            Dim table As New Tables.Table

            'Columns
            AddColumn(table, 71, ParagraphAlignment.Left, 0)
            ' Widths mirror the ParamDescUnit stylesheet. The AddCell indexes 0 to 4 below depend
            ' on this order.
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 483, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 110, ParagraphAlignment.Left, 0)

            For Each p In EntryLites
                ' The row is added before the header test, so a blank header leaves an empty row
                ' in the PDF rather than dropping the line.
                Dim row As Tables.Row = table.AddRow
                With p
                    If Not .Header.IsBlank Then
                        AddCell(row, 0, .Header, .DynamicTextColor)
                        AddCell(row, 1, "=", .DynamicTextColor)
                        AddCell(row, 2, .Description, .DynamicTextColor)
                        AddCell(row, 3, "=", .DynamicTextColor)
                        AddCell(row, 4, $"{ .ValuePrefix}{ .ReportUnit}", .DynamicTextColor)
                    End If
                End With
            Next

            'Add to the document
            document.LastSection.Add(table)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for a text report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
            For Each p In EntryLites
                'Using variables to shorten lines so less wrapping
                Dim par As String = p.Header
                Dim desc As String = p.Description
                Dim u As String = p.ReportUnit
                ' One text line per entry, in the form "Header=Description | = | value". Blank
                ' headers are included.
                textSB.Append($"{par}={desc} | = | {u}{Environment.NewLine}")
            Next
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)

        End Sub

    End Class

    ''' <summary> Report line with Parameter, Description and Value columns.  </summary>
    <Serializable>
    Public Class ParameterDescriptionValue : Inherits ReportItem
        'Required Input variables
        Property EntryLite As EntryLite
        ''' <summary>
        ''' UnitsInput defaults to "ENGLISH", so callers passing values in another unit system must
        ''' name it.
        ''' </summary>
        Sub New(Param As String, Desc As String, Value As Object, Unit_Type As ClsUnit, Optional UnitsInput As String = "ENGLISH", Optional UnitsOutputOverride As String = Nothing, Optional ValPrefix As String = "")

            EntryLite = New EntryLite(Param, Desc, Value, Unit_Type, UnitsInput, UnitsOutputOverride, ValPrefix)

            'Sets the formatting type
            UnitType1 = Unit_Type

        End Sub

#Region "Check Outs"
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                If _CheckOuts.HasItems Then Return _CheckOuts

                Dim dict = New Dictionary(Of String, Object)
                ' Lines with a blank header produce no check-out.
                If Not EntryLite.Header.IsBlank Then _
                    dict.Add(BuildKey(EntryLite.Header), EntryLite.ReportValue)

                Return dict
            End Get
            Set(value As Dictionary(Of String, Object))
                _CheckOuts = value
            End Set
        End Property
#End Region

        Property UnitType1 As ClsUnit

        ''' <summary> This method generates the CSS stylesheet for the HTML version of the calculation tables. Note that each 
        '''           item instance also has inline styling but this stylesheet is used for all instances of HTML tables.  </summary>
        Public Shared Function HTMLStyle() As String
            Return "
            /* Single column */
            table.ParamDescUnit {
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

            table.ParamDescUnit td {
                word-break: break-all;
                vertical-align: top;
                min-height: 12px;
                margin: 0px;
                padding: 0px;
            }

            table.ParamDescUnit td:nth-child(1) {width: 71px;}
            table.ParamDescUnit td:nth-child(2), table.ParamDescUnit td:nth-child(4) {width: 18px; text-align: center;}
            table.ParamDescUnit td:nth-child(3) {width: 483px;}
            table.ParamDescUnit td:nth-child(5) {width: 110px;}
        "
        End Function

        ''' <summary> Adds values to a <see cref="System.Windows.Controls.RichTextBox"/> so they don't have to be 
        '''           re-formatted in code behind. These functions reduce code clutter. </summary> 
        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
            RTB_Param_Desc_Units(RTB, EntryLite.Header, EntryLite.Description, EntryLite.ReportValue, UnitType1, EntryLite.UnitSystemOutput)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for HTML report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            'Scrub inputs
            With EntryLite
                FixLtGt(.Header)
                FixLtGt(.Description)
            End With

            'Fix alignment for fractions
            If UnitType1 IsNot Nothing AndAlso
       UnitType1.Name.In(PublicUnits.Unit.Unity.Places3.Name,
                         PublicUnits.Unit.Unity.Places0.Name,
                         PublicUnits.Unit.Unity.PlusOrMinus05.Name,
                         PublicUnits.Unit.Unity.PlusOrMinus10.Name,
                         PublicUnits.Unit.Unity.Difference.Name
                             ) Then
                Alignment = HorizontalAlignment.Left
            End If

            'Break out Style to allow trimming within code
            Dim style As String = HTMLInlineStyle(Alignment, EntryLite.DynamicTextColor, TextSize, TextStyle)
            Dim strSB = New StringBuilder
            strSB.Append($"<table class=""ParamDescUnit"" {style}><tr>")
            strSB.Append($"<td>{EntryLite.Header}</td>")
            strSB.Append($"<td>{"="}</td>")
            strSB.Append($"<td>{EntryLite.Description}</td>")
            ' AndAlso binds tighter than OrElse, so the separator is a space when the value is
            ' Nothing or a blank String, and "=" for any other value, including zero or a
            ' non-blank string. This keeps label-only lines from ending in a dangling equals sign.
            strSB.Append($"<td>{If(EntryLite.ReportValue Is Nothing OrElse EntryLite.ReportValue.GetType = GetType(String) AndAlso EntryLite.ReportValue.ToString.IsBlank, " ", "=")}</td>")
            strSB.Append($"<td>{EntryLite.ValuePrefix}{EntryLite.DisplayUnit}</td>")
            strSB.Append($"</tr></table>{Environment.NewLine}")
            htmlSB.Append(strSB.ToString)

        End Sub

        ''' <summary> This adds values to a <see cref="Document"/> for PDF report so they are not re-formatted in code behind.
        '''           This function reduces code clutter .  </summary> 
        Public Overrides Sub PDFLineAdd(document As Document)
            'Create Table Object and columns
            Dim table As New Tables.Table
            AddColumn(table, 71, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 483, ParagraphAlignment.Left, 0)
            AddColumn(table, 18, ParagraphAlignment.Center, 0)
            AddColumn(table, 110, ParagraphAlignment.Left, 0)
            'Add Value 1
            Dim row As Tables.Row = table.AddRow

            AddCell(row, 0, EntryLite.Header, EntryLite.DynamicTextColor)
            AddCell(row, 1, "=", EntryLite.DynamicTextColor)
            AddCell(row, 2, EntryLite.Description, EntryLite.DynamicTextColor)
            ' Same separator rule as the HTML and text renderers; change all three together so the
            ' outputs stay alike.
            AddCell(row, 3, If(EntryLite.ReportValue Is Nothing OrElse EntryLite.ReportValue.GetType = GetType(String) AndAlso EntryLite.ReportValue.ToString.IsBlank, " ", "="), EntryLite.DynamicTextColor)
            AddCell(row, 4, $"{EntryLite.ValuePrefix}{ EntryLite.DisplayUnit}", EntryLite.DynamicTextColor)

            'Add to the document
            document.LastSection.Add(table)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for a text report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
            ' Same separator rule again. Layout is "Header=Description | = | prefix and value",
            ' one line per item.
            textSB.Append($"{EntryLite.Header}={EntryLite.Description} | {If(EntryLite.ReportValue Is Nothing OrElse EntryLite.ReportValue.GetType = GetType(String) AndAlso EntryLite.ReportValue.ToString.IsBlank, " ", "=")} | {EntryLite.ValuePrefix}{EntryLite.DisplayUnit}{Environment.NewLine}")
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)

        End Sub

    End Class

    ''' <summary>
    ''' Renders only to HTML. The RTB, PDF, text and Excel methods write nothing, and check-outs are
    ''' always empty.
    ''' </summary>
    <Serializable>
    Public Class ParameterDescriptionValue2 : Inherits ReportItem
        ''' <summary>
        ''' Must be set before HTMLLineAdd, because the parameterless constructor leaves it Nothing.
        ''' </summary>
        Property ParameterZ As Parameter
        Sub New()

        End Sub
#Region "Check Outs"

        ''' <summary>
        ''' Always returns a new empty dictionary. Values given to the setter are discarded.
        ''' </summary>
        Public Overrides Property CheckOuts As Dictionary(Of String, Object)
            Get
                Return New Dictionary(Of String, Object)
            End Get
            Set(value As Dictionary(Of String, Object))
            End Set
        End Property
#End Region

        ''' <summary> This method generates the CSS stylesheet for the HTML version of the calculation tables. Note that each 
        '''           item instance also has inline styling but this stylesheet is used for all instances of HTML tables.  </summary>
        Public Shared Function HTMLStyle() As String
            ' This class has no stylesheet of its own. HTMLLineAdd uses the ParamDescUnit class,
            ' so that stylesheet must already be in the page.
            Return ""
        End Function

        ''' <summary> Adds values to a <see cref="System.Windows.Controls.RichTextBox"/> so they don't have to be 
        '''           re-formatted in code behind. These functions reduce code clutter. </summary> 
        Public Overrides Sub RTBLineAdd(RTB As RichTextBox)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for HTML report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub HTMLLineAdd(ByRef htmlSB As StringBuilder)
            'Create Parameter copy so the original value isn't modified
            Dim p As Entry(Of Double) = ParameterZ.CopyTo(Me, System.Reflection.MethodInfo.GetCurrentMethod.Name)

            'Scrub inputs
            With p
                FixLtGt(.Parameter)
                FixLtGt(.Description)
            End With

            'Fix alignment for fractions
            If p.UnitType.Name.In(PublicUnits.Unit.Unity.Places3.Name,
                         PublicUnits.Unit.Unity.Places0.Name,
                         PublicUnits.Unit.Unity.PlusOrMinus05.Name,
                         PublicUnits.Unit.Unity.PlusOrMinus10.Name, PublicUnits.Unit.Unity.Difference.Name) Then
                ' Alignment is assigned on the instance here too, so the left alignment persists
                ' after this call.
                Alignment = HorizontalAlignment.Left
            End If

            'Break out Style to allow trimming within code
            Dim style As String = HTMLInlineStyle(Alignment, ParameterZ.DynamicTextColor, TextSize, TextStyle)
            Dim strSB = New StringBuilder
            strSB.Append($"<table class=""ParamDescUnit"" {style}><tr>")
            strSB.Append($"<td>{p.Parameter}</td>")
            strSB.Append($"<td>{"="}</td>")
            strSB.Append($"<td>{p.Description}</td>")
            strSB.Append($"<td>{"="}</td>")
            ' ValuePrefix and UnitSystemOutput come from this item, not from the parameter.
            strSB.Append($"<td>{ValuePrefix}{p.UnitType.SendStrToForm(p.Value, UnitSystemOutput, True, False, "", False)}</td>")
            strSB.Append($"</tr></table>{Environment.NewLine}")
            htmlSB.Append(strSB.ToString)

        End Sub

        ''' <summary> This adds values to a <see cref="Document"/> for PDF report so they are not re-formatted in code behind.
        '''           This function reduces code clutter .  </summary> 
        Public Overrides Sub PDFLineAdd(document As Document)
        End Sub

        ''' <summary> This values to a <see cref="StringBuilder"/> for a text report so it is not re-formatted in code behind.
        '''           This function reduces code clutter. </summary> 
        Public Overrides Sub BatchLineAdd(textSB As StringBuilder)
        End Sub

        Public Overrides Sub ExcelLineAdd(workBook As XLWorkbook)

        End Sub

    End Class

End Namespace
