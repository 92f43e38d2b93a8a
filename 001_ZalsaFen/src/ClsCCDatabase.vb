' Keeps a list of reusable components-and-cladding entries (description, width, span, zone) that
' can be saved to and loaded from a database file for later projects. ClsCCDatabase adds a
' selection column and its own row layout on top of ClsCC, and moves its four values through
' ValretroFileIO under a key prefix. ClsCCDatabase_Collection turns project entries into database
' rows and reads or writes the whole list. It also copies rows back into a project collection and
' reports whether two lists differ. File IO depends on state set on ValretroFileIO, in this order:
' ReadOrWrite, then the file read or writer-list clear, then the collection pass, then the write.
Imports System.Windows
Imports devDept.Eyeshot
Imports ZalsaDex


<Serializable>
Public Class ClsCCDatabase
    Inherits ClsCC
    Implements ZalsaDex.IUserInput, ZalsaDex.ValretroFileIO.IFileIO

    ''' <summary>
    ''' Listed first in UIEntries, so it forms the leading column of each database row.
    ''' </summary>
    Public Property SelectedRow As New ZalsaDex.Units.Boolean(Me, $"Select Items{Environment.NewLine}to Copy", "",
    "Select the items that are to be copied to/from the Database.  Only those rows that are selected (Checked) will be added/retrieved to/from the database")

    Public Overrides ReadOnly Property Help(Optional ByVal TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As System.Windows.HorizontalAlignment = HorizontalAlignment.Center) As ZalsaDex.ClsOutput_Collection
        Get
            Dim myOutput As New ZalsaDex.ClsOutput_Collection
            myOutput.AddHdr(TOCLevel, "C&C Copy to Database", "C&C Copy to Database", "", "NEUTRAL", HeaderTextHorizontalAlignment, , 12)
            myOutput.AddBlank()
            myOutput.AddLineMulti("Many designers have typical Components and Cladding (C&C) that they use repeatedly such as standard sizes for doors and windows.  Rather than re-entering these each time, they can build a database and then just pull the desired values from the database on their specific project.  Add any C&C that you want to included in the database, and then these entries will be available for future projects.", , , 12, , 105)
            myOutput.AddBlank()
            myOutput.Add(MyBase.Help)
            Return myOutput.With
        End Get
    End Property

    Public Overrides ReadOnly Property ZoneList As IEnumerable(Of String)
        Get
            ' Merges the zone names of every standard's C&C analysis, drops duplicates and sorts
            ' them, so zones {"1","2"} and {"2","3"} give "1","2","3". Returns Nothing when ASCE
            ' or its Standards is Nothing.
            Return ASCE?.Standards?.SelectMany(Function(x) DirectCast(x, IWindStandard).CCAnalysis.ListZonesAll)?.Distinct?.OrderBy(Function(x) x)
        End Get
    End Property

    Public Overrides ReadOnly Property UIEntries As System.Collections.Generic.IEnumerable(Of ZalsaDex.IEntry)
        Get
            ' The array order sets the column order shown for each row.
            Return New ZalsaDex.IEntry() {SelectedRow, DescriptionUI, Width, EffectiveWidth, Span, ZoneUI, ElevsUI}
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Width and length are taken in feet; the length goes into Span.
    ''' </summary>
    Public Sub New(_Description As String, _Width As Single, _Length As Single, _Zone As String)
        Description = _Description
        Width.Feet.Value = _Width
        Span.Feet.Value = _Length
        Zone = _Zone
        DisableLiftValidation = False
    End Sub

    Public Overrides Sub Validate()
        ' The flag is raised while notifications are sent, so any path that leads back into
        ' Validate returns at once. It is then lowered for later calls.
        If DisableLiftValidation = False Then

            DisableLiftValidation = True

            EffectiveWidth?.RaisePropertyChanged()
            RaisePropertyChanged("IsRowVisible")

            DisableLiftValidation = False
        End If

    End Sub

    ''' <summary>
    ''' Reads or writes according to ValretroFileIO.ReadOrWrite, which the collection sets
    ''' beforehand. Span is stored under the key "Length".
    ''' </summary>
    Public Overrides Sub FileIO(ByVal Prefix As String) Implements ZalsaDex.ValretroFileIO.IFileIO.FileIO

        Dim myPrefix = Prefix & "Description"
        ValretroFileIO.LineIO(myPrefix, Description)
        Width.Feet.LineIO(Prefix & "Width")
        Span.Feet.LineIO(Prefix & "Length")

        myPrefix = Prefix & "Zone"
        ValretroFileIO.LineIO(myPrefix, Zone)

    End Sub

End Class

<Serializable>
Public Class ClsCCDatabase_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsCCDatabase)
    Implements IUserInputs

    ''' <summary>
    ''' Type "VALRETRO" selects the first file; every other type selects the second.
    ''' </summary>
    Private ReadOnly Property CCDatabasePathAndFileNameValretro As String = Valretro_ApplicationInfo.AppInfo.AppPath("ValretroCCDatabase.wnd")
    Private ReadOnly Property CCDatabasePathAndFileName As String = Valretro_ApplicationInfo.AppInfo.AppPath("CCDatabase.wnd")

    ''' <summary>
    ''' Copies only the four values into a new row, so later edits to the source entry do not reach
    ''' the database.
    ''' </summary>
    Public Overloads Sub Add(cc As ClsCC)
        Add(New ClsCCDatabase(cc.Description, cc.Width.Feet.Value, cc.Span.Feet.Value, cc.Zone))
    End Sub
    Public Overloads Sub Add(ccCollection As IEnumerable(Of ClsCC))
        For Each cc In ccCollection
            Add(cc)
        Next
    End Sub

    Public Sub FileIO(Prefix As String, ReadOrWrite1 As String, Optional ByVal Type As String = "Custom")
        ' With Prefix "Job." the row keys become "Job.CC." followed by each row's own names.
        Prefix += "CC."
        ZalsaDex.ValretroFileIO.ReadOrWrite = ReadOrWrite1

        Dim CCDatabaseWndPath As String
        ' Type is matched without regard to case. Any value other than "VALRETRO" uses the
        ' custom database file.
        If Type.ToUpper = "VALRETRO" Then
            CCDatabaseWndPath = CCDatabasePathAndFileNameValretro
        Else
            CCDatabaseWndPath = CCDatabasePathAndFileName
        End If

        ' Only the exact text "WRITE" writes; any other value reads the file first.
        If ZalsaDex.ValretroFileIO.ReadOrWrite = "WRITE" Then
            ' Clears earlier entries so the write below holds the lines that FileIOCollection
            ' adds.
            ZalsaDex.ValretroFileIO.FileIOWriterList.Clear()
        Else
            ZalsaDex.ValretroFileIO.ReadFile(CCDatabaseWndPath)
        End If

        ZalsaDex.ValretroFileIO.FileIOCollection(Me, Prefix)
        If ZalsaDex.ValretroFileIO.ReadOrWrite = "WRITE" Then
            ZalsaDex.ValretroFileIO.FileIOWriter(CCDatabaseWndPath)
        End If

    End Sub

    Public Sub ConvertToCC(CC_Col As ClsCC_Collection)
        ' Replaces the target's contents rather than appending to them.
        CC_Col.Clear()
        For Each myCCDatabase In Me
            CC_Col.Add(myCCDatabase.Description, myCCDatabase.Width.Feet.Value, myCCDatabase.Span.Feet.Value, myCCDatabase.Zone)
        Next
    End Sub

    Public Function IsChanged(CC_Col As ClsCCDatabase_Collection) As Boolean
        ' Rows are compared by position, so the same entries in a different order count as
        ' changed.
        If Me.Count <> CC_Col.Count Then
            Return True
        End If
        For I = 0 To Me.Count - 1
            If Me(I).Description <> CC_Col(I).Description Then
                Return True
            End If
            ' Lengths use a 0.01 ft tolerance, so 3.000 against 3.005 is not a change. Text fields
            ' must match exactly.
            If Me(I).Width.Feet.IsNotEqual(CC_Col(I).Width.Feet, 0.01) Then
                Return True
            End If
            If Me(I).Span.Feet.IsNotEqual(CC_Col(I).Span.Feet, 0.01) Then
                Return True
            End If
            If Me(I).Zone <> CC_Col(I).Zone Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Applies the same positional checks against a project collection.
    ''' </summary>
    Public Function IsChanged(CC_Col As ClsCC_Collection) As Boolean
        If Me.Count <> CC_Col.Count Then
            Return True
        End If
        For I = 0 To Me.Count - 1
            If Me(I).Description <> CC_Col(I).Description Then
                Return True
            End If
            If Me(I).Width.Feet.IsNotEqual(CC_Col(I).Width.Feet, 0.01) Then
                Return True
            End If
            If Me(I).Span.Feet.IsNotEqual(CC_Col(I).Span.Feet, 0.01) Then
                Return True
            End If
            If Me(I).Zone <> CC_Col(I).Zone Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
