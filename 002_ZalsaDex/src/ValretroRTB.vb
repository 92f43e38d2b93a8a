Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Module ValretroRTB

#Region "Save RTB File"

    ''' <summary>
    ''' DataFormats.Text saves the whole document as plain text, so fonts and styling are lost.
    ''' FileMode.Create overwrites any existing file.
    ''' </summary>
    Private Sub SaveFile(rtb As RichTextBox, filePath As String)
        Dim textRange As New System.Windows.Documents.TextRange(rtb.Document.ContentStart, rtb.Document.ContentEnd)
        Using fileStream As New FileStream(filePath, FileMode.Create)
            textRange.Save(fileStream, DataFormats.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Dispatcher.Invoke runs the work on the application's UI thread and waits for it to finish.
    ''' This is needed because a RichTextBox must be created and used on its dispatcher's thread.
    ''' Application.Current must not be Nothing.
    ''' </summary>
    Public Sub SaveRTBFile(out As ClsOutput_Collection, filePath As String)
        Application.Current _
            .Dispatcher _
            .Invoke(
            Sub() SaveRTBFileInt(out, filePath)
            )
    End Sub

    ''' <summary>
    ''' Builds a RichTextBox that is never shown, lets the output collection fill it through RTBAdd,
    ''' and then writes it to disk.
    ''' </summary>
    Private Sub SaveRTBFileInt(out As ClsOutput_Collection, filePath As String)
        Dim rtb As New RichTextBox
        out.RTBAdd(rtb)
        SaveFile(rtb, filePath)
    End Sub

#End Region

#Region "Add Line"

    Public Sub RTB_Norm_Line(rtb As RichTextBox, Desc As String)

        Dim s As String = "    " & Desc

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_EntryLite_Col1(rtb As RichTextBox, entryLite As EntryLite)

        ' When both Header and Description are blank, two spaces replace "= ". This keeps the
        ' later columns in the same place as on other lines.
        Dim tempParamDesc As String = If(IsBlank(entryLite.Header) And IsBlank(entryLite.Description), "  ", "= ")

        ' The ,-10 and ,-64 specifiers left-justify within those widths. They pad but never
        ' truncate, so a longer header pushes every later column to the right.
        Dim paramDesc As String = $"{entryLite.Header,-10}{tempParamDesc}{entryLite.Description,-64}"

        ' Four spaces plus a 75-character field put the "= " before the unit at character 79
        ' whenever paramDesc is 75 characters or fewer.
        Dim s As String = $"{"    "}{paramDesc,-75}= {entryLite.ReportUnit}"

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_EntryLite_Col2(rtb As RichTextBox, parameter1 As EntryLite, parameter2 As EntryLite)

        ' First string with proper formatting
        Dim tempString1 As String = $"{parameter1.Header} = {parameter1.Description}"
        ' PadRight(30) and then PadRight(49) make the second column start at character 49. If the
        ' first entry is longer, the second starts later, because PadRight never cuts text.
        Dim String1 As String = $"{"    "}{tempString1.PadRight(30)}= {parameter1.ReportUnit}"
        String1 = String1.PadRight(49)

        ' Second string with proper formatting
        Dim tempString2 As String = $"{parameter2.Header} = {parameter2.Description}"
        Dim String2 As String = $"{tempString2.PadRight(30)}= {parameter2.ReportUnit}"

        ' Combine both strings
        Dim s As String = String1 & String2

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_Parameter_Col1(rtb As RichTextBox, Parameter As Parameter)

        ' Same layout as the EntryLite version, but the key text comes from Parameter.Parameter.
        Dim tempParamDesc As String = If(IsBlank(Parameter.Parameter) And IsBlank(Parameter.Description), "  ", "= ")

        Dim paramDesc As String = $"{Parameter.Parameter,-10}{tempParamDesc}{Parameter.Description,-64}"

        Dim s As String = $"{"    "}{paramDesc,-75}= {Parameter.ReportUnit}"

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_Param_Desc_Units(rtb As RichTextBox, Parameter As String, Description As String, Value As Object, Unit_Sys As ClsUnit, Units As String)

        Dim sign As String = "= "
        ' Here only empty strings drop the sign. In VB, Nothing also compares equal to "", but
        ' PadRight on the next line still needs Parameter and Description to be non-Nothing.
        If Parameter = "" And Description = "" Then sign = "  "

        Dim ParamDesc As String = Parameter.PadRight(10) & sign & Description.PadRight(64)
        Dim s As String = ParamDesc

        ' The string passed on is at least 10+2+64 = 76 characters, so the later PadRight(75) adds
        ' nothing. The "=" then falls at character 80, one column right of the Col1 layouts.
        RTB_Norm_Line_Units(rtb, s, Value, Unit_Sys, Units)

    End Sub

    Public Sub RTB_Parameter_Col2(rtb As RichTextBox, parameter1 As Parameter, parameter2 As Parameter)

        ' First string with proper formatting
        Dim tempString1 As String = $"{parameter1.Parameter} = {parameter1.Description}"
        Dim String1 As String = $"{"    "}{tempString1.PadRight(30)}= {parameter1.ReportUnit}"
        String1 = String1.PadRight(49)

        ' Second string with proper formatting
        Dim tempString2 As String = $"{parameter2.Parameter} = {parameter2.Description}"
        Dim String2 As String = $"{tempString2.PadRight(30)}= {parameter2.ReportUnit}"

        ' Combine both strings
        Dim s As String = String1 & String2

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_Norm_Col2_Units(rtb As RichTextBox,
                            Col1_Text As String, Col1_Value As Object, Col1_Unit As ClsUnit,
                            Col2_Text As String, Col2_Value As Object, Col2_Unit As ClsUnit)

        Dim usePadding As Boolean = False
        Dim val1 As String = Col1_Unit.SendStrToForm(Col1_Value,
                                              False,
                                              False)
        Dim val2 As String = Col2_Unit.SendStrToForm(Col2_Value,
                                              False,
                                              False)
        Dim unit1 As String = Col1_Unit.Units
        Dim unit2 As String = Col2_Unit.Units

        Dim Col1_String As String = (Col1_Text).PadRight(30) & "= " & val1 & " " & unit1 & " "

        If Len(Col1_String) < 30 Then Col1_String = Col1_String.PadRight(30)

        Dim Col2_String As String
        ' And binds tighter than Or. The "= " is dropped only when both the column-2 text and its
        ' formatted value are empty, so a blank right column shows no stray equals sign.
        If Col2_Text = Nothing And val2 = Nothing Or usePadding Then
            Col2_String = (Col2_Text).PadRight(30) & " " & val2 & " " & unit2
        Else
            Col2_String = (Col2_Text).PadRight(30) & "= " & val2 & " " & unit2
        End If

        Dim s As String = "    " & Col1_String
        ' Padding to 49 aligns the second column with the one in the Col2 parameter methods.
        s = s.PadRight(49)

        s &= Col2_String

        RTB_Append_String(rtb, s)

    End Sub

    Public Sub RTB_Line_Cols3(rtb As RichTextBox,
                              Desc As String, Val1 As Single, Val2 As Single, Val3 As Single,
                              UnitSys As ClsUnit)

        Dim s1 As String = UnitSys.SendStrToForm(Val1, False, False)
        Dim s2 As String = UnitSys.SendStrToForm(Val2, False, False)
        Dim s3 As String = UnitSys.SendStrToForm(Val3, False, False)

        ' The unit text from UnitParenthesis is appended to the label. The label is padded to 54,
        ' and each value is right-aligned in a 12-character field, so the line is at least 90
        ' characters wide.
        Desc = Desc & " " & UnitSys.UnitParenthesis
        Desc = Desc.PadRight(54) & s1.PadLeft(12) & s2.PadLeft(12) & s3.PadLeft(12)

        RTB_Append_String(rtb, Desc)

    End Sub

    Private Sub RTB_Norm_Line_Units(rtb As RichTextBox, Desc As String, Val As Object, Unit_Sys As ClsUnit, Units As String)

        Desc = "    " & Desc.PadRight(75) & "= " & Unit_Sys.SendStrToForm(Val, Units, True, False, "", False)

        RTB_Append_String(rtb, Desc)

    End Sub

    Public Sub RTB_Append_String(rtb As RichTextBox, Text As String)

        ' Blank text is skipped rather than added as an empty paragraph, so these helpers never
        ' produce a blank line.
        If IsBlank(Text) Then Return

        ' Each call adds exactly one paragraph, so each helper call becomes one line of the
        ' report.
        rtb.Document.Blocks.Add(New Paragraph(New Run(Text)))

    End Sub

    Public Sub RTBAppend(richTextBox1 As RichTextBox, richTextBox2 As RichTextBox)

        ' The blocks are copied into a list before being added to the first box. The
        ' null-conditional operators mean nothing happens if either box, or its document, is
        ' Nothing.
        Dim blocksToMove As List(Of Block) = richTextBox2?.Document?.Blocks?.ToList()
        If blocksToMove IsNot Nothing Then
            richTextBox1?.Document?.Blocks?.AddRange(blocksToMove)
        End If

    End Sub

#End Region

#Region "Numeric Formatting"

    ''' <summary>
    ''' Builds a fixed-width, right-aligned number by measuring the plainly formatted number and
    ''' prefixing spaces to the format pattern. For example, bef=3, aft=2 and 12.5 format to "12.50"
    ''' (5 characters). The target width is bef+aft+1 = 6, so one space is added, giving " 12.50".
    ''' </summary>
    Public Function FmtStr(Number As Double, bef As Integer, aft As Integer) As String

        ' Returns a formatted number string

        '   Parameters:
        '       Number: Number to format
        '       bef: Number of digits before decimal point
        '       aft: Number of digits after decimal point

        Dim numFormat As String =
            (Repeat("#", bef - 1)) &
            If(aft > 0, $"0.{Repeat("0", aft)}", "0")

        ' A value within 0.0001 of zero is treated as aft+1 characters wide instead of being
        ' measured.
        Dim strEmpty As Integer =
                If(IsZero(Number, 0.0001), aft + 1, Format(Number, numFormat).Length)

        Dim string1 As String = Right(numFormat, strEmpty)

        Dim strFormat As String

        ' If either digit count exceeds 7, the width logic is skipped and scientific notation is
        ' used.
        If aft > 7 Or bef > 7 Then
            strFormat = "0.0#E+##"
        Else
            If aft > 0 Then
                If Number >= 0 Then
                    If bef + aft + 1 - strEmpty >= 0 Then
                        strFormat = Space(bef + aft + 1 - strEmpty) & string1
                    Else
                        ' When a positive number is wider than bef+aft+1, fixed padding is dropped
                        ' and a plain pattern prints it at full width.
                        strFormat = "#######.#"
                    End If
                Else
                    ' For negatives, the measured width already includes the minus sign. Example:
                    ' -12.5 with bef=3, aft=2 measures 6 characters, so no space is added and the
                    ' pattern becomes "-##0.00".
                    If bef + aft + 1 - strEmpty < 0 Then bef = strEmpty - aft - 1
                    strFormat = Space(bef + aft + 1 - strEmpty) & "-" & string1
                End If
            Else
                If Number >= 0 Then
                    If bef - strEmpty < 0 Then bef = strEmpty
                    strFormat = Space(bef - strEmpty) & string1
                Else
                    If strEmpty > bef Then strEmpty = bef
                    strFormat = Space(bef - strEmpty) & "-" & string1
                End If
            End If
        End If

        ' The minus sign is a literal in strFormat, so a negative number is formatted from its
        ' absolute value. Otherwise the sign would print twice.
        If Number >= 0 Then
            Return Format(Number, strFormat)
        Else
            Return Format(Math.Abs(Number), strFormat)
        End If

    End Function

#End Region

End Module
