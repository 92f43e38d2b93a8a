' Keeps the ordered AISC 360 fatigue category entries for a stack, where each entry applies from
' its own elevation down to the next entry's elevation, and shows them as a title plus a button
' that opens a grid editor. The constructor seeds one entry and wires the button, and assigning
' FatigueButton runs Validate. Find_Fatigue_Criteria maps an elevation to its entry, FileIO reads
' or writes the items under a prefix, and Generate_Output renders them as a table.
Imports System.Windows

<Serializable> _
Public Class ClsFatigue_AISC36010_Collection
    Inherits WPFNotificationsCollectionBase(Of ClsFatigue_AISC36010)
    Implements IUserInput
    Implements IUserInputs

#Region " UI Properties "

    Public Property Code_Fatigue As String
    Public Property DynMode As New ClsDynMode

    Public Property TitleText As String = ""
    Public Property TitleTextUI As UIEntry = New UIEntry(Me, NameOf(TitleText), UITypes.Title, Unit.String,
        TitleText, "Fatigue Code", "TitleTextUI") With {
        .Description = "American Institute of Steel Construction: AISC 360-10"}

    Private _FatigueButton As String = ""
    Public Property FatigueButton As String
        Set(value As String)
            _FatigueButton = value
            Validate()
        End Set
        Get
            Return _FatigueButton
        End Get
    End Property
    Public Property FatigueButtonUI As UIButton

    Public Sub FatigueButtonClick()
        'Edit the Fatigue Catgory List
        For Each item As ClsFatigue_AISC36010 In Me
            ' Parent is set on every current item, including items added after construction,
            ' before the grid editor opens.
            item.Parent = Me
        Next
        WPFUserInputDG.Edit(Me, "Fatigue Category AISC 360", 500, 450)
    End Sub


    ReadOnly Property UserInput As IEnumerable(Of IEntry) Implements IUserInput.UserInput
        Get
            Return {
                TitleTextUI,
                FatigueButtonUI}
        End Get
    End Property

#End Region


#Region " Help "
    ReadOnly Property Help(Optional TOCLevel As Integer = 0, Optional HeaderTextHorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Center) As ClsOutput_Collection Implements IUserInput.Help
        Get
            ' Help does not depend on the entries, so a throwaway item supplies it, and TOCLevel
            ' and the alignment are not passed on.
            Dim one As New ClsFatigue_AISC36010
            Return one.Help
        End Get
    End Property
#End Region

#Region " Constructors "
    Public Sub New()
        _FatigueButtonUI = New UIButton(Me, NameOf(FatigueButton), "Categories", "Click to enter the fatigue categories for the stack.", "FatigueButtonUI") With {
            .Description = "Enter Fatigue Categories",
            .ClickMethod = AddressOf FatigueButtonClick}
        Code_Fatigue = "Code_Fatigue_AISC36010"
        ' Together with the seeded item below, this means a new collection starts with one entry,
        ' so Find_Fatigue_Criteria has an entry to fall back on.
        OneItemRequired = True

        Dim temp As New ClsFatigue_AISC36010
        temp.Parent = Me
        Add(temp)
    End Sub
#End Region

#Region " Validation "
    Public Overrides Sub Validate()
        ' Item 0 is updated first so that the descending-elevation check sees its refreshed value.
        UpdateStackHtOnItem0(Me)
        ValidateElevationsDescending(Me, NameOf(ClsFatigue_AISC36010.Elevation))
        RaisePropertyChanged("SaveEnabled")
        RaisePropertyChanged("SaveToolTips")
    End Sub
#End Region

#Region " Functions "
    ''' <summary>
    ''' Treats each entry as covering elevations from its own Elevation (inclusive) down to the next
    ''' entry's Elevation (exclusive), which relies on the descending order that Validate checks.
    ''' The last entry's bottom is always 0, so it catches every elevation not matched earlier, even
    ''' one above the first entry or below zero. For example, with entries at 100, 60 and 20, an
    ''' Elev of 50 or 60 lands in (20, 60] at index 1, and an Elev of 10 goes to the last entry. An
    ''' empty list returns Nothing.
    ''' </summary>
    Public Function Find_Fatigue_Criteria(Elev As Double) As ClsFatigue_AISC36010
        For n = 0 To Me.Count - 1
            With Me(n)
                Dim ElevT As Double = .Elevation
                Dim ElevB As Double
                If n < Me.Count - 1 Then
                    With Me(n + 1)
                        ElevB = .Elevation
                    End With
                Else
                    ElevB = 0.0
                End If
                ' An elevation that matches a boundary is snapped to that exact boundary, so the
                ' inclusive and exclusive comparisons decide its segment; the snapped value
                ' carries into later iterations.
                If ElevMatch(Elev, ElevT) Then
                    Elev = ElevT
                ElseIf ElevMatch(Elev, ElevB) Then
                    Elev = ElevB
                End If
                If (Elev <= ElevT And Elev > ElevB) Or
                   (ElevB.IsZero(0.0001) And n = Me.Count - 1) Then
                    Return Me(n)
                End If
            End With
        Next
        Return Nothing
    End Function
#End Region

#Region " File IO "
    Sub FileIO(prefix As String)
        ExtractionPrep()
        FileIOCollection(Me, prefix)
    End Sub

#End Region

#Region " Output "
    Friend Function Generate_Output(UnitsGlobal As String) As ClsOutput_Collection
        Dim t As New Reports.Add.ClsTableData(Me, 0)


        t.Cols.AddCol("Elev", "", Unit.Elevation.Places2, Extensions.ToListOfObject(Me.Select(Function(x) x.Elevation)))
        t.Cols.AddStrings(Me.Select(Function(x) x.Category), "Cat")
        t.Cols.AddCol(Html.Subscript("C", "f"), "", Unit.Scientific.Places2, Extensions.ToListOfObject(Me.Select(Function(x) x.Cf)))
        t.Cols.AddCol(Html.Subscript("F", "th"), "", Unit.Stress.Ksi_Mpa.Places2, Extensions.ToListOfObject(Me.Select(Function(x) x.Fth)))
        t.Cols.AddCol("2a", "", Unit.Length.In_mm, Extensions.ToListOfObject(Me.Select(Function(x) x.A2)))
        t.Cols.AddCol("w", "", Unit.Length.In_mm, Extensions.ToListOfObject(Me.Select(Function(x) x.W)))
        t.Cols.AddCol(Html.Subscript("t", "p"), "", Unit.Length.In_mm, Extensions.ToListOfObject(Me.Select(Function(x) x.Tp)))
        Return t.Output
    End Function

#End Region

End Class
