' Note keeps one line of text with a UIString entry, which the IUserInput members expose for input
' and for building help output. Both Note constructors create the same entry, and the second also
' stores the given text. NoteCol splits a multi-line string into Note items, and CombineNotes
' joins their lines back with NewLine between them.
Imports System.Environment
''' <summary>
''' Class to hold a note.  This Can be combined With "NoteCol" To hold multiple notes.
''' </summary>
<Serializable> Public Class Note
    Inherits WPFNotificationsBase
    Implements IUserInput
    Sub New()
        NoteLineUI = New UIString(Me, "NoteLine", "Notes", "Enter the notes for the material.", "NoteLineUI") With {.Description = "Notes"}
    End Sub
    Sub New(Note As String)
        NoteLineUI = New UIString(Me, "NoteLine", "Notes", "Enter the notes for the material.", "NoteLineUI") With {.Description = "Notes"}
        NoteLine = Note
    End Sub
    Public Property NoteLine As String
    Public Property NoteLineUI As UIString
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {NoteLineUI}
        End Get
    End Property
    Public ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = System.Windows.HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Note", "Note", "", "Note", Nothing, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
End Class
''' <summary>
''' Class To hold multible notes.
''' </summary>
<Serializable> Public Class NoteCol : Inherits WPFNotificationsCollectionBase(Of Note) : implements IUserInputs
    'Notes should be separated by Environment.NewLine, except the last line.
    Sub New()
    End Sub
    ''' <summary>
    ''' Notes must not be Nothing, and an empty string still yields one Note with empty text.
    ''' </summary>
    Sub New(Notes As String)
        Dim NoteStrLst = Notes.Split(NewLine)
        For Each NoteStr In NoteStrLst
            ' Any CR or LF left in a piece is stripped, so a stored line holds no line break.
            NoteStr = NoteStr.Replace(NewLine, "")
            noteStr = noteStr.Replace(vbCr, "")
            noteStr = noteStr.Replace(vbCrLf, "")
            noteStr = noteStr.Replace(vbLf, "")
            Add(new Note(NoteStr.Replace(NewLine,"")))
        Next
    End Sub
    Public Function CombineNotes() As String
        Dim ReturnStr As String = ""
        For Each Note In Me
            ReturnStr += Note.NoteLine
            ' Only items before the last get a separator, so notes "a" and "b" give "a", NewLine,
            ' "b".
            If IndexOf(Note) < (count -1) Then ReturnStr += Environment.NewLine
        Next
        Return ReturnStr
    End Function
End Class
