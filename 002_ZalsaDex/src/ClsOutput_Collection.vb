' Collects report content as an ordered list of ReportItem objects and renders it to several
' targets. The builder methods turn parameters, user-input entries, text, images, headers and file
' details into items, appended in the order they are called; AddLineMulti and AddLineMulti2 break
' long text into several single-line items. The renderers walk the list in order and let each item
' write itself to a RichTextBox, HTML, PDF, Excel or plain-text output, and all but the
' RichTextBox and plain-text paths skip items whose Print flag is off. For HTML, the caller fills
' a StringBuilder through HTMLAdd, HTMLBuild then wraps it in a full page with the styles of every
' item type, and HTMLCreate writes it to disk.
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports ClosedXML.Excel
Imports MathNet.Numerics
Imports ZalsaDex.Reports.Add

''' <summary>
''' Inherits List(Of ReportItem), so the list order is the order the report is rendered in, and the
''' base List methods stay reachable alongside the overloads declared here.
''' </summary>
<Serializable>
Public Class ClsOutput_Collection
    Inherits List(Of ReportItem)

    ''' <summary>
    ''' Returns a new collection holding one "Not Applicable" line in the default black colour.
    ''' </summary>
    Public Shared Function NotApplicable() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        output.AddLine("Not Applicable", Nothing)
        Return output
    End Function
    ''' <summary>
    ''' In the code shown, this is only carried over by Clone; nothing here sets or reads it
    ''' otherwise.
    ''' </summary>
    Public Property OutputResult As String

    Public Sub New()

    End Sub
    Public Sub New(items As IEnumerable(Of ReportItem))
        MyBase.AddRange(items)
    End Sub
    ''' <summary>
    ''' Each source collection goes through this class's Add overloads rather than the base
    ''' AddRange. Which overload runs depends on the argument's type.
    ''' </summary>
    Public Sub New(items As IEnumerable(Of ClsOutput_Collection))
        For Each item As ClsOutput_Collection In items
            Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Flattens the CheckOuts pairs of every item into one dictionary. The first item that supplies
    ''' a key wins, and later duplicates are ignored, so item order decides which value survives.
    ''' </summary>
    Public Function DictInputs() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)

        For Each Item As ReportItem In Me
            For Each kvp In Item.CheckOuts
                ' Pairs with a Nothing key are skipped; Dictionary would throw on a null key.
                If IsNothing(kvp.Key) Then
                    Continue For
                End If
                If dict.ContainsKey(kvp.Key) = False Then
                    If TypeOf kvp.Value Is String Then
                        ' CR+LF is replaced before the lone CR and LF. That way a Windows line
                        ' break becomes one space, not two, and string values stay on a single
                        ' line.
                        Dim Val As String = kvp.Value?.ToString().Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                        dict.Add(kvp.Key, Val)
                    Else
                        dict.Add(kvp.Key, kvp.Value)
                    End If
                Else
                    ' Already Haskey - bypass
                End If
            Next
        Next

        Return dict
    End Function

    Public Overloads Sub Add(Param As String, Desc As String, Value As Object, Unit_Type As ClsUnit)
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Value, Unit_Type))
    End Sub
    Public Overloads Sub Add(Param As String, Desc As String, Value As Object, Unit_Type As ClsUnit, UnitsOutputOverride As String)
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Value, Unit_Type, UnitsOutputOverride:=UnitsOutputOverride))
    End Sub
    Public Overloads Sub Add(Param As String, Desc As String, Value As Object, UnitsInput As String, Unit_Type As ClsUnit)
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Value, Unit_Type, UnitsInput))
    End Sub
    Public Overloads Sub Add(Param As String, Desc As String, Value As Object, UnitsInput As String, Unit_Type As ClsUnit, UnitsOutputOverride As String)
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Value, Unit_Type, UnitsInput, UnitsOutputOverride))
    End Sub
    Public Overloads Sub Add(Param As String, Desc As String, Value As Object, UnitsInput As String, Unit_Type As ClsUnit, UnitsOutputOverride As String, ValuePrefix As String)
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Value, Unit_Type, UnitsInput, UnitsOutputOverride, ValuePrefix))
    End Sub
    ''' <summary>
    ''' Both values are formatted with at least one decimal and up to three. For example, 2 and
    ''' 3.14159 become "2.0, 3.142". The combined text is stored as a single value with the units
    ''' input fixed to "ENGLISH".
    ''' </summary>
    Public Overloads Sub Add2vals(Param As String, Desc As String, Value1 As Object, Value2 As Object, Unit_Type As ClsUnit)
        Dim Val As String = $"{Value1:0.0##}, {Value2:0.0##}"
        MyBase.Add(New ParameterDescriptionValue(Param, Desc, Val, Unit_Type, "ENGLISH", Nothing, ""))
    End Sub

    ''' <summary>
    ''' Adds each string as its own line through AddLine, so blank strings are dropped rather than
    ''' written as empty lines.
    ''' </summary>
    Public Overloads Sub Add(list As List(Of String), Optional _Color As System.Windows.Media.Color = Nothing)
        For Each Item As String In list
            AddLine(Item.ToString, _Color)
        Next
    End Sub

    Public Overloads Sub Add(Param As IOutput)
        ' A Nothing Param is skipped. Output is called once for this check and again to get the
        ' items that are added.
        If Param?.Output IsNot Nothing Then
            AddRange(Param.Output())
        End If
    End Sub
    Public Overloads Sub Add(Params As IEnumerable(Of IOutput))
        If (Params.HasItems) Then
            ' Nothing elements are filtered out before their Output lists are flattened into this
            ' collection in sequence order.
            AddRange(Params.Where(Function(x) x IsNot Nothing).SelectMany(Function(x) x.Output()))
        End If
    End Sub
    Public Overloads Sub Add(first As Object, ParamArray others As Object())
        ' Puts first in front of the others and sends the combined list to the IEnumerable(Of
        ' Object) overload below.
        Add(others.Prepend(first).ToList)
    End Sub
    ''' <summary>
    ''' Sorts mixed objects by type. ReportItem collections are added item by item, IEntry
    ''' collections and single IEntry objects contribute their Output. The PublicConst.Blank object
    ''' becomes a blank line, and any other object is ignored without error.
    ''' </summary>
    Public Overloads Sub Add(source As IEnumerable(Of Object))
        For Each item As Object In source
            If TypeOf item Is IEnumerable(Of ReportItem) Then
                For Each report In DirectCast(item, IEnumerable(Of ReportItem))
                    Add(report)
                Next
            ElseIf TypeOf item Is IEnumerable(Of IEntry) Then
                For Each Entry In DirectCast(item, IEnumerable(Of IEntry))
                    Add(Entry.Output())
                Next
            Else
                ' Uses reference identity (Is), so only that exact object counts as the blank
                ' marker, not an equal copy.
                If item Is PublicConst.Blank Then
                    AddBlank()
                ElseIf TypeOf item Is IEntry Then
                    Add(DirectCast(item, IEntry).Output())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Expands each entry's prerequisite entries in front of it, then wraps the whole sequence in
    ''' one Entry2Column item.
    ''' </summary>
    Public Sub AddEntries2Col(entries As IEnumerable(Of IEntry))
        Dim ProcessedEntries As IEnumerable(Of IEntry) = ProcessEntries(entries)

        MyBase.Add(New Entry2Column(ProcessedEntries))
    End Sub
    Public Sub AddEntries2Col(ParamArray entries As IEntry())
        ' The ParamArray array is cast so the call binds to the IEnumerable overload instead of
        ' calling itself again.
        AddEntries2Col(DirectCast(entries, IEnumerable(Of IEntry)))
    End Sub
    ''' <summary>
    ''' Depth-first expansion in which an entry's EntriesPre come before it, at any depth. Example:
    ''' if A has pre [B] and B has pre [C], input [A] yields C, B, A. Nothing entries are dropped at
    ''' every level.
    ''' </summary>
    Private Function ProcessEntries(entries As IEnumerable(Of IEntry)) As IEnumerable(Of IEntry)
        Dim ProcessedEntries As New List(Of IEntry)
        For Each ui In entries.Where(Function(x) x IsNot Nothing)
            If Not ui?.EntriesPre Is Nothing AndAlso ui.EntriesPre.Any Then
                ProcessedEntries.AddRange(ProcessEntries(ui.EntriesPre))
            End If
            ProcessedEntries.Add(ui)
        Next
        Return ProcessedEntries
    End Function

    Public Sub AddLine(Desc As String, Optional _Colors As Windows.Media.Color = Nothing, Optional HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left, Optional _TextSize As Double = 12, Optional FontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular)

        ' Blank text adds nothing, so callers can pass optional text without checking it first.
        If IsBlank(Desc) Then Exit Sub

        Dim output As New SingleLine
        output.Description = Desc
        ' An unset (default) colour falls back to black.
        output.TextColor = If(_Colors = Nothing, System.Windows.Media.Colors.Black, _Colors)
        output.Alignment = HorizontalAlignment
        output.TextSize = _TextSize
        output.TextStyle = FontStyle
        MyBase.Add(output)
    End Sub
    Public Sub AddLineMulti(Desc As String, Optional HTMLFontColor As Windows.Media.Color = Nothing, Optional Align As HorizontalAlignment = HorizontalAlignment.Left, Optional HTMLFontSize As Double = 12, Optional HTMLFontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular, Optional TextIndent As Integer = 105)
        ' Each piece of the text is handled separately; line feeds left inside a piece are
        ' removed, and blank pieces become blank-line items instead of empty text lines.
        Dim lines() = Desc.Split(Environment.NewLine)
        For Each line In lines
            line = line.Replace(ControlChars.Lf, "")
            If IsBlank(line) Then
                AddBlank()
            Else
                ' TextIndent is used here as the character limit for wrapping. Its default of 105
                ' differs from the 95 that AddLineMulti2 uses by default.
                AddLineMulti2(line, HTMLFontColor, Align, HTMLFontSize, HTMLFontStyle, TextIndent)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Emits one AddLine per wrapped segment until what is left fits. Length is measured on text
    ''' with the HTML tags stripped, but break positions are counted in the raw string.
    ''' </summary>
    Public Sub AddLineMulti2(Desc As String, Optional _Colors As Windows.Media.Color = Nothing, Optional _Align As HorizontalAlignment = HorizontalAlignment.Left, Optional _TextSize As Double = 12, Optional _TextStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular, Optional _MaxCharPerLine As Integer = 95)
        ' Check for new lines in the string
        Dim Str As String = Desc
        Do While True
            Dim first As String = ""
            Dim i As Integer
            ' Adjust _MaxCharPerLine based on the embedded HTML code
            Dim adjustedMaxCharPerLine As Integer = AdjustMaxCharPerLine(Str, _MaxCharPerLine)

            ' Only text whose visible length is over the limit is wrapped. Shorter text is added
            ' whole, and that ends the loop.
            If GetRenderedLength(Str) > adjustedMaxCharPerLine Then
                ' Scans backwards from the limit for the last break character, so the line is cut
                ' as late as possible. The break character stays at the end of the emitted line;
                ' trimming removes it only if it is a space.
                For i = adjustedMaxCharPerLine To 1 Step -1
                    Dim Digit As String = Mid(Str, i, 1)

                    Select Case Digit
                        Case "", ",", "-", " ", ".", ";", ":", "=", ControlChars.Cr, ControlChars.Lf
                            first = Left(Str, i).Trim
                            Exit For
                    End Select
                Next

                ' The scan leaves i at 0 when no break character was found, and a break at
                ' position 1 is handled the same way. Both cases hard-cut at the limit and add a
                ' hyphen. Example: a 120-character word with a limit of 95 gives 95 characters
                ' plus "-", and the remaining 25 characters go through the loop again.
                If i <= 1 Then
                    first = Left(Str.Trim, adjustedMaxCharPerLine) & "-"
                    AddLine(first, _Colors, _Align, _TextSize, _TextStyle)
                    Str = Right(Str, Str.Length - adjustedMaxCharPerLine)
                Else
                    AddLine(first.Trim, _Colors, _Align, _TextSize, _TextStyle)
                    ' Removes everything up to and including the break position, then trims, so
                    ' the next segment does not start with a space.
                    Str = Right(Str, Str.Length - i).Trim
                End If
            Else
                AddLine(Str, _Colors, _Align, _TextSize, _TextStyle)
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Shrinks the wrap width in proportion to how much of the string is markup. Example: 200
    ''' characters of which 150 are visible gives an impact of 0.25, and with originalMax 95 the
    ''' adjustment is CInt(95 × 0.25 × 0.5) = 12, giving 83.
    ''' </summary>
    Private Function AdjustMaxCharPerLine(text As String, originalMax As Integer) As Integer
        ' Strip HTML tags to get the actual visible text length
        Dim visibleText As String = StripHtmlTags(text)
        Dim visibleLength As Integer = visibleText.Length
        Dim totalLength As Integer = text.Length
        ' An empty string returns the limit unchanged and avoids dividing by zero below.
        If totalLength = 0 Then Return originalMax

        ' Estimate the impact of the HTML tags on the line length
        Dim htmlImpact As Double = (totalLength - visibleLength) / totalLength

        Dim adjustment As Integer = CInt(originalMax * htmlImpact * 0.5) ' Adjust the multiplier as needed
        Dim adjustedMax As Integer = originalMax - adjustment

        ' Prevent setting the wrap too low
        If adjustedMax < 80 Then adjustedMax = 80

        Return adjustedMax
    End Function
    Private Function StripHtmlTags(input As String) As String
        ' The lazy pattern matches from each "<" to the nearest ">", so every tag is removed
        ' separately rather than everything between the first "<" and the last ">".
        Return System.Text.RegularExpressions.Regex.Replace(input, "<.*?>", String.Empty)
    End Function
    Private Function GetRenderedLength(input As String) As Integer
        Return StripHtmlTags(input).Length
    End Function

    Public Sub AddURL(Description As String, URLLink As String, URLText As String, Optional _Colors As Windows.Media.Color = Nothing, Optional _Align As HorizontalAlignment = HorizontalAlignment.Left, Optional _TextSize As Double = 12, Optional _TextStyle As General.HTMLFontStyle = General.HTMLFontStyle.Regular)
        ' The application's tracking tag is appended to every link target before the anchor is
        ' built, and the text is then added as a single line.
        Dim output As String = ValretroFunctions.MultiLine({$"{Description} <a href=""{URLLink}{Valretro_ApplicationInfo.AppInfo.UTMTag}"">{URLText}</a>"})
        AddLine(output, _Colors, _Align, _TextSize, _TextStyle)
    End Sub

    Public Sub AddBlank()
        MyBase.Add(New BlankLine)
    End Sub
    Public Sub AddPageBreak()
        MyBase.Add(New PageBreak)
    End Sub

    Public Sub AddVideo(URLLink As String)
        ' The link is stored both as the description and as the image name of the Video item.
        MyBase.Add(New Video With {.Description = URLLink, .ImageName = URLLink})
    End Sub

    Public Sub AddHdr(_TOCLevel As Integer, _TOCentry As String, Optional _Title1 As String = Nothing, Optional _Title2 As String = "", Optional _Result As String = "NEUTRAL", Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center, Optional _Colors As Windows.Media.Color = Nothing, Optional DefaultFontSize As Double = 12, Optional DefaultHTMLFontStyle As General.HTMLFontStyle = General.HTMLFontStyle.Bold)
        Dim Output As New Header
        Output.TOCLevel = _TOCLevel
        Output.TOCentry = _TOCentry
        ' If no title is given, the TOC entry text is used as the heading. An empty string is kept
        ' as given, because only Nothing triggers the fallback.
        Output.Description = If(_Title1, _TOCentry)
        Output.Description2 = _Title2
        Output.Result = _Result
        Output.Alignment = HeaderTextHorizontalAlignment
        ' An unset colour falls back to blue for headers, unlike the black default in AddLine.
        Output.TextColor = If(_Colors = Nothing, System.Windows.Media.Colors.Blue, _Colors)
        Output.TextSize = DefaultFontSize
        Output.TextStyle = DefaultHTMLFontStyle
        Add(Output)
    End Sub
    Public Sub AddTable(_Table As ClsTableData, Optional addBlankLine As Boolean = True)
        Add(_Table)
        ' By default a blank line follows every table to separate it from the next item.
        If addBlankLine Then Me.AddBlank()
    End Sub
    Public Sub AddDescVal2Col(Desc1 As String, Val1 As Object, Unit1 As ClsUnit, Desc2 As String, Val2 As Object, Unit2 As ClsUnit, Optional Override_Units_Output As String = Nothing)
        Add(New DescVal2Col("", "", Desc1, Desc2, Val1, Val2, Unit1, Unit2, Override_Units_Output))
    End Sub
    Public Sub AddDescVal2Col(Entry1 As IEntry, Entry2 As IEntry, Optional Override_Units_Output As String = Nothing, Optional CombineParamDesc As Boolean = False)
        ' A missing second entry is replaced with an empty Parameter, so a single entry fills only
        ' the left column.
        If Entry2 Is Nothing Then Entry2 = New Parameter()
        Dim Desc1 As String = If(CombineParamDesc, $"{Entry1.Parameter} = {Entry1.Description}", Entry1.Description)
        ' The left description is always combined as "Parameter = Description" when requested. The
        ' right one is combined only when both its parameter and its description are non-blank, so
        ' a placeholder entry stays empty.
        Dim Desc2 As String = If(CombineParamDesc And Not IsBlank(Entry2.Parameter) And Not IsBlank(Entry2.Description), $"{Entry2.Parameter} = {Entry2.Description}", Entry2.Description)
        Add(New DescVal2Col(Entry1.Parameter, Entry2.Parameter, Desc1, Desc2, Entry1.ValueObject, Entry2.ValueObject, Entry1.UnitType, Entry2.UnitType, Override_Units_Output))
    End Sub
    Private Sub AddDescVal2Col(UIClass As IUserInput, UI1 As IEntry, UI2 As IEntry, Override_Units_Output As String, HideHeaderText As Boolean)
        Add(New DescVal2Col(UI1.Parameter, UI2.Parameter, UI1.DescriptionLong(HideHeaderText), UI2.DescriptionLong(HideHeaderText), UI1.GetPropertyValue(UIClass), UI2.GetPropertyValue(UIClass), UI1.UnitType, UI2.UnitType, Override_Units_Output))
    End Sub
    ''' <summary>
    ''' "Help" is always excluded and is added to the caller's list in place, so a list passed in
    ''' gains that entry. The filtered entries are paired into rows left to right. Example: five
    ''' entries give rows (0,1) and (2,3), and entry 4 goes alone with an empty right column.
    ''' </summary>
    Public Sub AddDescVal2Col(UIClass As IUserInput, Optional ExcludedHeaderText As List(Of String) = Nothing, Optional Override_Units_Output As String = Nothing, Optional HideHeaderText As Boolean = False)
        If ExcludedHeaderText Is Nothing Then ExcludedHeaderText = New List(Of String)
        ExcludedHeaderText.Add("Help")
        Dim ui_Items As List(Of IEntry) = UIClass.InputEchoFiltered.Where(Function(x) Not x.Header.In(ExcludedHeaderText)).ToList()
        ' Stops at Count - 2 so that k + 1 is always a valid index; an empty list adds no rows.
        For k = 0 To ui_Items.Count - 2 Step 2
            AddDescVal2Col(UIClass, ui_Items(k), ui_Items(k + 1), Override_Units_Output, HideHeaderText)
        Next
        If ui_Items.Count.IsOdd Then
            Dim UI As IEntry = ui_Items.Last
            AddDescVal2Col(UI.DescriptionLong(HideHeaderText), UI.GetPropertyValue(UIClass), UI.UnitType, "", "", PublicUnits.Unit.None.Places4, Override_Units_Output)
        End If
    End Sub
    Public Sub AddParamDescVal2Col(Param1 As String, Desc1 As String, Val1 As Object, Unit1 As ClsUnit, Param2 As String, Desc2 As String, Val2 As Object, Unit2 As ClsUnit, Optional Override_Units_Output As String = Nothing)
        Add(New ParameterDescriptionValue2Col(Param1, Desc1, Val1, Unit1, Param2, Desc2, Val2, Unit2, Override_Units_Output))
    End Sub
    Public Sub AddParamDescValLongString(UIClass As IUserInput, UI As IEntry)
        Add(New ParameterDescriptionValueLongString(UIClass, UI))
    End Sub
    ''' <summary>
    ''' With SeparateLongStringValues set, each long-string entry is written on its own row first,
    ''' then a blank line, then the other entries in two columns. Otherwise every filtered entry
    ''' goes into the two-column block and the long-string set is Nothing.
    ''' </summary>
    Public Sub AddParamDescVal2Col(UIClass As IUserInput, SeparateLongStringValues As Boolean)
        Dim ui_Items As List(Of IEntry) = If(SeparateLongStringValues, UIClass.InputEchoNonLongStringValues.ToList, UIClass.InputEchoFiltered.ToList)
        Dim ui_Items_LongStrings As IEnumerable(Of IEntry) = If(SeparateLongStringValues, UIClass.InputEchoLongStringValues, Nothing)
        If ui_Items_LongStrings.HasItems Then
            For Each UI In ui_Items_LongStrings
                AddParamDescValLongString(UIClass, UI)
            Next
            AddBlank()
        End If
        AddEntries2Col(ui_Items)
    End Sub
    Public Sub Add1Desc3Cols(param As String, Desc As String, Val1 As Double, Val2 As Double, Val3 As Double, UnitType As ClsUnit, Units_Input As String, Optional Override_Units_Output As String = Nothing)
        Add(New ParaDescVal3(param, Desc, Val1, Val2, Val3, UnitType, Units_Input, Override_Units_Output))
    End Sub

    Public Sub AddImage(resourceName As String, Optional width As Integer = 350, Optional HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center)
        ' Images are left out entirely when graphics are turned off globally, and so are blank
        ' resource names.
        If AnalysisMethods.ShowGraphics = False Then Exit Sub
        If IsBlank(resourceName) Then Exit Sub
        Add(New ReportImage With {.ImageName = resourceName, .ImageWidth = width, .Alignment = HorizontalAlignment})
    End Sub
    Public Sub AddImage(resourceImage As System.Drawing.Image, Optional width As Integer = 350, Optional HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center)
        If AnalysisMethods.ShowGraphics = False Then Exit Sub
        If resourceImage Is Nothing Then Exit Sub
        Add(New ReportImage With {.Image = resourceImage, .ImageWidth = width, .Alignment = HorizontalAlignment})
    End Sub

    ''' <summary>
    ''' Writes the title header, the developer line, a blank line, the customer block and the
    ''' file-location block in that order. The title header sits at TOC level 0, above the level-1
    ''' file information.
    ''' </summary>
    Public Sub AddReportHeader(line2 As String)
        AddHdr(0, "Project Information", Valretro_ApplicationInfo.AppInfo.OutputHeader, line2, _Colors:=System.Windows.Media.Colors.Crimson, DefaultFontSize:=20)
        Dim companyInfo As String = $"Developed by Valretro Enterprises Inc., <a href=""Http://www.mecaenterprises.com"">www.mecaenterprises.com</a>, Copyright &copy; {Now.Year}"
        AddLine(companyInfo, System.Windows.Media.Colors.Orange, HorizontalAlignment.Center, 14, General.HTMLFontStyle.Bold)

        AddBlank()
        Add(New CompanyCustomerInfo)
        Add(AddFileLocation)
    End Sub
    ''' <summary>
    ''' Adds a FileLocation item that carries header-style TOC data. An unset colour falls back to
    ''' blue.
    ''' </summary>
    Public Sub AddFileLocation(_TOCLevel As Integer, _TOCentry As String, _Title1 As String, _Title2 As String, Optional _Result As String = "NEUTRAL", Optional _Align As HorizontalAlignment = HorizontalAlignment.Center, Optional _Colors As Windows.Media.Color = Nothing, Optional _Size As Double = 12, Optional _Style As General.HTMLFontStyle = General.HTMLFontStyle.Bold)
        Dim Output As New FileLocation
        Output.TOCLevel = _TOCLevel
        Output.TOCentry = _TOCentry
        Output.Description = _Title1
        Output.Description2 = _Title2
        Output.Result = _Result
        Output.Alignment = _Align
        Output.TextColor = If(_Colors = Nothing, System.Windows.Media.Colors.Blue, _Colors)
        Output.TextSize = _Size
        Output.TextStyle = _Style
        Add(Output)
    End Sub
    ''' <summary>
    ''' Builds a separate collection for the current file. An unsaved project gets a placeholder
    ''' line. A path of at most 75 characters gets one entry, and a longer one is split at
    ''' backslashes into pieces about 85 characters wide. Only the first piece carries the TOC
    ''' entry; the rest are plain maroon lines.
    ''' </summary>
    Public Function AddFileLocation() As ClsOutput_Collection
        Dim output As New ClsOutput_Collection
        Dim Color As System.Windows.Media.Color = System.Windows.Media.Colors.Maroon
        If (IsBlank(CurrentFileName)) Then
            output.AddFileLocation(1, "File Information", $"File Location: Current Project Not Saved", "", _Align:=HorizontalAlignment.Left, _Colors:=Color, _Style:=General.HTMLFontStyle.Regular)
        Else
            If (Len(CurrentFileName) <= 75) Then
                output.AddFileLocation(1, "File Information", $"File Location: {CurrentFileName}", "", "NEUTRAL", HorizontalAlignment.Left, Color, 12, General.HTMLFontStyle.Regular)
            Else
                Dim list As List(Of String) = ValretroFunctions.Split_Into_List($"File Location: {CurrentFileName}", 85, "\"c)
                For i As Integer = 0 To list.Count - 1
                    If i = 0 Then
                        output.AddFileLocation(1, "File Information", list(i), "", "NEUTRAL", HorizontalAlignment.Left, Color, 12, General.HTMLFontStyle.Regular)
                    Else
                        output.AddLine(list(i), Color)
                    End If
                Next
            End If
        End If
        output.AddBlank()
        Return output.With
    End Function

    ''' <summary>
    ''' Copies OutputResult and clones each item into a new collection. If a clone throws, the items
    ''' already copied are returned and the rest are left out.
    ''' </summary>
    Public Function Clone() As ClsOutput_Collection
        Dim NewOutput As New ClsOutput_Collection With {.OutputResult = Me.OutputResult}
        Try
            ' Casting to the base list makes the call bind to List.Add(ReportItem) directly, not
            ' to this class's Add overloads.
            ForEach(Sub(x) CType(NewOutput, List(Of ReportItem)).Add(x.Clone))
        Catch ex As Exception
            If Valretro_ApplicationInfo.IsValretroMasterUser Then Stop
        End Try
        Return NewOutput
    End Function
    ''' <summary>
    ''' Each item appends its own blocks to the RichTextBox document in list order.
    ''' </summary>
    Public Sub RTBAdd(RTB As Controls.RichTextBox)
        For Each line In Me
            line.RTBLineAdd(RTB)
        Next
        ' Removes whatever block comes first. In a freshly created RichTextBox that is the empty
        ' paragraph the document starts with.
        RTB.Document.Blocks.Remove(RTB.Document.Blocks.FirstBlock)
    End Sub
    Public Sub HTMLAdd(SB As System.Text.StringBuilder, Optional byPass As Boolean = False)
        ' Items with Print off are skipped unless byPass is set, which renders everything.
        For Each line In Me.Where(Function(x) If(byPass, True, x.Print))
            line.HTMLLineAdd(SB)
        Next
    End Sub
    Public Sub PDFAdd(document As MigraDoc.DocumentObjectModel.Document, Optional byPass As Boolean = False)
        For Each line In Me.Where(Function(x) If(byPass, True, x.Print))
            line.PDFLineAdd(document)
        Next
    End Sub
    Public Sub ExcelAdd(workBook As XLWorkbook)
        ' Unlike HTML and PDF, Excel output always honours Print. A failure in one item is
        ' swallowed, so the rest of the workbook is still written.
        For Each line In Me.Where(Function(x) x.Print)
            Try
                line.ExcelLineAdd(workBook)
            Catch ex As Exception
                ' NothingItemToAdd
            End Try
        Next
    End Sub
    Public Sub BatchAdd(textSB As System.Text.StringBuilder)
        ' Every item is written regardless of Print.
        For Each line In Me
            line.BatchLineAdd(textSB)
        Next
    End Sub
    ''' <summary>
    ''' Wraps already-rendered body HTML in a complete page by inserting the head at the start and
    ''' appending the closing tags. It should run once per builder, after HTMLAdd; a second call
    ''' would nest one full page inside another.
    ''' </summary>
    Public Sub HTMLBuild(StringBuild As Text.StringBuilder, Optional Script As Boolean = True)
        ' An empty or whitespace-only body gets placeholder text, so the page never renders blank.
        If StringBuild.Length = 0 OrElse String.IsNullOrWhiteSpace(StringBuild.ToString) Then StringBuild.Append("File is Blank")

        Dim Header As String = vbCrLf & "<!DOCTYPE html><html><head><meta charset=""UTF-8""><meta http-equiv=""X-UA-Compatible"" content=""IE=edge"" />" & vbCrLf &
        "<style>

    html {
        background-color: rgb(250, 250, 250);
        max-width: 816px;
        padding: 0px;
        display: table;
        Margin: auto;
    }

    body {
        display; table-cell;
        align : Left;
        background-color: white;
        font-family:""Courier New"", monospace;
        text-align:Left;
        color: black;
        font-size: 8pt;
        margin: 24px 58px;
        padding: 0px;
        max-width: 700px;
    }

    @page {
        margin: 0.6in 0.6in 0.6in 0.6in; // margin for each printed piece of paper
    }

    @media print {
        body {
            margin: 0px;
            Padding: 0px;
        }
    }

    div {
        color: Black;
        font-size: 8pt;
        font-family:""Courier New"", monospace;
    }
    div.pre {
        text-align: left;
        margin: 0;
        display: block;
        white-space: pre-wrap;       /* Since CSS 2.1 */
        white-space: -moz-pre-wrap;  /* Mozilla, since 1999 */
        white-space: -pre-wrap;      /* Opera 4-6 */
        white-space: -o-pre-wrap;    /* Opera 7 */
        word-wrap: break-word;       /* Internet Explorer 5.5+ */
    }

    div.table {
        text-align: center;
        max-width: 700px;
    }

    div.tablerow {
        text-align: Left;
        display: inline-block;
        margin: 0;
        color: Black;
        min-width: 351px;
        white-space: pre-wrap;       /* Since CSS 2.1 */
        white-space: -moz-pre-wrap;  /* Mozilla, since 1999 */
        white-space: -pre-wrap;      /* Opera 4-6 */
        white-space: -o-pre-wrap;    /* Opera 7 */
        word-wrap: break-word;       /* Internet Explorer 5.5+ */
    }

    .hide {
        display: none !important;
        background: red;}
"

        ' Each item type supplies its own CSS through a shared HTMLStyle member, and all of them
        ' are appended before the style block is closed.
        Header &= ParaDescVal3.HTMLStyle
        Header &= ParameterDescriptionValue2Col.HTMLStyle
        Header &= ParameterDescriptionValue.HTMLStyle
        Header &= ParameterDescriptionValueLongString.HTMLStyle
        Header &= DescVal2Col.HTMLStyle
        Header &= ClsTableData.HTMLStyle
        Header &= Video.HTMLStyle
        Header &= "</style>"

        ' Loads jQuery from a public CDN only when Script is True, so the page can be produced
        ' without any external reference.
        If Script Then Header &= "<script src=""https://code.jquery.com/jquery-3.7.0.min.js""></script>"

        Header &= "</head><body>"

        StringBuild.Insert(0, Header)
        StringBuild.Append("</body></html>")
    End Sub
    ''' <summary>
    ''' HTMLBuild changes the builder before the file checks, so it is already wrapped even if
    ''' nothing gets written. An existing file is never overwritten: the attempt is logged, the user
    ''' is told, and the method returns. Any exception is shown to the user rather than passed to
    ''' the caller.
    ''' </summary>
    Public Sub HTMLCreate(HtmlFilePath As String, StringBuild As System.Text.StringBuilder, Optional Script As Boolean = True)
        Try
            Me.HTMLBuild(StringBuild, Script)
            Dim ReportDirectory As String = System.IO.Path.GetDirectoryName(HtmlFilePath)
            IO.Directory.CreateDirectory(ReportDirectory)

            If System.IO.File.Exists(HtmlFilePath) Then
                ValretroLog.ValretroLogAppend($"HTMLCreate Error, File Already exists: {HtmlFilePath}", False)
                ValretroBox.Show("Error creating report.  Please restart application and retry.  If you still have an issue contact support@mecaenterprises.com", "Error Creating Report", MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.None, "Yes", "No", "Cancel")
                Exit Sub
            End If

            ' Encoding.UTF8 writes a byte-order mark, which matches the UTF-8 charset declared in
            ' the page head.
            Using sw As New System.IO.StreamWriter(HtmlFilePath, False, System.Text.Encoding.UTF8)
                sw.Write(StringBuild)
            End Using
        Catch ex As Exception
            WPFError.ShowMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike HTMLCreate, this overwrites an existing file, does not wrap the content, and lets
    ''' exceptions such as an invalid directory reach the caller.
    ''' </summary>
    Public Sub BatchCreate(batchFilePath As String, StringBuild As System.Text.StringBuilder)
        Dim ReportDirectory As String = System.IO.Path.GetDirectoryName(batchFilePath)
        ' CreateDirectory does nothing if the folder already exists, so this only makes sure the
        ' target folder is there before writing.
        IO.Directory.CreateDirectory(ReportDirectory)

        Using sw As New System.IO.StreamWriter(batchFilePath, False, System.Text.Encoding.UTF8)
            sw.Write(StringBuild)
        End Using
    End Sub
End Class
