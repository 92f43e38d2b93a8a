' Holds the Euro fatigue categories of a stack as rows of (elevation, category); each row is the
' top of a region that extends down to the next row's elevation, and the last row extends down to
' zero. Setting either value on a row re-validates that row and then calls ValidateParent. The
' collection's Validate checks only that the rows descend, then refreshes the save state. FindCat
' resolves the category for an elevation by scanning the rows from the top. FileIO stores the rows
' under a FATIGUECATEGORY. prefix, and Generate_Output builds a report table, returning Nothing
' when there are no rows.
Imports System.Windows

<Serializable> Public Class ClsFatigueCategory_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsFatigueCategory)
    Implements IUserInputs, IOutputCollection, IFileIO
    Public ReadOnly Property HelpOutput As ClsOutput_Collection
        Get
            ' Builds a row only to borrow its help text; no state from this collection is used.
            Dim Entry As New ClsFatigueCategory
            Return Entry.HelpOutput
        End Get
    End Property
    Overloads Sub Add(Elev As Double, Category As Double)
        ' The new row runs its own Validate in the constructor before it is added.
        Add(New ClsFatigueCategory(Elev, Category))
    End Sub
    Public Overrides Sub Validate()
        ' Only the order of elevations is checked here; each row checks its own values in its
        ' Validate.
        ValidateElevationsDescending(Me, "Elevation")
        RaisePropertyChanged(NameOf(SaveEnabled))
        RaisePropertyChanged(NameOf(SaveToolTips))
    End Sub
    ''' <summary>
    ''' Gives the current row and the one below it. Past the last row, the lower elevation is taken
    ''' as 0 and the category is carried over, so the bottom region ends at ground level.
    ''' </summary>
    Private Sub Find_Cur_Next(Index As Integer, ByRef Elev_Cur As Double, ByRef Cat_Cur As Double, ByRef Elev_Next As Double, ByRef Cat_Next As Double)
        With Me(Index)
            Elev_Cur = .Elevation
            Cat_Cur = .Category
        End With
        If Index + 1 > Count - 1 Then
            Elev_Next = 0
            Cat_Next = Cat_Cur
        Else
            With Me(Index + 1)
                Elev_Next = .Elevation
                Cat_Next = .Category
            End With
        End If
    End Sub
    ''' <summary>
    ''' Scans the rows top-down and keeps the category of the last row whose region contains Elev.
    ''' For rows (80, 71) and (30, 90): Elev 50 lies in 80 &gt; 50 &gt; 30 and returns 71; Elev 30
    ''' returns 90, because the boundary belongs to the lower row; Elev 10 returns 90, from the last
    ''' row's region down to 0. Elev 120, a negative Elev, or an empty collection returns 0.
    ''' </summary>
    Public Function FindCat(Elev As Double) As Double
        With Me
            Dim Elev_Cur As Double
            Dim Cat_Cur As Double
            Dim Elev_Next As Double
            Dim Cat_Next As Double
            For Index = 0 To .Count - 1
                Find_Cur_Next(Index, Elev_Cur, Cat_Cur, Elev_Next, Cat_Next)
                ' Near matches are snapped onto exact row elevations so the strict < and > tests
                ' below decide boundaries consistently.
                If ElevMatch(Elev, Elev_Cur) Then Elev = Elev_Cur
                ' Once Elev equals the lower bound, "Elev > Elev_Next" is false, so the match is
                ' left to the next row.
                If ElevMatch(Elev, Elev_Next) Then Elev = Elev_Next
                If ElevMatch(Elev, Elev_Cur) Or (Elev < Elev_Cur And Elev > Elev_Next) Or (Elev.IsZero(0.0001) And Elev_Next.IsZero(0.0001)) Then
                    FindCat = Cat_Cur
                    ' The loop does not exit when the lower bound is zero and the row is above
                    ' zero. A later row at elevation 0 can then replace the result, which is how
                    ' Elev = 0 resolves to a row placed at zero.
                    If Elev_Next.IsNotZero Or Elev_Cur <= 0 Then Exit For
                End If
            Next
            Return FindCat
        End With
    End Function
    Public Sub FileIO(prefix As String) Implements IFileIO.FileIO
        ' FileIOCollection is preceded by ExtractionPrep; row keys start with prefix &
        ' "FATIGUECATEGORY." and the row count is kept under "Count".
        ExtractionPrep()
        FileIOCollection(Me, prefix & "FATIGUECATEGORY.", "Count", ".", 0)
    End Sub
    Public Overloads Function Generate_Output(UnitsGlobal As String) As ClsOutput_Collection Implements IOutputCollection.Generate_Output
        Dim Output As New ClsOutput_Collection
        ' With no rows the function returns Nothing instead of an empty collection, so callers
        ' must handle Nothing.
        If Count > 0 Then
            With Output
                .AddBlank()
                .AddLine($"Fatigue Categories: Euro", PublicConst.ColorHdr, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular)
                Dim ListElev As New List(Of Object)
                Dim ListCat As New List(Of Object)
                For index As Integer = 0 To Count - 1
                    With Me(index)
                        ListElev.Add(.Elevation)
                        ListCat.Add(.Category)
                    End With
                Next
                With New ZalsaDex.Reports.Add.ClsTableData(Me, 0, "", Nothing, "", False, False, True)
                    .Cols.AddCol("Elev", "", Unit.Elevation.Places3, 2, 1, ListElev)
                    ' Categories go in as objects under Unit.String with 0 and 0 for the last two
                    ' settings, next to an elevation column formatted with Unit.Elevation.Places3.
                    .Cols.AddCol("Cat", "", Unit.String, 0, 0, ListCat)
                    Output.Add(.Output(Nothing, True))
                End With
            End With
            Return Output
        End If
        Return Nothing
    End Function
End Class
<Serializable> Public Class ClsFatigueCategory
    Inherits WPFNotificationsBase
    Implements IUserInput, IElevation, IFileIO
    Private _Elevation As Double
    Public Overloads Property Elevation As Double Implements IElevation.Elevation
        Get
            ' The first row always reports the global stack height: the stored value is
            ' overwritten on every read, so values set on that row do not persist.
            If IsFirstItem Then _Elevation = ElevationHelper.StackHtGlobal
            Return _Elevation
        End Get
        Set(value As Double)
            _Elevation = value
            Validate()
        End Set
    End Property
    Public Property ElevationUI As UIEntry
    Private _Category As Double
    Public Property Category As Double
        Get
            Return _Category
        End Get
        Set(value As Double)
            _Category = value
            Validate()
        End Set
    End Property
    Public Property CategoryUI As UIEntry
    Public ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return New IEntry() {ElevationUI, CategoryUI}
        End Get
    End Property
    Public ReadOnly Property HelpOutput As ClsOutput_Collection
        Get
            ' ClsFatigue_Euro provides the HelpCategory list printed after the instructions; a
            ' trailing blank line closes the block.
            With New ClsFatigue_Euro
                Dim help As New ClsOutput_Collection
                help.AddLineMulti("Enter the fatigue category or categories for the stack, starting from the top of the stack and working downward.  The elevations should be entered in descending order, and if they are not then they will automatically be sorted in descending order upon closing form.  Please refer to EN 1993-1-9 for guidance on categories to be used for various joints, and here are some values extracted from that standard which are common in cylindrical stacks:", Nothing, HorizontalAlignment.Left, 12, HTMLFontStyle.Regular, 105)
                help.AddBlank()
                help.Add(List_to_Output(.HelpCategory))
                help.AddBlank()
                Return help.With
            End With
        End Get
    End Property
    Public Overloads ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            Return HelpBuilders.HelpBuilder.Standard(UserInput, "Euro Fatigue Category", "Euro Fatigue Category", "", "The fatigue category is an indication of the fatigue strength of the regions of the stack that are used to determine the fatigue life of the stack.", HelpOutput, TOCLevel, HeaderTextHorizontalAlignment)
        End Get
    End Property
    Public Overrides Sub Validate()
        ClearErrorsAll()
        Header = "Fatigue Category"
        ' Rejects categories below 1. The default of 50 passes.
        If Category < 1 Then AddError(NameOf(Category), "The category must be >= 1", Header)
        ' The elevation is checked after the category, and both errors are labelled with Header.
        ValidateElevation(NameOf(Elevation), Elevation, Header)
        ValidateParent()
    End Sub
    Sub New()
        ElevationUI = New UIEntry(Me, NameOf(Elevation), UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "Enter the elevation for the fatigue category.  If you want to specify one category for the entire stack, then you would enter the elevation for the top of the stack.  If you have different categories for different regions of the stack, then the elevation entered would be the top of that region, and then the next elevation would be the bottom of that elevation.  For example, if a 100 m tall stack has a category of 45 for the top 50 m, and then a category of 60 for the remainder of the stack, the user would enter the following:" & Environment.NewLine & Environment.NewLine & $"Elevation, Category{Environment.NewLine}100 m,  45" & Environment.NewLine & "50 m, 60", NameOf(ElevationUI))
        CategoryUI = New UIEntry(Me, NameOf(Category), UITypes.DoubleU, Unit.None.Places2, "Fatigue Category", "Enter the fatigue category for the stack region, referring to EN 1993-1-9 for recommended values for various construction joints.  The fatigue category is designated by a number which represents, in N/mm^2, the reference value of stress for the fatigue strength at 2 million cycles. ", NameOf(CategoryUI))
        ' While Elevation is set, Category is still 0, so Validate briefly records an error; the
        ' Category assignment that follows re-validates and clears it.
        Elevation = ElevationHelper.StackHtGlobal
        Category = 50
    End Sub
    Sub New(_Elev As Double, _Category As Double)
        ElevationUI = New UIEntry(Me, NameOf(Elevation), UITypes.DoubleU, Unit.Elevation.Flex3, "Elevation", "Enter the elevation for the fatigue category.  If you want to specify one category for the entire stack, then you would enter the elevation for the top of the stack.  If you have different categories for different regions of the stack, then the elevation entered would be the top of that region, and then the next elevation would be the bottom of that elevation.  For example, if a 100 m tall stack has a category of 45 for the top 50 m, and then a category of 60 for the remainder of the stack, the user would enter the following:" & Environment.NewLine & Environment.NewLine & $"Elevation, Category{Environment.NewLine}100 m,  45" & Environment.NewLine & "50 m, 60", NameOf(ElevationUI))
        CategoryUI = New UIEntry(Me, NameOf(Category), UITypes.DoubleU, Unit.None.Places2, "Fatigue Category", "Enter the fatigue category for the stack region, referring to EN 1993-1-9 for recommended values for various construction joints.  The fatigue category is designated by a number which represents, in N/mm^2, the reference value of stress for the fatigue strength at 2 million cycles. ", NameOf(CategoryUI))
        ' Assigning Category first lets the final Validate, run by the Elevation setter, check
        ' both supplied values together.
        Category = _Category
        Elevation = _Elev
    End Sub
    Public Overrides Sub FileIO(prefix As String) Implements IFileIO.FileIO
        ' Row values are stored under the prefix plus ELEVATION and CATEGORY.
        LineIO(prefix & "ELEVATION", Elevation, 0)
        LineIO(prefix & "CATEGORY", Category, 0)
    End Sub

End Class
