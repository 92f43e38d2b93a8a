Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports MigraDoc.DocumentObjectModel
Imports PLUSManaged
Imports ssvLibrary

<Serializable>
Public Class ClsTableNote_Collection
    Inherits ParentCollection(Of ClsTableNote)
    ''' <summary>
    ''' Blank strings are skipped. Each remaining string becomes a free-text "Line" note in italic
    ''' at the default size.
    ''' </summary>
    Public Sub AddLine(ParamArray noteItems() As String) ' No ByRef Needed Because we are not changing these values
        If noteItems.HasNoItems Then Exit Sub
        For Each N In noteItems.Where(Function(x) x.IsNotBlank)
            MyBase.Add(New ClsTableNote(N))
        Next
    End Sub
    ''' <summary>
    ''' Enumerable form of AddLine. It applies the same blank filter and creates one "Line" note per
    ''' string.
    ''' </summary>
    Public Sub AddLine(noteItems As IEnumerable(Of String)) ' No ByRef Needed Because we are not changing these values
        If Not noteItems.HasItems Then Exit Sub
        For Each N In noteItems.Where(Function(x) Not x.IsBlank)
            MyBase.Add(New ClsTableNote(N))
        Next
    End Sub
    ''' <summary>
    ''' An empty collection writes nothing, not even an empty table. Otherwise all rows are wrapped
    ''' in one table with class TableNotes.
    ''' </summary>
    Public Sub AddToHTML(htmlSB As StringBuilder)
        If Me.HasNoItems Then Exit Sub
        htmlSB.Append($"<Table class=""TableNotes"">{Environment.NewLine}")
        For Each ENote In Me
            ENote.HTMLLineAdd(htmlSB)
        Next
        htmlSB.Append($"</Table>")
    End Sub
    Public Sub AddToRTB(richTextBox1 As Controls.RichTextBox)
        If Me.HasNoItems Then Exit Sub
        ' Lines are built in a separate RichTextBox under a "Notes:" heading, then appended to the
        ' target box in one RTBAppend call.
        Dim RTB As New RichTextBox
        RTB_Norm_Line(RTB, "Notes:")
        For Each ENote In Me
            ' Parameter notes carry their text in Entry1 and Entry2, as the HTML and PDF rows show.
            Select Case ENote.OutputType
                Case "ParamDesc1Col"
                    RTB_Norm_Line(RTB, $"   {ENote.Entry1.Header} = {ENote.Entry1.Description}")
                Case "ParamDesc2Col"
                    ' As in the HTML and PDF rows, the second " = " is omitted when both parts of
                    ' Entry2 are blank.
                    RTB_Norm_Line(RTB, $"   {ENote.Entry1.Header} = {ENote.Entry1.Description}   {ENote.Entry2.Header}{If(ENote.Entry2.Header.IsBlank And ENote.Entry2.Description.IsBlank, "", " = ")}{ENote.Entry2.Description}")
                Case Else
                    RTB_Norm_Line(RTB, $"   {ENote.Description}")
            End Select
        Next
        RTBAppend(richTextBox1, RTB)
    End Sub
    Public Sub AddToPDF(pdfDocument As Document)
        If Me.HasNoItems Then Exit Sub
        ' An empty paragraph separates the notes from earlier content. Each note then adds its own
        ' table.
        pdfDocument.LastSection.AddParagraph()
        For Each ENote In Me
            ENote.PDFLineAdd(pdfDocument)
        Next
    End Sub
    Public Overloads Sub Add(ParamArray entries As IEntry())
        Add(entries.ToList)
    End Sub
    ''' <summary>
    ''' Each entry becomes its own single-entry "ParamDesc1Col" row.
    ''' </summary>
    Public Overloads Sub Add(entries As IEnumerable(Of IEntry))
        For Each E In entries
            MyBase.Add(New ClsTableNote(E))
        Next
    End Sub
    ''' <summary>
    ''' Accepts a mix of single IEntry values and IEnumerable(Of IEntry) values and flattens them in
    ''' order. Any other type is ignored, and breaks into the debugger only for a master user.
    ''' Consecutive entries are then paired into two-entry rows. For example, five entries give rows
    ''' (1,2), (3,4) and (5, blank).
    ''' </summary>
    Public Sub Add2Col(ParamArray entries As Object())
        Dim eList As New List(Of IEntry)
        For Each E In entries.Where(Function(x) x IsNot Nothing)
            Try
                If TypeOf E Is IEntry Then
                    eList.Add(CType(E, IEntry))
                ElseIf TypeOf E Is IEnumerable(Of IEntry) Then
                    eList.AddRange(CType(E, IEnumerable(Of IEntry)))
                Else
                    If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
                End If
            Catch ex As Exception
                If Valretro_ApplicationInfo.IsValretroMasterUser Then Debugger.Break()
            End Try
        Next
        eList = eList.Where(Function(x) x IsNot Nothing).ToList

        For I = 0 To eList.Count - 1 Step 2
            If I + 1 < eList.Count Then
                MyBase.Add(New ClsTableNote(eList(I), eList(I + 1)))
            Else
                MyBase.Add(New ClsTableNote(eList(I), Nothing))
            End If
        Next
    End Sub
End Class
